using System;
using System.IO;
using System.Web;
using System.Xml;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using Xunit;

namespace CSharp.Tests
{
    // A copy of the C# template's page, web.config and control list as a web application folder.
    public abstract class WebApplicationFolder : IDisposable
    {
        protected readonly string _folder = Path.Combine(Path.GetTempPath(), "webpage-" + Guid.NewGuid().ToString("N"));

        protected WebApplicationFolder()
        {
            string template = Path.Combine(RepositoryRoot(), "003_ASP", "src", "App_Data", "Templates", "CSharp");
            Directory.CreateDirectory(Path.Combine(_folder, "App", "App_Data"));
            foreach (string file in new[] { "default.aspx", "web.config", Path.Combine("App_Data", "ADFWebControls.xml") })
                File.Copy(Path.Combine(template, file), Path.Combine(_folder, "App", file));
        }

        public void Dispose()
        {
            HttpContext.Current = null;
            Directory.Delete(_folder, true);
        }

        private static string RepositoryRoot()
        {
            DirectoryInfo folder = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (!File.Exists(Path.Combine(folder.FullName, "start.sh")))
                folder = folder.Parent;
            return folder.FullName;
        }

        protected string App { get { return Path.Combine(_folder, "App"); } }

    }

    // The rules the wizard's Finish rests on: the page's markup as XML and back, its tag prefixes, and the edits of its
    // web.config.
    public class WebPageRulesTests : WebApplicationFolder
    {
        // Server code in the form becomes XML and comes back as written: code blocks, bindings, evaluations, expressions,
        // comments and commented map elements.
        [Fact]
        public void ServerCodeInTheFormSurvivesTheXmlForm()
        {
            string form = "<form id=\"f\" runat=\"server\"><asp:Label ID=\"a\" runat=\"server\" Text=\"<%$ Resources:Site, Title %>\" />" +
                "<% if (true) { %><%# Eval(\"Name\") %><% } %><%= DateTime.Now %><%-- a note --%>" +
                "<%--MAP_ELEMENT_COMMENT<esri:Toc ID=\"Toc1\" runat=\"server\" />--%></form>";

            string xml = AspxFileScrubber.ScrubWebFormText(form);

            Assert.Contains("<esriComment><esriMapElementComment><esri:Toc ID=\"Toc1\" runat=\"server\" /></esriMapElementComment></esriComment>", xml);
            Assert.Contains("<esriDataBindindExpression><![CDATA[ Eval(\"Name\") ]]></esriDataBindindExpression>", xml);
            Assert.Equal(form, AspxFileScrubber.DeScrubWebFormText(xml));
        }

        // A map element turned off while the page is edited as XML is wrapped in the plain comment element; turned on
        // again, it takes the wrapper's place.
        [Fact]
        public void AWrappedMapElementIsUnwrappedInPlace()
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml("<form><br /><Toc ID=\"Toc1\" /><hr /></form>");
            XmlNode toc = doc.DocumentElement.ChildNodes[1];

            AspxXmlHelper.InsertSimpleXmlCommentAroundNode(doc, toc);
            Assert.Equal("esriXmlComment", toc.ParentNode.LocalName);
            AspxXmlHelper.RemoveSimpleXmlCommentAroundNode(doc, toc);

            Assert.Equal("<form><br /><Toc ID=\"Toc1\" /><hr /></form>", doc.OuterXml);
        }

        // The page's Register directives give its tag prefixes with their namespace and assembly (a user control's
        // with its tag name); the web.config's prefixes fill in the ones the page does not register.
        [Fact]
        public void TagPrefixesComeFromThePageAndTheWebConfig()
        {
            string aspx = "<%@ Page Language=\"C#\" %>\r\n" +
                "<%@ Register Assembly=\"Maps, Version=1.0\" Namespace=\"Maps.Controls\" TagPrefix=\"map\" %>\r\n" +
                "<%@ Register Src=\"Tasks/Find.ascx\" TagName=\"Find\" TagPrefix=\"uc1\" %>\r\n<html></html>";
            TagPrefixCollection webConfig = ADFWebPageBuilder.GetWebConfigTagPrefixes(Path.Combine(App, "web.config"));

            TagPrefixCollection prefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspx);

            Assert.Equal("Maps.Controls", prefixes.GetTagPrefixByName("map").Namespace);
            Assert.Equal("Maps, Version=1.0", prefixes.GetTagPrefixByName("map").Assembly);
            Assert.Equal("Find", prefixes.GetTagPrefixByName("uc1").Namespace);
            Assert.Equal("ESRI.ArcGIS.ADF.Web.UI.WebControls", TagPrefixHelper.FindNamespaceForTagPrefix(aspx, webConfig, "esri"));
            Assert.Equal(string.Empty, TagPrefixHelper.FindNamespaceForTagPrefix(aspx, webConfig, "none"));
            Assert.Equal("map", TagPrefixHelper.FindTagPrefixForTag("maps.controls", "MAPS, VERSION=1.0", prefixes.GetTagPrefixCollection()).Name);
        }

        // The folder as the virtual directory App of the web server stand-in's site (METABASE_FOLDER, reset by the caller).
        private Site SiteOfApp()
        {
            File.WriteAllText(Path.Combine(_folder, "Metabase.xml"), "<Metabase><Site Id=\"1\" Name=\"Web\" Host=\"localhost\" Port=\"8080\" Root=\"" + _folder +
                "\"><VirtualDirectory Name=\"App\" Path=\"" + App + "\" /></Site></Metabase>");
            Environment.SetEnvironmentVariable("METABASE_FOLDER", _folder);
            return new Site { Host = "localhost", Port = 8080, Path = "App", Name = "App" };
        }

        // A web application's web.config, found through the web server's virtual directory of the site: app settings
        // are added or replaced and a tag prefix is registered once, the rest of the file staying as it was.
        [Fact]
        public void WebConfigEditsChangeOnlyWhatTheyName()
        {
            Site site = SiteOfApp();
            string webConfig = Path.Combine(App, "web.config");
            try
            {
                WebConfigManager.Instance.SetAppSettingKeysInConfig(site, new System.Collections.Specialized.NameValueCollection { { "RequireSSL", "false" } });
                WebConfigManager.Instance.SetAppSettingKeysInConfig(site, new System.Collections.Specialized.NameValueCollection { { "RequireSSL", "true" }, { "LastUpdated", "today" } });
                WebConfigTagPrefixesHelper.AddTagPrefixToWebConfig(webConfig, new TagPrefix("task", "Tasks.Controls", "Tasks"));
                WebConfigTagPrefixesHelper.AddTagPrefixToWebConfig(webConfig, new TagPrefix("task", "Tasks.Controls", "Tasks"));
            }
            finally
            {
                Environment.SetEnvironmentVariable("METABASE_FOLDER", null);
            }

            string text = File.ReadAllText(webConfig);
            Assert.Single(System.Text.RegularExpressions.Regex.Matches(text, "key=\"RequireSSL\""));
            Assert.Contains("<add key=\"RequireSSL\" value=\"true\" />", text);
            Assert.Contains("<add key=\"LastUpdated\" value=\"today\" />", text);
            Assert.Single(System.Text.RegularExpressions.Regex.Matches(text, "tagPrefix=\"task\""));
            Assert.Contains("<pages theme=\"Blue_Bridge\">", text);
            Assert.Contains("<add tagPrefix=\"esri\" namespace=\"ESRI.ArcGIS.ADF.Web.UI.WebControls\"", text);
        }

        // The account a web application runs its local server connections as: its web.config's identity section,
        // protected by the data protection provider, read back by the configuration system.
        [Fact]
        public void IdentityIsWrittenProtectedAndReadBack()
        {
            Site site = SiteOfApp();
            bool impersonate;
            string userName, password, status;
            try
            {
                Assert.True(WebConfigManager.Instance.SetIdentity(site, true, @"LOCAL\mapuser", "Map-Pass1", true, out status), status);
                Assert.True(WebConfigManager.Instance.GetIdentity(site, out impersonate, out userName, out password, out status), status);
            }
            finally
            {
                Environment.SetEnvironmentVariable("METABASE_FOLDER", null);
            }

            string text = File.ReadAllText(Path.Combine(App, "web.config"));
            Assert.Contains("<identity configProtectionProvider=\"DataProtectionConfigurationProvider\">", text);
            Assert.DoesNotContain("Map-Pass1", text);
            Assert.Contains("<pages theme=\"Blue_Bridge\">", text);
            Assert.True(impersonate);
            Assert.Equal(@"LOCAL\mapuser", userName);
            Assert.Equal("Map-Pass1", password);
        }
    }

    // A web application's page read into the model and merged back. The page parser and merger make web controls with
    // a request of their own: they run with the other tests that do (ControlPropertiesTests), after the tests of settings.
    [Collection("Test collection for CSharp.Tests.ControlPropertiesTests")]
    public class WebPageRoundTripTests : WebApplicationFolder
    {
        private static string Collapse(string text)
        {
            return System.Text.RegularExpressions.Regex.Replace(text, @"\s+", " ");
        }

        private string Aspx { get { return Path.Combine(App, "default.aspx"); } }

        private TagPrefixCollection Prefixes()
        {
            TagPrefixCollection prefixes = TagPrefixHelper.GetRegisteredTagPrefixes(File.ReadAllText(Aspx));
            prefixes.IncorporateAdditionalTagPrefixes(ADFWebPageBuilder.GetWebConfigTagPrefixes(Path.Combine(App, "web.config")));
            return prefixes;
        }

        private ADFWebPage Read()
        {
            return ADFWebPageParser.BuildSiteModelFromAspxFile(Aspx, "esri", Prefixes());
        }

        private void Save(ADFWebPage page)
        {
            TagPrefixCollection added;
            AspxXmlHelper.MergeXmlToAspxFile(Aspx, ADFWebPageMerger.MergeWebPageToADFWebPageXmlDocument(Aspx, "esri", page, Prefixes(), out added, "default.aspx").OuterXml);
        }

        // The page read from the template, with its title changed and the table of contents turned on, is merged back:
        // the changed controls are written, the commented map elements stay as they were, and a second save changes
        // nothing more (but blank lines); reading the page again gives what was saved.
        [Fact]
        public void APageReadAndMergedBackKeepsWhatDidNotChange()
        {
            AppDomain.CurrentDomain.SetData(".appPath", App + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            HttpContext.Current = new HttpContext(new HttpRequest("", "http://localhost/", ""), new HttpResponse(new StringWriter()));
            ADFWebPage page = Read();
            Assert.Equal("MapViewer", page.PageTitle.Text);
            Assert.Equal("Map1", page.Map.ID);
            Assert.Null(page.Toc);

            page.PageTitle.Text = "Harbour";
            page.Toc = new Toc { ID = "Toc1", BuddyControl = "Map1" };
            page.SetProperties.AddADFWebControlProperty(typeof(Toc), 0, "ID");
            page.SetProperties.AddADFWebControlProperty(typeof(Toc), 0, "BuddyControl");
            Save(page);
            string saved = File.ReadAllText(Aspx);
            Save(Read());

            Assert.Contains("<asp:Label ID=\"PageTitle\" runat=\"server\" Text=\"Harbour\" />", saved);
            Assert.Contains("<esri:Toc ID=\"Toc1\" runat=\"server\" BuddyControl=\"Map1\" />", saved);
            Assert.Contains("<%--MAP_ELEMENT_COMMENT<esri:OverviewMap ID=\"OverviewMap1\" runat=\"server\" />--%>", saved);
            Assert.Contains("<%@ Register Assembly=\"ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.3.0.0, Culture=neutral\"", saved);
            Assert.Equal(Collapse(saved), Collapse(File.ReadAllText(Aspx)));
            ADFWebPage again = Read();
            Assert.Equal("Harbour", again.PageTitle.Text);
            Assert.Equal("Map1", again.Toc.BuddyControl);
            Assert.Null(again.OverviewMap);
        }
    }
}
