/*
 * Drives the application builder through its IWebSiteValidator and IWebServerManager interfaces
 * against a temporary Metabase.xml. That file holds one site, localhost:8080, whose Root WebApps
 * resolves under the metabase folder. Each test gets a fresh folder and builder, and the
 * constructor sets METABASE_FOLDER so the builder reads this file. NewSite makes a site on that
 * host and port whose Name and Path are the same, so one name covers both the virtual directory
 * and the folder WebApps/<name>. The statuses show the order of checks: the virtual directory
 * first, then the physical folder.
 */
using System;
using System.IO;
using Xunit;

namespace CSharp.Tests
{
    // The rules the manager's web application jobs rest on: the application builder (what the
    // service publishes) checks names and hosts against the web server stand-in's Metabase.xml,
    // here a temporary one with the web site localhost:8080 (folder named by METABASE_FOLDER).
    // Paths with backslashes need MONO_IOMAP=all (set by .ci/run and start.sh).
    public class WebSiteValidatorTests : IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "metabase-" + Guid.NewGuid().ToString("N"));
        private readonly object _builder;

        public WebSiteValidatorTests()
        {
            Directory.CreateDirectory(_folder);
            File.WriteAllText(Path.Combine(_folder, "Metabase.xml"),
                "<Metabase><Site Id=\"1\" Name=\"Default Web Site\" Host=\"localhost\" Port=\"8080\" Root=\"WebApps\" /></Metabase>");
            Environment.SetEnvironmentVariable("METABASE_FOLDER", _folder);
            // the class is internal to App_Code, as the service finds it
            Type type = typeof(Site).Assembly.GetType("ESRI.ArcGIS.ADF.ApplicationBuilder.ApplicationBuilder", true);
            // The second argument lets Activator use a non-public parameterless constructor.
            _builder = Activator.CreateInstance(type, true);
        }

        public void Dispose()
        {
            // The recursive delete clears Metabase.xml along with any WebApps folders the tests
            // created.
            Directory.Delete(_folder, true);
        }

        private static Site NewSite(string name)
        {
            Site site = new Site();
            site.Host = "localhost";
            site.Port = 8080;
            site.Name = name;
            site.Path = name;
            return site;
        }

        [Fact]
        public void AFreeNameIsValidAndATakenOneIsNot()
        {
            IWebSiteValidator validator = (IWebSiteValidator)_builder;
            IWebServerManager manager = (IWebServerManager)_builder;
            string status;

            Assert.True(validator.ValidateSiteName(NewSite("Parcels"), out status), status);
            Assert.True(manager.CreateNewSite(NewSite("Parcels"), out status), status);
            Assert.True(Directory.Exists(Path.Combine(_folder, "WebApps", "Parcels")));

            Assert.False(validator.ValidateSiteName(NewSite("Parcels"), out status));
            Assert.Equal("Virtual Dir Exists", status);
            // Name comparison ignores case, so PARCELS collides with Parcels.
            Assert.False(validator.ValidateSiteName(NewSite("PARCELS"), out status));
            Assert.Equal("Virtual Dir Exists", status);
        }

        [Fact]
        public void AFolderWithoutAVirtualDirectoryTakesTheName()
        {
            IWebSiteValidator validator = (IWebSiteValidator)_builder;
            // A folder left under WebApps with no virtual directory still blocks the name, and it
            // reports a status of its own.
            Directory.CreateDirectory(Path.Combine(_folder, "WebApps", "Leftover"));
            string status;

            Assert.False(validator.ValidateSiteName(NewSite("Leftover"), out status));
            Assert.Equal("Physical Dir Exists", status);
        }

        [Fact]
        public void OnlyTheHostAndPortOfAWebSiteHaveAWebServer()
        {
            IWebServerManager manager = (IWebServerManager)_builder;

            Assert.True(manager.ValidateWebServerOnHost("localhost", 8080));
            // The machine name counts as the same host as localhost. The port must match exactly,
            // and another host name fails.
            Assert.True(manager.ValidateWebServerOnHost(Environment.MachineName, 8080));
            Assert.False(manager.ValidateWebServerOnHost("localhost", 8081));
            Assert.False(manager.ValidateWebServerOnHost("otherhost", 8080));
        }

        [Fact]
        public void ASiteCanBeEditedUntilItsVirtualDirectoryOrFolderGoes()
        {
            IWebSiteValidator validator = (IWebSiteValidator)_builder;
            IWebServerManager manager = (IWebServerManager)_builder;
            string status, path;

            // Before creation there is no virtual directory, so the status reports it as deleted.
            Assert.False(validator.CanSiteBeEdited(NewSite("Roads"), out status, out path));
            Assert.Equal("Virtual Dir has been deleted", status);

            Assert.True(manager.CreateNewSite(NewSite("Roads"), out status), status);
            Assert.True(validator.CanSiteBeEdited(NewSite("Roads"), out status, out path), status);

            // Non-recursive Directory.Delete succeeds only on an empty folder, so this step relies
            // on CreateNewSite leaving Roads empty. The virtual directory remains, which is why
            // the status below differs.
            Directory.Delete(Path.Combine(_folder, "WebApps", "Roads"));
            Assert.False(validator.CanSiteBeEdited(NewSite("Roads"), out status, out path));
            Assert.Equal("Physical Directory has been deleted", status);

            Site elsewhere = NewSite("Roads");
            elsewhere.Port = 9999;
            // A port with no web site cannot be edited. Its status is not checked.
            Assert.False(validator.CanSiteBeEdited(elsewhere, out status, out path));
        }

        [Fact]
        public void DeletingASiteRemovesItsVirtualDirectoryAndFolder()
        {
            IWebSiteValidator validator = (IWebSiteValidator)_builder;
            IWebServerManager manager = (IWebServerManager)_builder;
            string status;

            Assert.True(manager.CreateNewSite(NewSite("Lakes"), out status), status);
            // A file inside makes the folder non-empty, so DeleteSite must remove the folder
            // together with its contents.
            File.WriteAllText(Path.Combine(_folder, "WebApps", "Lakes", "web.config"), "<configuration />");
            Assert.True(manager.DeleteSite(NewSite("Lakes"), out status), status);

            Assert.False(Directory.Exists(Path.Combine(_folder, "WebApps", "Lakes")));
            // Once the site is deleted, its name is free again.
            Assert.True(validator.ValidateSiteName(NewSite("Lakes"), out status), status);
        }

        // A rename whose copy of the folder fails keeps the old virtual directory.
        [Fact]
        public void AFailedRenameKeepsTheOldVirtualDirectory()
        {
            IWebSiteValidator validator = (IWebSiteValidator)_builder;
            IWebServerManager manager = (IWebServerManager)_builder;
            string status, path;

            Assert.True(manager.CreateNewSite(NewSite("Rivers"), out status), status);
            // Removing the folder makes the copy step of the rename fail.
            Directory.Delete(Path.Combine(_folder, "WebApps", "Rivers"));

            Assert.False(manager.RenameSite(NewSite("Rivers"), "Rivers", "Streams", out path, out status));
            // The status names the missing folder rather than a missing virtual directory, which
            // shows that Rivers still has its virtual directory.
            Assert.False(validator.CanSiteBeEdited(NewSite("Rivers"), out status, out path));
            Assert.Equal("Physical Directory has been deleted", status);
        }
    }
}
