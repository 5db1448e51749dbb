/*
 * One test builds two labels from page XML through AspxXmlHelper, changes both, records the change
 * of only one, and checks which attributes each label gets when it is written into a new element.
 */
using System.Linq;
using System.Web.UI.WebControls;
using System.Xml;
using Xunit;

namespace CSharp.Tests
{
    public class ControlPropertiesTests
    {
        // the page parser reads controls from the page's XML and records what each instance sets; the merger then
        // writes back only those properties, plus the ones the wizard recorded when it changed them
        [Fact]
        public void OnlyPropertiesReadFromThePageOrRecordedAreWrittenBack()
        {
            TagPrefixCollection prefixes = new TagPrefixCollection();
            // Maps the asp tag prefix to the namespace and assembly of Label, so
            // CreateInstanceOfWebControl can turn an asp:Label node into a Label.
            prefixes.AddTagPrefix(new TagPrefix("asp", "System.Web.UI.WebControls", typeof(Label).Assembly.FullName));
            XmlDocument doc = new XmlDocument();
            doc.LoadXml("<html xmlns=\"http://www.w3.org/1999/xhtml\" xmlns:asp=\"urn:asp\">" +
                "<asp:Label ID=\"PageTitle\" Text=\"Parcels\" Visible=\"False\" BorderStyle=\"Dotted\" />" +
                "<asp:Label ID=\"Subtitle\" ToolTip=\"roads\" /></html>");
            // The query finds both labels only if the manager CreateNsMgr builds from doc binds
            // asp to urn:asp, as the document does.
            XmlNodeList nodes = doc.SelectNodes("//asp:Label", AspxXmlHelper.CreateNsMgr(doc));
            ControlPropertiesCollection setProperties = new ControlPropertiesCollection();

            // The second argument is the control's index. The record below names the same type and
            // index 0, so it covers the title but not the subtitle at index 1.
            Label title = (Label)AspxXmlHelper.CreateInstanceOfWebControl(nodes[0], 0, prefixes, setProperties);
            Label subtitle = (Label)AspxXmlHelper.CreateInstanceOfWebControl(nodes[1], 1, prefixes, setProperties);
            title.CssClass = "title";
            setProperties.AddADFWebControlProperty(typeof(Label), 0, "CssClass");
            subtitle.CssClass = "not recorded";

            XmlElement titleNode = doc.CreateElement("asp", "Label", "urn:asp");
            XmlElement subtitleNode = doc.CreateElement("asp", "Label", "urn:asp");
            AspxXmlHelper.SerializeWebControlToXml(doc, titleNode, title, 0, false, setProperties);
            AspxXmlHelper.SerializeWebControlToXml(doc, subtitleNode, subtitle, 1, false, setProperties);

            // BorderStyle, Text and Visible come from the page and CssClass from the record, while
            // the subtitle's unrecorded CssClass is left out.
            Assert.Equal(new[] { "BorderStyle=Dotted", "CssClass=title", "ID=PageTitle", "Text=Parcels", "Visible=False" }, Attributes(titleNode));
            Assert.Equal(new[] { "ID=Subtitle", "ToolTip=roads" }, Attributes(subtitleNode));
        }

        private static string[] Attributes(XmlElement node)
        {
            return node.Attributes.Cast<XmlAttribute>().Select(a => a.Name + "=" + a.Value).OrderBy(s => s, System.StringComparer.Ordinal).ToArray();
        }
    }
}
