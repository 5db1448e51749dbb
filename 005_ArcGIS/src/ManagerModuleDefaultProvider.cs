/*
 * Builds a ManagerModule from the Module.xml file in the module's folder under the web
 * application. GetManagerModule maps the path through the current request and loads the XML. It
 * then fills in the start page, resource file, dependency, edition and level, followed by menu
 * items, module-level help topics and home page links. Display strings are looked up in the global
 * resource file named by ResourceFileName, and the resource ID itself is used when the lookup
 * gives nothing. Because it uses HttpContext.Current, it must run during a web request.
 */
using System;
using System.Xml;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Diagnostics;
using System.IO;
using ESRI.ArcGIS.ADF.ApplicationBuilder;

public class ManagerModuleDefaultProvider : IManagerModuleProvider
{
    public IManagerModule GetManagerModule(string id, string path)
    {
        ManagerModule mod = new ManagerModule();
        mod.ID = id;
        mod.PathFromRoot = path;
        // Load the Module XML file and initialize the menu items
        XmlDocument doc = new XmlDocument();
        // The path is appended to "~", so "/Modules/Services" maps to
        // "~/Modules/Services/Module.xml".
        string moduleConfigFile =HttpContext.Current.Server.MapPath("~" + path + "/Module.xml");
        if (!File.Exists(moduleConfigFile))
        {
            // A missing file stops loading with an ApplicationException that names the module ID
            // and the path that was checked.
            throw new ApplicationException(
                string.Format("Could not find Module.xml for Module [{0}]. I looked under {1}. Please check if it exists.", 
                id, 
                moduleConfigFile));
        }
        doc.Load(moduleConfigFile);
        XmlNode homeNode = doc.SelectSingleNode("/Module/StartPage");
        // Without a StartPage node the module starts at "Default.aspx".
        mod.InitialPagePath = (homeNode == null) ? "Default.aspx" : homeNode.InnerText;

        XmlNode resourceNode = doc.SelectSingleNode("/Module/ResourceFileName");
        // Debug.Assert checks only in debug builds. In any build, a missing node makes the next
        // line throw on InnerText.
        Debug.Assert(resourceNode != null, " Module.xml must contain a resource node ");
        mod.ResourceFileName = resourceNode.InnerText;
        mod.HeaderResourceID  = Utility.GetXmlAttribute(resourceNode, "header_resourceid");

        XmlNode somDependentNode = doc.SelectSingleNode("/Module/SOMDependent");
        string dependency = (somDependentNode != null) ? somDependentNode.InnerText : string.Empty;
        bool somDependentTemp;
        // SOMDependent is set only when the node has text. Text that does not parse as a boolean
        // sets it to false.
        if (!string.IsNullOrEmpty(dependency))
        {
            somDependentTemp = false;
            bool.TryParse(dependency, out somDependentTemp);
            mod.SOMDependent = somDependentTemp;
        }

        // capture Server Edition setting if exists
        // Set the server edition - if empty or not present, the default is the maximum
        XmlNode serverEditionNode = doc.SelectSingleNode("/Module/ServerEdition");
        string sEdition = (serverEditionNode != null) ? serverEditionNode.InnerText : string.Empty;
        // Enum.Parse is case-sensitive and throws on names outside ServerEdition. Absent or empty
        // text leaves the module's own default.
        if (!string.IsNullOrEmpty(sEdition))
            mod.ServerEdition = (ServerEdition)Enum.Parse(typeof(ServerEdition), sEdition);
        // Set Server Level - default is the maximum
        XmlNode serverLevelNode = doc.SelectSingleNode("/Module/ServerLevel");
        string sLevel = (serverLevelNode != null) ? serverLevelNode.InnerText : string.Empty;
        if (!string.IsNullOrEmpty(sLevel))
            mod.ServerLevel = (ServerLevel)Enum.Parse(typeof(ServerLevel), sLevel);

        // Cycle thru all the nodes under "MenuItems" and add 'em in.
        XmlNodeList menu = doc.SelectNodes("/Module/MenuItems/MenuItem");
        // Each MenuItem node becomes one ManagerMenuItem, added in document order.
        foreach (XmlNode node in menu)
        {
            ManagerMenuItem mmi = new ManagerMenuItem();
            mmi.ID = Utility.GetXmlAttribute(node, "id");
            var pageTitleResourceId = Utility.GetXmlAttribute(node, "title_resourceid");
            // if this is null, the HttpContext will throw an exception regarding expected
            // parameters of TryGetGlobalResourceObject: null parameter
            mmi.PageTitle = (pageTitleResourceId == null) ? "" : HttpContext.GetGlobalResourceObject(mod.ResourceFileName, pageTitleResourceId) as string;
            // Without title_resourceid the title was set to "", which this fallback leaves alone.
            // With an ID whose lookup fails, the title becomes the ID text.
            mmi.PageTitle = mmi.PageTitle ?? pageTitleResourceId;

            mmi.Display = Utility.GetXmlAttributeAsBool(node, "display");
            mmi.SOMDependent = Utility.GetXmlAttributeAsBool(node, "SOMDependent");
            mmi.ResourceID = Utility.GetXmlAttribute(node, "resourceid");
            mmi.PageToLoad = Utility.GetXmlAttribute(node, "page");

            // Edition and level per item follow the module rules: set only when given, parsed
            // case-sensitively, and unknown names throw.
            sEdition = Utility.GetXmlAttribute(node, "edition");
            if (!string.IsNullOrEmpty(sEdition))
                mmi.ServerEdition = (ServerEdition)Enum.Parse(typeof(ServerEdition), sEdition);
            
            sLevel = Utility.GetXmlAttribute(node, "level");
            if (!string.IsNullOrEmpty(sLevel))
                mmi.ServerLevel = (ServerLevel)Enum.Parse(typeof(ServerLevel), sLevel);

            // See if there is a HelpTopicNode under this node
            XmlNode helpTopicNode = node.SelectSingleNode("HelpTopic");
            if (helpTopicNode == null)
            {
                mmi.HelpTopic = null;
            }
            else
            {
                HelpTopic ht = new HelpTopic();
                ht.TopicID = Utility.GetXmlAttribute(helpTopicNode, "id");

                string htHrefResourceID;

                htHrefResourceID = Utility.GetXmlAttribute(helpTopicNode, "resourceid");
                ht.DisplayText = HttpContext.GetGlobalResourceObject(mod.ResourceFileName, htHrefResourceID) as string;
                ht.DisplayText = ht.DisplayText ?? htHrefResourceID;

                ht.HelpLinkUrl = Utility.GetXmlAttribute(helpTopicNode, "url");
                bool bValue;
                // visible is applied only when it parses as a boolean; otherwise the HelpTopic
                // keeps its default.
                if (bool.TryParse(Utility.GetXmlAttribute(helpTopicNode, "visible"), out bValue))
                {
                    ht.Visible = bValue;
                }
                mmi.HelpTopic = ht;
            }
            mod.MenuItems.Add(mmi);
        }

        // Add all declared HelpTopics
        XmlNodeList helpTopics = doc.SelectNodes("/Module/HelpTopics/HelpTopic");
        // Module-level help topics follow the same rules as those nested in menu items but are
        // stored in HelpTopics.
        foreach (XmlNode htNode in helpTopics)
        {
            HelpTopic ht = new HelpTopic();
            ht.TopicID = Utility.GetXmlAttribute(htNode, "id");

            var htHrefResourceID = Utility.GetXmlAttribute(htNode, "resourceid");
            ht.DisplayText = HttpContext.GetGlobalResourceObject(mod.ResourceFileName, htHrefResourceID) as string;
            ht.DisplayText = ht.DisplayText ?? htHrefResourceID;

            ht.HelpLinkUrl = Utility.GetXmlAttribute(htNode, "url");
            bool bValue;
            if (bool.TryParse(Utility.GetXmlAttribute(htNode, "visible"), out bValue))
            {
                ht.Visible = bValue;
            }
            mod.HelpTopics.Add(ht);
        }

        // Cycle thru all the HomePageLink nodes under "HomePageLinks" and add 'em in.
        XmlNodeList allLinks = doc.SelectNodes("/Module/HomePageLinks/HomePageLink");
        // Application root of the current request, used as the prefix for icon paths.
        string appRoot = HttpContext.Current.Request.ApplicationPath;
        foreach (XmlNode linksNode in allLinks)
        {
            HomePageLink hpl = new HomePageLink();
            hpl.ModuleId = mod.ID;
            // With appRoot "/Manager", PathFromRoot "/Modules/Services" and IconPath
            // "images/icon.png", this gives "/Manager/Modules/Services/images/icon.png".
            hpl.IconPath = string.Format("{0}{1}/{2}", appRoot, mod.PathFromRoot, Utility.GetXmlAttribute(linksNode, "IconPath"));
            hpl.OnClickMenuItem_id = Utility.GetXmlAttribute(linksNode, "OnClickMenuItem_id");
            // Priority is kept as the raw attribute string; nothing parses it here.
            hpl.Priority = Utility.GetXmlAttribute(linksNode, "Priority");
            hpl.DisplayText_resourceid = Utility.GetXmlAttribute(linksNode, "DisplayText_resourceid");
            hpl.SOMDependent = Utility.GetXmlAttributeAsBool(linksNode, "SOMDependent");
            hpl.DisplayText = HttpContext.GetGlobalResourceObject(mod.ResourceFileName, hpl.DisplayText_resourceid) as string;
            hpl.DisplayText = hpl.DisplayText ?? hpl.DisplayText_resourceid;
            
            mod.HomePageLinks.Add(hpl);
        }

        return mod;
    }
}
