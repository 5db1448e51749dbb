/*
 * Builds an in-memory model of an ArcGIS ADF web page from an .aspx file by turning the markup
 * into an XmlDocument and reading each known control out of it with XPath.
 * BuildSiteModelFromAspxFile prepares the document and the merged tag prefix set, and
 * GetADFWebPageFromXmlDocument fills an ADFWebPage one control at a time. The per-control readers
 * share a small set of generic helpers that find nodes by prefix and name, skip nodes wrapped in
 * esriComment or esriXmlComment elements, and hand each node to
 * AspxXmlHelper.CreateInstanceOfWebControl. Every creation call receives the page's SetProperties
 * collection, so all controls built for one page share it.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using System.Xml;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
using ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.Geometry;
using ESRI.ArcGIS.ADF.Web.UI.WebControls.Migration;

/// <summary>
/// Holds only static members; the parse state is carried by the XmlDocument, namespace manager and
/// tag prefix collection passed between methods.
/// </summary>
public abstract class ADFWebPageParser
    {
    #region Static Methods

    public static ADFWebPage BuildSiteModelFromAspxFile(string filePath, string esriTagPrefix, TagPrefixCollection webConfigTagPrefixes)
        {
        // The .aspx markup is not well-formed XML, so it is first converted, using the web.config
        // prefixes to resolve control elements.
        string xmlFileContents = AspxXmlHelper.ConvertAspxFileToValidXml(filePath, webConfigTagPrefixes);

        XmlDocument xDoc = new XmlDocument();
        // Whitespace is kept, so child lists contain whitespace text nodes; that is why the loops
        // below filter on XmlNodeType.Element before treating a child as a control.
        xDoc.PreserveWhitespace = true;
        xDoc.LoadXml(xmlFileContents);

        // The raw file is read a second time because the registered tag prefixes come from the
        // original .aspx text, not from the converted XML.
        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(filePath);
        TagPrefixCollection tagPrefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspxFileContents);
        // The page's own prefixes are extended with the web.config ones, and this merged set is
        // what every control creation call below receives.
        tagPrefixes.IncorporateAdditionalTagPrefixes(webConfigTagPrefixes);

        return GetADFWebPageFromXmlDocument(xDoc, esriTagPrefix, tagPrefixes);
        }

    public static ADFWebPage GetADFWebPageFromXmlDocument(XmlDocument xDoc, string esriTagPrefix, TagPrefixCollection tagPrefixes)
        {
        XmlNamespaceManager nsmgr = AspxXmlHelper.CreateNsMgr(xDoc);

        ADFWebPage webPage = new ADFWebPage();

        // Single-instance controls are read with instance number 0 and take the first matching
        // element in document order.
        webPage.Map = GetControlFromXmlDocument("Map", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as Map;
        webPage.PrimaryMapResource = GetPrimaryMapResource(xDoc, nsmgr, esriTagPrefix);
        webPage.MapInitialExtent = GetMapInitialExtent(xDoc, nsmgr, esriTagPrefix);
        webPage.Magnifier = GetControlFromXmlDocument("Magnifier", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as Magnifier;
        webPage.MapTips = GetControlFromXmlDocument("MapTips", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as MapTips;
        webPage.OverviewMap = GetControlFromXmlDocument("OverviewMap", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as OverviewMap;
        webPage.ScaleBar = GetControlFromXmlDocument("ScaleBar", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as ScaleBar;
        webPage.Toc = GetControlFromXmlDocument("Toc", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as Toc;
        webPage.ZoomLevel = GetControlFromXmlDocument("ZoomLevel", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as ZoomLevel;
        webPage.MapCopyrightText = GetControlFromXmlDocument("MapCopyrightText", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as MapCopyrightText;
        webPage.PageTitle = GetPageTitleLabelFromXmlDocument(xDoc, nsmgr, tagPrefixes, webPage.SetProperties);
        webPage.Navigation = GetNavigationControlFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, webPage.SetProperties);

        // Every MapResourceManager element is collected, including ones inside comment wrappers,
        // since that reader does not check for comments.
        webPage.MapResourceManagers = GetMapResourceManagerControlsFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, webPage.SetProperties);
        // The map is linked to the first manager in document order, so the Map and the manager
        // list must both be read before this line.
        webPage.Map.MapResourceManagerInstance = webPage.MapResourceManagers[0];

        webPage.GeocodeResourceManager = GetGeocodeResourceManagerControlFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, webPage.SetProperties);
        webPage.GeoprocessingResourceManager = GetGeoprocessingResourceManagerControlFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, webPage.SetProperties);
        webPage.Toolbar = GetToolbarFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, webPage.SetProperties);
        webPage.TaskManager = GetTaskManagerFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, webPage.SetProperties);
        webPage.TaskResults = GetControlFromXmlDocument("TaskResults", xDoc, nsmgr, esriTagPrefix, tagPrefixes, 0, webPage.SetProperties) as TaskResults;
        // Task descriptions come from the TaskManager's child elements and are read separately
        // from the TaskManager control built just above.
        webPage.TaskInfos = GetTasksFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes);
        webPage.WebMapAppLinksMenu = GetWebLinksMenuFromXmlDocument(xDoc, nsmgr, tagPrefixes, webPage.SetProperties);
        // When the document root is an element named ADFWebControls, extenders are collected even
        // if they sit inside comment wrappers; for any other root, commented extenders are
        // skipped.
        bool ignoreEnclosingComments = (xDoc.DocumentElement.LocalName.CompareTo("ADFWebControls")==0);
        webPage.HoverExpandExtenders = GetHoverExpandersFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes, ignoreEnclosingComments, webPage.SetProperties);
        webPage.DockExtenders = GetDockExtendersFromXmlDocument(xDoc, nsmgr, esriTagPrefix, tagPrefixes,ignoreEnclosingComments, webPage.SetProperties);
        return webPage;
        }
    #region Unique parse methods

    #region Required Site Controls

    /// <summary>
    /// Never returns null for a missing title: if no usable node is found, the freshly created
    /// empty Label is returned.
    /// </summary>
    private static Label GetPageTitleLabelFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        Label pageTitleLabel = new Label();

        // Assumes the page title will have the id of "PageTitle"
        XmlNode pageTitleNode = xDoc.SelectSingleNode("//asp:Label[@ID='PageTitle']", nmsmgr);
        // The second ID is tried only when no PageTitle label exists at all; a PageTitle label
        // that sits inside a comment wrapper does not trigger the fallback.
        if (pageTitleNode == null)
            {
            pageTitleNode = xDoc.SelectSingleNode("//asp:Label[@ID='MapViewer_TitleTextShadowLabel']", nmsmgr);
            }
        if (pageTitleNode != null && !IsControlNodeWithinComments(xDoc, pageTitleNode))
            {
            pageTitleLabel = AspxXmlHelper.CreateInstanceOfWebControl(pageTitleNode, 0, tagPrefixes, setProperties) as Label;
            }

        return (pageTitleLabel);
        }

    /// <summary>
    /// Returns string.Empty, not null, when the first Map element is absent, is commented out or
    /// lacks a PrimaryMapResource attribute.
    /// </summary>
    private static string GetPrimaryMapResource(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string tagPrefix)
        {
        XmlNode mapNode = xDoc.SelectSingleNode(string.Format("//{0}:Map", tagPrefix), nmsmgr);
        if (mapNode != null && !IsControlNodeWithinComments(xDoc, mapNode))
            {
            if (mapNode.Attributes["PrimaryMapResource"] != null)
                return (mapNode.Attributes["PrimaryMapResource"].Value);
            }

        return (string.Empty);
        }

    /// <summary>
    /// Returns null when the first Map element is absent or commented out, or when its Extent
    /// attribute is missing or empty.
    /// </summary>
    private static Envelope GetMapInitialExtent(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string tagPrefix)
        {
        XmlNode mapNode = xDoc.SelectSingleNode(string.Format("//{0}:Map", tagPrefix), nmsmgr);
        if (mapNode != null && !IsControlNodeWithinComments(xDoc, mapNode))
            {
            if (mapNode.Attributes["Extent"] != null)
                {
                string extent = mapNode.Attributes["Extent"].Value;
                if (!string.IsNullOrEmpty(extent))
                    {
                    // ConvertFromInvariantString parses the attribute text independently of the
                    // server culture, so the extent format does not change with regional settings.
                    EnvelopeConverter converter = new EnvelopeConverter();
                    return (converter.ConvertFromInvariantString(extent) as Envelope);
                    }
                }
            }
        return (null);
        }
    #endregion

    #region Optional Site Controls


    /// <summary>
    /// Always returns a list, empty when nothing matches; objects that are not HoverExpandExtender
    /// instances are silently dropped.
    /// </summary>
    private static List<HoverExpandExtender> GetHoverExpandersFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, bool ignoreEnclosingComments, ControlPropertiesCollection setProperties)
        {
        List<HoverExpandExtender> hoverExtenders = new List<HoverExpandExtender>();
        List<object> tempControls = GetControlsFromXmlDocument("HoverExpandExtender", xDoc, nmsmgr, esriTagPrefix, tagPrefixes, ignoreEnclosingComments, setProperties);
        if (tempControls != null)
            {
            HoverExpandExtender hExtender;
            foreach (object obj in tempControls)
                {
                hExtender = obj as HoverExpandExtender;
                if (hExtender != null) hoverExtenders.Add(hExtender);
                }
            }
        return (hoverExtenders);
        }

    /// <summary>
    /// Same pattern as the hover extenders: always a list, with any created object that is not a
    /// DockExtender discarded.
    /// </summary>
    private static List<DockExtender> GetDockExtendersFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, bool ignoreEnclosingComments, ControlPropertiesCollection setProperties)
        {
        List<DockExtender> dockExtenders = new List<DockExtender>();
        List<object> tempControls = GetControlsFromXmlDocument("DockExtender", xDoc, nmsmgr, esriTagPrefix, tagPrefixes, ignoreEnclosingComments, setProperties);

        if (tempControls != null)
            {
            DockExtender dExtender;
            foreach(object obj in tempControls)
                {
                dExtender = obj as DockExtender;
                if (dExtender != null) dockExtenders.Add(dExtender);
                }
            }
        return (dockExtenders);
        }

    /// <summary>
    /// Returns null when there is no asp:Menu with ID TitleMenu or when it is inside a comment
    /// wrapper.
    /// </summary>
    private static Menu GetWebLinksMenuFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        Menu webLinksMenu = null;
        XmlNode webLinksMenuNode = xDoc.SelectSingleNode("//asp:Menu[@ID='TitleMenu']", nmsmgr);
        if (webLinksMenuNode != null && !IsControlNodeWithinComments(xDoc, webLinksMenuNode))
            {
            webLinksMenu = AspxXmlHelper.CreateInstanceOfWebControl(webLinksMenuNode, 0, tagPrefixes, setProperties) as Menu;
            if (webLinksMenu != null)
                {
                XmlNode tempItemsNode = null;
                // Only the first child element named items, compared case-insensitively, is used;
                // later ones are ignored.
                foreach(var childNode in webLinksMenuNode.ChildNodes)
                    {
                    XmlNode node = childNode as XmlNode;
                    if (node != null && node.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(node))
                        {
                        if (string.Compare(node.LocalName,"items",true)==0)
                            {
                            tempItemsNode = node;
                            break;
                            }
                        }
                    }
                if (tempItemsNode != null)
                    {
                    // A throwaway root item serves as the owner of the collection that the
                    // recursive reader builds; only its contents are copied into the real menu.
                    MenuItem tempRootItem = new MenuItem();
                    MenuItemCollection tempItems = GetMenuItemsForNode(tempRootItem, tempItemsNode, tagPrefixes, setProperties);
                    if (tempItems != null)
                        {
                        foreach(MenuItem tempMenuItem in tempItems)
                            {
                            // The parsed items are appended after any items that the control
                            // creation step has already put into the menu.
                            webLinksMenu.Items.Add(tempMenuItem);
                            }
                        }
                    }
                }
            }
        return (webLinksMenu);
        }

   
    /// <summary>
    /// Recursively turns MenuItem elements into MenuItem objects, where each element's own MenuItem
    /// children become its ChildItems. Returns null when the node has no children at all, but an
    /// empty collection when it has children and none of them is a MenuItem element, for example
    /// only whitespace.
    /// </summary>
    private static MenuItemCollection GetMenuItemsForNode(MenuItem mRoot, XmlNode node, TagPrefixCollection tgfColl, ControlPropertiesCollection setProperties)
        {
        MenuItemCollection menuItemsCollection = null;
        if (node.HasChildNodes)
            {
            menuItemsCollection = new MenuItemCollection(mRoot);
            }
        foreach(var childNode in node.ChildNodes)
            {
            XmlNode xNode = childNode as XmlNode;
            if (xNode != null && xNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(xNode))
                {
                if (string.Compare(xNode.LocalName,"MenuItem",true)==0)
                    {
                    // Menu items are created with instance number -1, unlike the other controls,
                    // which use 0 or a running counter.
                    MenuItem miTemp = AspxXmlHelper.CreateInstanceOfWebControl(xNode, -1, tgfColl, setProperties) as MenuItem;
                    if (miTemp != null)
                        {
                        menuItemsCollection.Add(miTemp);
                        // The recursion descends into the same element just turned into miTemp, so
                        // the nesting depth of the result matches the markup.
                        MenuItemCollection subItemCollection = GetMenuItemsForNode(miTemp, xNode, tgfColl, setProperties);
                        if (subItemCollection != null)
                            {
                            foreach(MenuItem tempItem in subItemCollection)
                                {
                                miTemp.ChildItems.Add(tempItem);
                                }
                            }
                        }
                    }
                }
            }
        return (menuItemsCollection);
        }

    /// <summary>
    /// Always returns a list; elements whose local name and TaskControl attribute do not match a
    /// configured task are skipped without error.
    /// </summary>
    private static List<TaskInfo> GetTasksFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes)
        {
        List<TaskInfo> tasks = new List<TaskInfo>();
        XmlNode taskManager = xDoc.SelectSingleNode(string.Format("//{0}:TaskManager", esriTagPrefix), nmsmgr);
        if (taskManager != null && taskManager.ChildNodes != null && taskManager.ChildNodes.Count > 0)
            {
            tasks.Clear();
            foreach (XmlNode node in taskManager.ChildNodes)
                {
                if (node.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(node))
                    {
                    TagPrefix prefix = tagPrefixes.GetTagPrefixByNamespace(node.NamespaceURI);
                    string localName = node.LocalName;
                    // A task element whose namespace has no registered tag prefix aborts the whole
                    // page parse with an ApplicationException.
                    if (prefix == null) throw new System.ApplicationException("No TagPrefix found for " + localName);
                    string specificControl = Utility.GetXmlAttribute(node, "TaskControl");

                    TaskInfo task = TaskConfiguration.FindTask(localName, specificControl);
                    if (task != null)
                        {
                        // The configured entry is cloned before the per-page values are set, so
                        // Tag, Title, Path and TaskControl are written to the returned clone.
                        task = task.Clone();
                        // The complete markup of the task element is kept in Tag.
                        task.Tag = node.OuterXml;
                        task.Title = Utility.GetXmlAttribute(node, "Title");
                        task.Path = Utility.GetXmlAttribute(node, "NavigationPath");
                        task.TaskControl = specificControl;
                        tasks.Add(task);
                        }
                    }
                }
            }
        return tasks;
        }

    /// <summary>
    /// Reads only the manager control itself; resource items are not requested, so the out array is
    /// not used.
    /// </summary>
    private static TaskManager GetTaskManagerFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        object[] ni = null;
        XmlNode tm = xDoc.SelectSingleNode(string.Format("//{0}:TaskManager", esriTagPrefix), nmsmgr);
        if (tm != null)
            {
            return (GetResourceManagerFromXmlNode(tm, 0, tagPrefixes, false, setProperties, out ni) as TaskManager);
            }
        return (null);
        }

    /// <summary>
    /// Builds the toolbar through the generic reader, then replaces its item and buddy control
    /// lists with ones parsed from the child collections of the same first Toolbar element.
    /// </summary>
    private static Toolbar GetToolbarFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        Toolbar newToolbar = GetControlFromXmlDocument("Toolbar", xDoc, nmsmgr, esriTagPrefix, tagPrefixes, 0, setProperties) as Toolbar;
        XmlNode tbNode = xDoc.SelectSingleNode(string.Format("//{0}:Toolbar", esriTagPrefix), nmsmgr);
        // If the toolbar element is commented out, the generic reader returns null and that null
        // is returned here unchanged.
        if (tbNode == null || newToolbar == null) return (newToolbar);
        XmlNode itemsNode = null;
        XmlNode buddyItemsNode = null;
        // There is no break here, so if several ToolbarItems or BuddyControls children exist, the
        // last one of each kind wins.
        foreach (XmlNode node in tbNode.ChildNodes)
            {
            if (node.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(node))
                {
                if (string.Compare(node.LocalName, "ToolbarItems", true) == 0)
                    {
                    itemsNode = node;
                    }
                else if (string.Compare(node.LocalName, "BuddyControls", true) == 0)
                    {
                    buddyItemsNode = node;
                    }
                }
            }
        if (itemsNode != null && itemsNode.ChildNodes != null && itemsNode.ChildNodes.Count > 0)
            {
            // Items the creation step may already have added are cleared, so the list holds only
            // what the markup declares, in markup order.
            newToolbar.ToolbarItems.Clear();
            int counter = itemsNode.ChildNodes.Count;
            // itemNumber counts only element children. For example, with children whitespace,
            // item, whitespace, item, the two items get instance numbers 0 and 1.
            int itemNumber = 0;
            for (int i = 0; i < counter; i++)
                {
                XmlNode node = itemsNode.ChildNodes[i];
                if (node.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(node))
                    {
                    ToolbarItem item = AspxXmlHelper.CreateInstanceOfWebControl(node, itemNumber, tagPrefixes, setProperties) as ToolbarItem;
                    newToolbar.ToolbarItems.Add(item);
                    itemNumber++;
                    }
                }
            }
        if (buddyItemsNode != null && buddyItemsNode.ChildNodes != null && buddyItemsNode.ChildNodes.Count > 0)
            {
            // The buddy controls are rebuilt with the same clear-then-add pattern and the same
            // element-only numbering as the toolbar items.
            newToolbar.BuddyControls.Clear();
            int counter = buddyItemsNode.ChildNodes.Count;
            int itemNumber = 0;
            for (int i = 0; i < counter; i++)
                {
                XmlNode node = buddyItemsNode.ChildNodes[i];
                if (node.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(node))
                    {
                    BuddyControl buddy = AspxXmlHelper.CreateInstanceOfWebControl(node, itemNumber, tagPrefixes, setProperties) as BuddyControl;
                    newToolbar.BuddyControls.Add(buddy);
                    itemNumber++;
                    }
                }
            }
        return (newToolbar);
        }

    private static Navigation GetNavigationControlFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        Navigation tempNav = null;
        XmlNode navigationNode = xDoc.SelectSingleNode(string.Format("//{0}:Navigation", esriTagPrefix), nmsmgr);
        if (navigationNode != null && !IsControlNodeWithinComments(xDoc, navigationNode))
            {
            tempNav = AspxXmlHelper.CreateInstanceOfWebControl(navigationNode, 0, tagPrefixes, setProperties) as Navigation;
            XmlNode ndp = null;
            // The DisplayCharacter child is read by hand after creation; the first element with
            // that name, compared case-insensitively, is used.
            foreach(var regNode in navigationNode.ChildNodes)
                {
                XmlNode node = regNode as XmlNode;
                if (node != null && node.NodeType == XmlNodeType.Element)
                    {
                    if (string.Compare(node.LocalName,"DisplayCharacter",true)==0)
                        {
                        ndp = node;
                        break;
                        }
                    }
                }
            if (ndp!=null)
                {
                // A DisplayCharacter object is created only when the control does not already have
                // one, so existing values are kept unless the attributes below override them.
                if (tempNav.DisplayCharacter==null) tempNav.DisplayCharacter = new DisplayCharacter();
                string chridx = Utility.GetXmlAttribute(ndp, "CharacterIndex");
                // Only non-empty attributes override; CharacterIndex goes through Convert.ToInt32,
                // which throws a FormatException on non-numeric text.
                if (!string.IsNullOrEmpty(chridx)) 
                    tempNav.DisplayCharacter.CharacterIndex = Convert.ToInt32(chridx);
                string fntname = Utility.GetXmlAttribute(ndp, "FontName");
                if (!string.IsNullOrEmpty(fntname))
                    tempNav.DisplayCharacter.FontName = fntname;
                }
            }

        return (tempNav);
        }

    private static List<MapResourceManager> GetMapResourceManagerControlsFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        List<MapResourceManager> tempMapRMs = new List<MapResourceManager>();
        XmlNodeList nodes = xDoc.SelectNodes(string.Format("//{0}:MapResourceManager", esriTagPrefix), nmsmgr);
        // instanceNum grows only when a manager is created, so the managers that are kept get
        // consecutive numbers starting at 0.
        int instanceNum = 0;
        if (nodes != null)
            {
            
            foreach (XmlNode node in nodes)
                {
                object[] resourceItems = null;
                MapResourceManager tempMapRM = GetResourceManagerFromXmlNode(node, instanceNum, tagPrefixes, true, setProperties, out resourceItems) as MapResourceManager;
                if (tempMapRM != null)
                    {
                    tempMapRMs.Add(tempMapRM);
                    // The default resource items are replaced only when at least one item element
                    // was parsed; an empty or missing ResourceItems block leaves them untouched.
                    if (resourceItems != null && resourceItems.Length > 0)
                        {
                        tempMapRM.ResourceItems.Clear();
                        foreach (var ri in resourceItems)
                            tempMapRM.ResourceItems.Add(ri as MapResourceItem);
                        }
                    instanceNum++;
                    }
                }
            }
        return (tempMapRMs);
        }

    /// <summary>
    /// Reads only the first GeocodeResourceManager element and does not check for comment wrappers;
    /// returns null when none exists.
    /// </summary>
    private static GeocodeResourceManager GetGeocodeResourceManagerControlFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        GeocodeResourceManager grm = null;
        object[] atts = null;
        XmlNode gvTempNode = xDoc.SelectSingleNode(string.Format("//{0}:GeocodeResourceManager", esriTagPrefix), nmsmgr);
        if (gvTempNode != null)
            {
            grm = GetResourceManagerFromXmlNode(gvTempNode, 0, tagPrefixes, true, setProperties, out atts) as GeocodeResourceManager;
            // Parsed geocode items replace the manager's existing ones only when there is at least
            // one.
            if (atts != null && atts.Length > 0)
                {
                grm.ResourceItems.Clear();
                foreach (object o in atts)
                    {
                    grm.ResourceItems.Add(o as GeocodeResourceItem);
                    }
                }
            }
        return grm;
        }

    
    /// <summary>
    /// Reads only the first GeoprocessingResourceManager element, with the same
    /// replace-only-when-non-empty rule for its resource items.
    /// </summary>
    private static GeoprocessingResourceManager GetGeoprocessingResourceManagerControlFromXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, TagPrefixCollection tagPrefixes, ControlPropertiesCollection setProperties)
        {
        GeoprocessingResourceManager grm = null;
        object[] atts = null;
        XmlNode gpTempNode = xDoc.SelectSingleNode(string.Format("//{0}:GeoprocessingResourceManager", esriTagPrefix), nmsmgr);
        if (gpTempNode!=null)
            {
            grm = GetResourceManagerFromXmlNode(gpTempNode,0,tagPrefixes,true,setProperties, out atts) as GeoprocessingResourceManager;
            if (atts != null && atts.Length > 0)
                {
                grm.ResourceItems.Clear();
                foreach(object o in atts)
                    {
                    grm.ResourceItems.Add(o as GeoprocessingResourceItem);
                    }
                }
            }
        return grm;
        }

    #endregion

    #endregion
    #region Generic Node Methods

    /// <summary>
    /// Uses only the first match in document order; if that match is inside a comment wrapper, null
    /// is returned even when a later uncommented match exists.
    /// </summary>
    private static object GetControlFromXmlDocument(string controlName, XmlDocument xDoc, XmlNamespaceManager nmsmgr, string tagPrefix, TagPrefixCollection tagPrefixes, int controlInstanceNumber, ControlPropertiesCollection setProperties)
        {
        XmlNode controlNode = xDoc.SelectSingleNode(
            string.Format("//{0}:{1}", tagPrefix, controlName), nmsmgr);

        if ((controlNode != null) && !IsControlNodeWithinComments(xDoc, controlNode))
            {
            return AspxXmlHelper.CreateInstanceOfWebControl(controlNode, controlInstanceNumber, tagPrefixes, setProperties);
            }
        return (null);
        }

    /// <summary>
    /// Returns null only if SelectNodes does; otherwise a list, possibly empty.
    /// </summary>
    private static List<object> GetControlsFromXmlDocument(string controlName, XmlDocument xDoc, XmlNamespaceManager nmsmgr, string tagPrefix, TagPrefixCollection tagPrefixes, bool ignoreEnclosingComments, ControlPropertiesCollection setProperties)
        {
        List<object> retList = null;
        XmlNodeList nodes = xDoc.SelectNodes(
            string.Format("//{0}:{1}", tagPrefix, controlName), nmsmgr);

        if (nodes != null)
            {
            retList = new List<object>();
            int i = 0;
            foreach (XmlNode node in nodes)
                {
                if (!IsControlNodeWithinComments(xDoc, node) || ignoreEnclosingComments)
                    {
                    retList.Add(
                        AspxXmlHelper.CreateInstanceOfWebControl(node, i, tagPrefixes, setProperties));
                    }
                // The counter advances for every match, skipped ones included. For example, with
                // three matches where the second is commented, the created controls get instance
                // numbers 0 and 2.
                i++;
                }
            }
        return (retList);
        }

    /// <summary>
    /// Creates the control for the node and, when getResources is true, builds one object per
    /// element child of its first ResourceItems child. resourceItems stays null when getResources
    /// is false or no ResourceItems child exists, and is an empty array when that child has no
    /// elements.
    /// </summary>
    private static object GetResourceManagerFromXmlNode(XmlNode node, int controlInstance, TagPrefixCollection tagPrefixes, bool getResources, ControlPropertiesCollection setProperties, out object[] resourceItems)
        {
        object retValue = null;
        resourceItems = null;
        if (node != null)
            {
            retValue = AspxXmlHelper.CreateInstanceOfWebControl(node, controlInstance, tagPrefixes, setProperties);
            if (getResources)
                {
                XmlNode resourceInfoNode = null;
                foreach(var childNode in node.ChildNodes)
                    {
                    XmlNode xNode = childNode as XmlNode;
                    if (xNode != null && xNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(xNode))
                        {
                        if (string.Compare(xNode.LocalName,"ResourceItems",true)==0)
                            {
                            resourceInfoNode = xNode;
                            break;
                            }
                        }
                    }
                if (resourceInfoNode != null && resourceInfoNode.ChildNodes != null)
                    {
                    List<object> resourceItemsList = new List<object>();
                    int counter = resourceInfoNode.ChildNodes.Count;
                    int instanceCounter = 0;
                    for(int i=0;i<counter;i++)
                        {
                        XmlNode childNode = resourceInfoNode.ChildNodes[i];
                        if (childNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(childNode))
                            {
                            // Resource items get their own counter that starts at 0 for each
                            // manager and counts only element children.
                            object tempObj = AspxXmlHelper.CreateInstanceOfWebControl(childNode, instanceCounter, tagPrefixes, setProperties);
                            resourceItemsList.Add(tempObj);
                            instanceCounter++;
                            }
                        }
                    // The list is copied into a fixed array because the caller receives the items
                    // through the object[] out parameter.
                    resourceItems = new object[resourceItemsList.Count];
                    resourceItemsList.CopyTo(resourceItems);
                    }
                }
            
            }
        return (retValue);
        }
    #endregion
    #region HelperMethods
    /// <summary>
    /// Walks the ancestors from the node's parent up to the document and reports true as soon as
    /// one has the local name esriComment or esriXmlComment; the node itself is not tested.
    /// </summary>
    private static bool IsControlNodeWithinComments(XmlDocument xDoc, XmlNode node)
        {
        bool isInComments = false;
        XmlNode tempNode = (node != null ? node.ParentNode : null);
        while (tempNode != null)
            {
            if (tempNode.LocalName.Equals("esriComment") || tempNode.LocalName.Equals("esriXmlComment"))
                {
                isInComments = true;
                break;
                }
            tempNode = tempNode.ParentNode;
            }
        return (isInComments);
        }
    #endregion
    #endregion
    }
