using System;
using System.Collections.Generic;
using System.IO;
using System.Web.Script.Serialization;
using Xunit;

namespace CSharp.Tests
{
    public class UtilityTests : IDisposable
    {
        private readonly string _site = Path.Combine(Path.GetTempPath(), "utility-tests-" + Guid.NewGuid().ToString("N"));

        public UtilityTests()
        {
            Directory.CreateDirectory(_site);
        }

        public void Dispose()
        {
            Directory.Delete(_site, true);
        }

        // the wizard loads a web application's page and decides from its version and language whether it can edit it
        [Fact]
        public void ReadsTheAdfVersionAndLanguageOfAWebApplicationPage()
        {
            File.WriteAllText(Path.Combine(_site, "default.aspx"),
                "<%@ Page Language=\"VB\" AutoEventWireup=\"true\" CodeFile=\"Default.aspx.vb\" Inherits=\"_Default\" %>\r\n" +
                "<%@ Register Assembly=\"ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.2.0.1324, Culture=neutral, PublicKeyToken=8fc3cc631e44ad86\"\r\n" +
                "    Namespace=\"ESRI.ArcGIS.ADF.Web.UI.WebControls\" TagPrefix=\"esri\" %>\r\n<html><body><form id=\"form1\" runat=\"server\"></form></body></html>");

            Assert.Equal("9.2", Utility.GetVersionOfAdfInWebApplication(_site, "default.aspx"));
            Assert.Equal("VB", Utility.GetLanguageUsedInWebApplication(_site, "default.aspx"));
        }

        // a page that registers no control assembly takes the version of the tag prefixes in web.config; with neither it has none
        [Fact]
        public void VersionFallsBackToWebConfigAndIsEmptyWithoutEither()
        {
            File.WriteAllText(Path.Combine(_site, "default.aspx"), "<%@ Page Language=\"C#\" %><html></html>");
            Assert.Equal(string.Empty, Utility.GetVersionOfAdfInWebApplication(_site, "default.aspx"));

            File.WriteAllText(Path.Combine(_site, "web.config"),
                "<configuration><system.web><pages><controls><add tagPrefix=\"esri\" namespace=\"ESRI.ArcGIS.ADF.Web.UI.WebControls\" " +
                "assembly=\"ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.3.0.1770, Culture=neutral\" /></controls></pages></system.web></configuration>");
            Assert.Equal("9.3", Utility.GetVersionOfAdfInWebApplication(_site, "default.aspx"));
            Assert.Equal("C#", Utility.GetLanguageUsedInWebApplication(_site, "default.aspx"));
        }

        // the sites list pages through the sites after some were deleted
        [Theory]
        [InlineData(21, 10, 2, 2)]  // within the pages: kept
        [InlineData(20, 10, 2, 1)]  // the last page emptied by a delete: back to the last page
        [InlineData(0, 10, 3, 0)]   // no items at all: the first page
        [InlineData(5, 10, -1, 0)]  // before the first page
        public void PaginationStaysWithinThePages(int total, int pageSize, int page, int expected)
        {
            Assert.Equal(expected, Utility.EnsureCorrectPagination(total, pageSize, page));
        }

        // the error handler of 001 writes f('<message>', <exception JSON>) for a partial postback
        [Fact]
        public void ErrorMessageAndExceptionJsonSurviveAJavascriptCall()
        {
            string message = "Site 'A' \"B\" C:\\x\r\n</script><script>alert(1)</script>";
            Exception error;
            try { throw new InvalidOperationException(message, new IOException("disk full")); }
            catch (Exception ex) { error = ex; }

            string call = string.Format("['{0}',{1}]", Utility.MakeStringJavascriptSafe(error.Message), Utility.GetExceptionAsJSON(error));

            Assert.DoesNotContain("</script", call);
            Assert.DoesNotContain("\n", call);
            object[] args = (object[])new JavaScriptSerializer().DeserializeObject(call);
            Assert.Equal(message, args[0]);
            Dictionary<string, object> json = (Dictionary<string, object>)args[1];
            Assert.Equal(message, json["Message"]);
            Assert.Equal(typeof(InvalidOperationException).FullName, json["ExceptionType"]);
            Assert.Contains("ErrorMessageAndExceptionJsonSurviveAJavascriptCall", (string)json["StackTrace"]);
            Assert.Equal("disk full", ((Dictionary<string, object>)json["InnerException"])["Message"]);
        }

        // a test mail from the default settings, which name no sender, fails with its message and throws nothing
        [Fact]
        public void ATestMailThatCannotBeMadeGivesItsMessage()
        {
            Assert.StartsWith("The test email could not be sent: ", new SmtpInfo().TestConnection());
        }
    }
}
