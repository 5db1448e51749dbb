using System;
using System.Xml;

/// <summary>
/// Registers tag prefixes in the pages/controls section of a web application's web.config.
/// </summary>
public static class WebConfigTagPrefixesHelper
{
    private static object webConfigLockObject = new object();

    /// <summary>
    /// Adds &lt;add tagPrefix="..." namespace="..." assembly="..." /&gt; to /configuration/system.web/pages/controls
    /// unless the tag prefix is already registered there for that namespace.
    /// </summary>
    /// <param name="webConfigFilePath">The physical path of the web.config file.</param>
    /// <param name="tag">The tag prefix to register.</param>
    public static void AddTagPrefixToWebConfig(string webConfigFilePath, TagPrefix tag)
    {
        lock (webConfigLockObject)
        {
            XmlDocument webConfigDoc = new XmlDocument();
            webConfigDoc.XmlResolver = null;
            webConfigDoc.PreserveWhitespace = true;
            webConfigDoc.Load(webConfigFilePath);

            XmlElement controls = GetOrCreateElement(webConfigDoc, "configuration", "system.web", "pages", "controls");
            foreach (XmlNode node in controls.SelectNodes("add"))
            {
                if (string.Compare(Utility.GetXmlAttribute(node, "tagPrefix"), tag.Name, true) == 0
                    && string.Compare(Utility.GetXmlAttribute(node, "namespace"), tag.Namespace) == 0)
                    return;
            }

            XmlElement add = webConfigDoc.CreateElement("add");
            add.SetAttribute("tagPrefix", tag.Name);
            add.SetAttribute("namespace", tag.Namespace);
            if (!string.IsNullOrEmpty(tag.Assembly)) add.SetAttribute("assembly", tag.Assembly);
            controls.AppendChild(add);

            webConfigDoc.Save(webConfigFilePath);
        }
    }

    private static XmlElement GetOrCreateElement(XmlDocument doc, params string[] path)
    {
        XmlNode parent = doc;
        foreach (string name in path)
        {
            XmlNode child = parent.SelectSingleNode(name);
            if (child == null) child = parent.AppendChild(doc.CreateElement(name));
            parent = child;
        }
        return (XmlElement)parent;
    }
}
