/*
 * Checks two migration jobs. DataSourceInfoMigration turns an XML file of older server connections
 * into a DataSourceInfoCollection, and Migrate upgrades the web.config of an application folder.
 * xUnit makes a new instance for each test, so the constructor builds a fresh temporary folder and
 * Dispose deletes it along with everything the upgrade wrote. UpgradedWebConfig wraps the given
 * system.web content in a minimal web.config, runs Migrate.Start on the folder and loads the
 * result, which Values then queries by XPath.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.Migration;
using Xunit;

namespace CSharp.Tests
{
    // The rules the migration jobs rest on: the older server connections become data sources, and
    // upgrading an application folder brings its web.config forward once. Paths with backslashes
    // need MONO_IOMAP=all (set by .ci/run and start.sh).
    public class MigrationTests : IDisposable
    {
        /// <summary>
        /// The GUID in "N" form (32 hex digits, no hyphens) keeps the folders of parallel or
        /// repeated runs apart.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "migration-" + Guid.NewGuid().ToString("N"));

        public MigrationTests()
        {
            // CreateDirectory also makes the missing _folder itself, so it needs no separate call.
            Directory.CreateDirectory(Path.Combine(_folder, "JavaScript"));
            Directory.CreateDirectory(Path.Combine(_folder, "images"));
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        [Fact]
        public void EachKindOfOlderConnectionBecomesADataSource()
        {
            string file = Path.Combine(_folder, "ServerConnectionInfo.xml");
            // Five connections, one for each kind, with ArcIMS listed twice so that both its Http
            // and Tcp forms are covered.
            File.WriteAllText(file, "<ServerConnections>" +
                "<Connection type='ArcGIS Server Local' hostName='gishost' identity='maps\\al:pw' />" +
                "<Connection type='ArcGIS Server Internet' hostName='http://gishost/services' identity='maps\\bob:pw' />" +
                "<Connection type='ArcIMS' hostName='http://imshost' connectionType='Http' port='5300' />" +
                "<Connection type='ArcIMS' hostName='imshost' connectionType='Tcp' port='5300' />" +
                "<Connection type='OGC WMS Service' hostName='http://wmshost/wms' />" +
                "</ServerConnections>");

            DataSourceInfoCollection sources = new DataSourceInfoMigration().MigrateDataSources(file);

            // The sources come back in file order. The Tcp ArcIMS connection becomes host@port,
            // while the Http one keeps only its hostName and drops the port.
            Assert.Equal(new[] { "gishost", "http://gishost/services", "http://imshost", "imshost@5300", "http://wmshost/wms" },
                sources.Select(s => s.DataSourceDefinition));
            Assert.Equal("OGC WMS Service", sources[4].DataSourceType);
            // a local connection drops its identity, an internet one keeps it
            Assert.Null(sources[0].Identity);
            Assert.Equal("maps\\bob:pw", sources[1].Identity.ToString());
            // A file that does not exist gives an empty collection rather than an exception.
            Assert.Empty(new DataSourceInfoMigration().MigrateDataSources(Path.Combine(_folder, "none.xml")));
        }

        private string WebConfig
        {
            get { return Path.Combine(_folder, "web.config"); }
        }

        private XmlDocument UpgradedWebConfig(string systemWeb)
        {
            File.WriteAllText(WebConfig, "<configuration><system.web>" + systemWeb + "</system.web></configuration>");
            new Migrate(_folder).Start();
            XmlDocument doc = new XmlDocument();
            doc.Load(WebConfig);
            return doc;
        }

        private static List<string> Values(XmlDocument doc, string xpath)
        {
            // Cast<XmlAttribute> throws InvalidCastException if the XPath selects anything other
            // than attributes. The values keep document order.
            return doc.SelectNodes(xpath).Cast<XmlAttribute>().Select(a => a.Value).ToList();
        }

        [Fact]
        public void AnOlderWebConfigGetsTheCurrentAssembliesAndTheTagPrefixOnce()
        {
            // The full name of the WebControls assembly the tests run against is what must replace
            // the 9.2 reference.
            string webControls = typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.Map).Assembly.FullName;

            XmlDocument doc = UpgradedWebConfig("<compilation><assemblies>" +
                "<add assembly='ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.2.0.1324, Culture=neutral' />" +
                "</assemblies></compilation><pages />");

            // There are exactly two entries, in this order. The old reference is replaced rather
            // than kept beside the new one, and the assembly of ScriptComponentDescriptor is
            // appended after it.
            Assert.Equal(new[] { webControls, typeof(System.Web.UI.ScriptComponentDescriptor).Assembly.FullName },
                Values(doc, "configuration/system.web/compilation/assemblies/add/@assembly"));
            // @* returns every attribute of each controls entry in order, so this is a single
            // entry with its tagPrefix, namespace and assembly.
            Assert.Equal(new[] { "esri", "ESRI.ArcGIS.ADF.Web.UI.WebControls", webControls },
                Values(doc, "configuration/system.web/pages/controls/add/@*"));
            Assert.Contains("Version=9.2.0.1324", File.ReadAllText(Path.Combine(_folder, "_92upgradebackup", "web.config.bak")));

            // a second upgrade finds the backup folder and leaves the application as it is
            List<string> messages = new List<string>();
            Migrate again = new Migrate(_folder);
            again.OnMessage += messages.Add;
            // The file is read before the second Start, so equal text afterwards shows that this
            // run wrote nothing.
            string upgraded = File.ReadAllText(WebConfig);
            again.Start();
            Assert.Equal(new[] { "Website already upgraded" }, messages);
            Assert.Equal(upgraded, File.ReadAllText(WebConfig));
        }

        [Fact]
        public void AWebConfigThatHasThemAlreadyGetsNoSecondCopyAndNoBackup()
        {
            XmlDocument doc = UpgradedWebConfig("<compilation><assemblies>" +
                "<add assembly='System.Web.Extensions, Version=1.0.61025.0' /></assemblies></compilation>" +
                "<pages><controls><add tagPrefix='esri' namespace='ESRI.ArcGIS.ADF.Web.UI.WebControls' " +
                "assembly='ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.2.0.1324' /></controls></pages>");

            // The existing System.Web.Extensions entry counts as present even though it has an
            // older version. No WebControls assembly entry is added beside it.
            Assert.Single(doc.SelectNodes("configuration/system.web/compilation/assemblies/add"));
            Assert.Single(doc.SelectNodes("configuration/system.web/pages/controls/add"));
            // With nothing to change, the upgrade writes no backup.
            Assert.False(File.Exists(Path.Combine(_folder, "_92upgradebackup", "web.config.bak")));
        }
    }
}
