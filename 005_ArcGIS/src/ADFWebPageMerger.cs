/*
 * Turns an ADFWebPage object model into an XmlDocument that mirrors ASP.NET page markup. It either
 * updates an existing aspx file that has been converted to XML, or builds a fresh document under
 * an ADFWebControls root. MergeADFPageControlsToXmlDocument drives a fixed sequence over one
 * shared XmlDocument and namespace manager: resource managers first, then the Map and its map
 * elements, toolbar, tasks, menu and extenders, and finally commenting out or restoring map
 * elements. Several steps mutate the page model before its node is serialized, and
 * webPage.SetProperties travels with every serialization call. Task tag prefixes must be added to
 * the prefix collection before the merge starts, or the task step throws.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Xml;
using System.Web.UI;
using System.IO;
using Extenders = AjaxControlToolkit;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer;
using ESRI.ArcGIS.ADF.Web.Geometry;
using ESRI.ArcGIS.ADF.Web.Display.Drawing;
using System.Web.UI.WebControls;
using System.Web;
using System.Xml.Schema;
using ESRI.ArcGIS.ADF.Web.DataSources;
using System.Xml.Serialization;
using System.Reflection;

/// <summary>
/// Class for merging an arcgis server manager aspx file and an xml document file with 
/// web page data.
/// </summary>
public abstract class ADFWebPageMerger
{
    /// <summary>
    /// Method for merging an aspx file into an xml document containing the properties of the adf page.
    /// </summary>
    /// <param name="filePath"></param>
    /// <param name="esriTagPrefix"></param>
    /// <param name="webPage"></param>
    /// <param name="allTagPrefixes"></param>
    /// <param name="additionalTagPrefixes"></param>
    /// <param name="aspxFileName"></param>
    /// <returns></returns>
    public static XmlDocument MergeWebPageToADFWebPageXmlDocument(string filePath, string esriTagPrefix, ADFWebPage webPage, TagPrefixCollection allTagPrefixes, out TagPrefixCollection additionalTagPrefixes, string aspxFileName)
    {
        // Fix aspx document so it is valid xml
        string aspxAsXML = AspxXmlHelper.ConvertAspxFileToValidXml(filePath, allTagPrefixes);

        // get adf namespace
        TagPrefix esriADFControlPrefix = allTagPrefixes.GetTagPrefixByName(esriTagPrefix);
        // When no prefix with esriTagPrefix's name is registered, the ADF web controls namespace
        // is used, so new ESRI elements can still be created with a namespace URI.
        string esriNamespace = esriADFControlPrefix == null ? "ESRI.ArcGIS.ADF.Web.UI.WebControls" : esriADFControlPrefix.Namespace;

        // Task control types need a prefix whose namespace and assembly match. The missing ones
        // are collected here and folded into allTagPrefixes before merging, because
        // MergeTaskInfosToXmlDocument throws ApplicationException for any task control type it
        // cannot resolve.
        TagPrefixCollection ptp = GetAdditionalTagPrefixesForTasks(allTagPrefixes, webPage.TaskInfos);
        allTagPrefixes.IncorporateAdditionalTagPrefixes(ptp);

        // Merge ADFPage into the aspx document
        return MergeADFPageControlsToXmlDocument(webPage, aspxAsXML, esriTagPrefix, esriNamespace,
            allTagPrefixes, out additionalTagPrefixes, aspxFileName, true);
    }

    /// <summary>
    /// Method for merging adf web page properties into a new xml document object.
    /// </summary>
    /// <param name="webPage"></param>
    /// <param name="esriTagPrefix"></param>
    /// <param name="esriNamespace"></param>
    /// <param name="tagPrefixes"></param>
    /// <param name="additionalTagPrefixes"></param>
    /// <param name="webPageName"></param>
    /// <returns></returns>
    public static XmlDocument SerializeADFPageControlsToXmlDocument(ADFWebPage webPage, string esriTagPrefix,
        string esriNamespace, TagPrefixCollection tagPrefixes, out TagPrefixCollection additionalTagPrefixes,
        string webPageName)
    {
        // The task prefix collection is completed before merging, for the same reason as in the
        // file-based path, because MergeTaskInfosToXmlDocument requires a prefix for every task
        // control type.
        TagPrefixCollection ptp = GetAdditionalTagPrefixesForTasks(tagPrefixes, webPage.TaskInfos);
        tagPrefixes.IncorporateAdditionalTagPrefixes(ptp);
        // Passing String.Empty makes the merge build a fresh ADFWebControls document, and
        // isFinalMerge false lets missing control elements be created and map elements be marked
        // with simple XML comments.
        return MergeADFPageControlsToXmlDocument(webPage, String.Empty, esriTagPrefix, esriNamespace, 
            tagPrefixes, out additionalTagPrefixes, webPageName, false);     
    }

    /// <summary>
    /// Merge method is broken out into static method because it gets called from several different methods.
    /// 
    /// Normally when being called from the serialize methods, aspxAsXML will be string.Empty.
    /// </summary>
    /// <param name="webPage"></param>
    /// <param name="aspxAsXML"></param>
    /// <param name="esriTagPrefix"></param>
    /// <param name="esriNamespace"></param>
    /// <param name="tagPrefixes"></param>
    /// <param name="additionalPrefixes"></param>
    /// <param name="webPageName"></param>
    /// <param name="isFinalMerge"></param>
    /// <returns></returns>
    public static XmlDocument MergeADFPageControlsToXmlDocument(ADFWebPage webPage, string aspxAsXML,
        string esriTagPrefix, string esriNamespace, TagPrefixCollection tagPrefixes, out TagPrefixCollection additionalPrefixes,
        string webPageName, bool isFinalMerge)
    {
        // Records whether the document was generated here rather than read from aspx, which later
        // decides whether a non-final merge adjusts comments at all.
        bool isFreshDocument = false;
        if (String.IsNullOrEmpty(aspxAsXML))
        {
            isFreshDocument = true;
            // These name/value pairs become attributes on the generated root element, recording
            // page name, ESRI tag prefix, namespace and ADF version alongside the controls.
            NameValueCollection extraAttributes = new NameValueCollection();
            extraAttributes.Add("name", webPageName);
            extraAttributes.Add("tagPrefix", esriTagPrefix);
            extraAttributes.Add("esriNamespace", esriNamespace);
            extraAttributes.Add("adfVersion", Utility.GetADFVersion());
            // Builds markup with no body text and an ADFWebControls root.
            // AppendControlElementToXmlDocument recognises this root by name and places new
            // controls directly under it.
            aspxAsXML = AspxXmlHelper.GetValidXmlStringForWebFormText(String.Empty, 
                tagPrefixes, "ADFWebControls", extraAttributes, false);
        }

        // A null XmlResolver keeps LoadXml from fetching external DTDs or entities. Preserved
        // whitespace keeps the aspx layout, so the newline formatting nodes added later sit
        // alongside the original text.
        XmlDocument xDoc = new XmlDocument();
        xDoc.XmlResolver = null;
        xDoc.PreserveWhitespace = true;
        xDoc.LoadXml(aspxAsXML);

        // This single namespace manager resolves the prefixes in every XPath query below, such as
        // "//prefix:Map". Both the ESRI prefix and "asp" have to be known to it for lookups to
        // match.
        XmlNamespaceManager nsmgr = AspxXmlHelper.CreateNsMgr(xDoc);

        //first merge in the map resource managers
        MergeMapResourceManagersToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, 
            webPage.MapResourceManagers, webPage.SetProperties);
        // Resource managers are merged before any control that references them by ID. Unlike web
        // controls, they are created when absent regardless of isFinalMerge.
        MergeGeocodeResourceManagerToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, 
            webPage.GeocodeResourceManager, webPage.SetProperties);
        MergeGeoprocessingResourceManagerToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.GeoprocessingResourceManager, webPage.SetProperties);

        // This flag is passed as forceNewNode. On a final merge into an existing aspx, a control
        // element missing from the markup is not created. On a non-final merge it is appended with
        // an ID such as "Map1".
        bool mergeCommentRemoveOrAdd = !isFinalMerge;

        // The Map node must exist before the next step, which only looks it up. On a final merge
        // with no Map element, primary resource and extent are silently not written.
        MergeWebControlToXmlDocument("Map", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.Map, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);

        //call to set the map resource item and extent, if needed
        SetPrimaryMapResourceAndExtentForMap(webPage.PrimaryMapResource, webPage.MapInitialExtent, 
            xDoc, nsmgr, esriTagPrefix, esriNamespace, tagPrefixes);

        //call to see if magnifier map resource is valid or not, if not, pick first map resource item
        //in magnifier map resource manager
        SetMagnifierMapResourceFromResourceManager(webPage);
        // SetMagnifierMapResourceFromResourceManager runs first, so the resource, manager and map
        // IDs it assigns, and the SetProperties entries it adds, are included when the magnifier
        // is serialized here.
        MergeWebControlToXmlDocument("Magnifier", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.Magnifier, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        MergeWebControlToXmlDocument("MapTips", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.MapTips, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        MergeWebControlToXmlDocument("ScaleBar", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.ScaleBar, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        MergeWebControlToXmlDocument("Toc", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.Toc, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        MergeWebControlToXmlDocument("ZoomLevel", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.ZoomLevel, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        MergeWebControlToXmlDocument("MapCopyrightText", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.MapCopyrightText, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);

        MergeNavigationControlToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, webPage.Navigation, 
            mergeCommentRemoveOrAdd, webPage.SetProperties);

        // The page title is written into the first asp:Label found in document order, using the
        // Label type's namespace rather than the ESRI one.
        MergeWebControlToXmlDocument("Label", xDoc, nsmgr, "asp", 
            typeof(Label).Namespace, webPage.PageTitle, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);

        //call to see if the overview map map resource is valid or not, if not, pick
        //first map resource item in overview map map resource manager
        SetOverviewMapResourceFromResourceManager(webPage);
        // The overview map's resource, manager and map IDs were corrected on the model just
        // before, so they are serialized here.
        MergeWebControlToXmlDocument("OverviewMap", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.OverviewMap, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        // The toolbar element is fetched through GetResourceManagerNodeFromXmlDocument, which
        // always creates it when missing, even on a final merge.
        MergeToolbarControlToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, 
            webPage.Toolbar, tagPrefixes, webPage.SetProperties);
        MergeWebControlToXmlDocument("TaskResults", xDoc, nsmgr, esriTagPrefix, esriNamespace,
            webPage.TaskResults, 0, mergeCommentRemoveOrAdd, webPage.SetProperties);
        // The task step fills additionalPrefixes with the prefix of every task it stamps. That
        // collection is the out value the caller receives.
        MergeTasksToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, webPage, tagPrefixes, out additionalPrefixes);
        // The menu and both extender lists follow the same forceNewNode rule as the map elements.
        MergeMenuControlToXmlDocument(xDoc, nsmgr, tagPrefixes, webPage.WebMapAppLinksMenu, 
            mergeCommentRemoveOrAdd, webPage.SetProperties);

        // Extenders are looked up by TargetControlID, so they are matched to controls whose nodes
        // were merged above.
        MergeHoverExpandExtendersToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, 
            tagPrefixes, webPage.HoverExpandExtenders, mergeCommentRemoveOrAdd, webPage.SetProperties);

        // Dock extenders are merged last among the controls. Their nodes must exist before the
        // comment pass below can locate them by ID.
        MergeDockExtendersToXmlDocument(xDoc, nsmgr, esriTagPrefix, esriNamespace, tagPrefixes, 
            webPage.DockExtenders, mergeCommentRemoveOrAdd, webPage.SetProperties);
        
        // comment out/uncomment map element nodes
        if (isFinalMerge)
        {
            // A final merge works on the real aspx, so nodes for absent controls are wrapped with
            // comment-node operations, and nodes for present controls have them removed.
            PerformCommentOperationsForMapElements(xDoc, nsmgr, esriTagPrefix, esriNamespace, 
                tagPrefixes, webPage, false);
        }
        else
        {
            // Non-final merges adjust comments only on freshly generated documents, using simple
            // XML comments. An existing aspx loaded for editing keeps its current comment state.
            if (isFreshDocument)
            {
                PerformCommentOperationsForMapElements(xDoc, nsmgr, esriTagPrefix, esriNamespace, 
                    tagPrefixes, webPage, true);
            }
        }

        // The document still carries the formatting nodes and comment markers added above.
        // Converting it back to aspx text is the caller's responsibility.
        return xDoc;
    }

    /// <summary>
    /// This method will ensure that the primary map resource and extent is properly formed for the map control.
    /// </summary>
    /// <param name="mapPrimaryResource"></param>
    /// <param name="extent"></param>
    /// <param name="xDoc"></param>
    /// <param name="nmsmgr"></param>
    /// <param name="esriTagPrefix"></param>
    /// <param name="esriNamespace"></param>
    /// <param name="coll"></param>
    private static void SetPrimaryMapResourceAndExtentForMap(string mapPrimaryResource, Envelope extent, 
        XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, TagPrefixCollection coll)
    {
        // Lookup only, never creation. Whether a Map element exists was settled by the Map merge
        // that runs before this method.
        XmlNode mapResourceNode = GetWebControlNodeinXmlDocument("Map", xDoc,
                nmsmgr, esriTagPrefix, esriNamespace, 0, false);
        // With no Map element, neither the primary resource nor the extent is written anywhere.
        if (mapResourceNode != null)
        {
            // An empty or null resource name removes the attribute, so the markup never carries an
            // empty PrimaryMapResource value.
            if (string.IsNullOrEmpty(mapPrimaryResource))
            {
                mapResourceNode.Attributes.RemoveNamedItem("PrimaryMapResource");
            }
            else
            {
                // The existing attribute is reused when present, so its position among the
                // element's attributes is kept. Otherwise it is created and attached before the
                // value is set.
                XmlAttribute atr = mapResourceNode.Attributes["PrimaryMapResource"];
                if (atr == null)
                {
                    atr = xDoc.CreateAttribute("PrimaryMapResource");
                    mapResourceNode.Attributes.SetNamedItem(atr);
                }
                atr.Value = mapPrimaryResource;
            }
            // A null extent removes any Extent attribute, mirroring how PrimaryMapResource is
            // handled.
            if (extent == null)
            {
                mapResourceNode.Attributes.RemoveNamedItem("Extent");
            }
            else
            {
                XmlAttribute atrExtent = mapResourceNode.Attributes["Extent"];
                if (atrExtent == null)
                {
                    atrExtent = xDoc.CreateAttribute("Extent");
                    mapResourceNode.Attributes.SetNamedItem(atrExtent);
                }
                // ConvertToInvariantString formats with the invariant culture, so the stored
                // envelope text does not change with the server's decimal separator.
                EnvelopeConverter conv = new EnvelopeConverter();
                atrExtent.Value = conv.ConvertToInvariantString(extent);
            }
        }
    }

    /// <summary>
    /// This method looks up the map resource name on the magnifier, then looks in the
    /// map resource manager to see if it has that map resource item. If not, it picks the 
    /// first map resource item in the map resource manager.
    /// </summary>
    /// <param name="wPage"></param>
    private static void SetMagnifierMapResourceFromResourceManager(ADFWebPage wPage)
    {
        // Without a magnifier nothing is changed, and the magnifier's node is left for the comment
        // pass to handle.
        if (wPage.Magnifier != null)
        {
            bool itemFound = false;
            // Defaults to the first map resource manager. That is the manager used when no item
            // name matches the magnifier's resource.
            MapResourceManager mrsrcMgr = wPage.MapResourceManagers[0];
            // Every item of every manager is compared. The break leaves only the inner loop, so a
            // later manager holding an item of the same name becomes the match.
            foreach (MapResourceManager item in wPage.MapResourceManagers)
            {
                foreach (MapResourceItem rItem in item.ResourceItems)
                {
                    // string.Compare with two arguments is culture-sensitive and case-sensitive,
                    // so "World" and "world" do not match.
                    if (string.Compare(rItem.Name, wPage.Magnifier.MagnifierMapResource) == 0)
                    {
                        mrsrcMgr = item;
                        itemFound = true;
                        break;
                    }
                }
            }

            // Example: the magnifier names "Roads", and no item has that name. If the first
            // manager holds "Base" and "Streets", MagnifierMapResource becomes "Base".
            if (!itemFound && mrsrcMgr.ResourceItems.Count > 0)
            {
                wPage.Magnifier.MagnifierMapResource = mrsrcMgr.ResourceItems[0].Name;
                // Each reassigned property is registered in SetProperties, the collection handed
                // to every serialization call, alongside the change to the model.
                wPage.SetProperties.AddADFWebControlProperty(typeof(Magnifier), 0, "MagnifierMapResource");
            }

            // The magnifier is pointed at the manager that owns the chosen item, or at the first
            // manager when nothing matched.
            if (mrsrcMgr != null && !string.IsNullOrEmpty(mrsrcMgr.ID))
            {
                wPage.Magnifier.MapResourceManager = mrsrcMgr.ID;
                wPage.SetProperties.AddADFWebControlProperty(typeof(Magnifier), 0, "MapResourceManager");
            }

            // The magnifier is tied to the page's map by the map's ID, but only when the map has
            // one.
            if (wPage.Map != null && !string.IsNullOrEmpty(wPage.Map.ID))
            {
                wPage.Magnifier.Map = wPage.Map.ID;
                wPage.SetProperties.AddADFWebControlProperty(typeof(Magnifier), 0, "Map");
            }
        }
    }

    /// <summary>
    /// This method looks up the map resource name on the overview map, then looks in the
    /// map resource manager to see if it has that map resource item. If not, it picks the 
    /// first map resource item in the map resource manager.
    /// </summary>
    /// <param name="wPage"></param>
    private static void SetOverviewMapResourceFromResourceManager(ADFWebPage wPage)
    {
        // Same repair as for the magnifier, applied to the overview map: find the manager owning
        // the named resource, or fall back to the first item of the first manager.
        if (wPage.OverviewMap != null)
        {
            bool itemFound = false;
            // The first manager is the fallback and the default owner when no name matches.
            MapResourceManager mrsrcMgr = wPage.MapResourceManagers[0];
            foreach (MapResourceManager item in wPage.MapResourceManagers)
            {
                foreach (MapResourceItem rItem in item.ResourceItems)
                {
                    // Culture-sensitive, case-sensitive comparison. As with the magnifier, a match
                    // in a later manager replaces an earlier one.
                    if (string.Compare(rItem.Name, wPage.OverviewMap.OverviewMapResource) == 0)
                    {
                        mrsrcMgr = item;
                        itemFound = true;
                        break;
                    }
                }
            }

            // Only when no manager holds the named item, and the fallback manager has at least one
            // item, is the resource name replaced.
            if (!itemFound && mrsrcMgr.ResourceItems.Count > 0)
            {
                wPage.OverviewMap.OverviewMapResource = mrsrcMgr.ResourceItems[0].Name;
                wPage.SetProperties.AddADFWebControlProperty(typeof(OverviewMap), 0, "OverviewMapResource");
            }

            // The manager ID written here is the owner of the matched or fallback item, registered
            // in SetProperties so it is serialized.
            if (mrsrcMgr != null && !string.IsNullOrEmpty(mrsrcMgr.ID))
            {
                wPage.OverviewMap.MapResourceManager = mrsrcMgr.ID;
                wPage.SetProperties.AddADFWebControlProperty(typeof(OverviewMap), 0, "MapResourceManager");
            }

            // The overview map is linked to the page's map by ID whenever the map has a non-empty
            // ID.
            if (wPage.Map != null && !string.IsNullOrEmpty(wPage.Map.ID))
            {
                wPage.OverviewMap.Map = wPage.Map.ID;
                wPage.SetProperties.AddADFWebControlProperty(typeof(OverviewMap), 0, "Map");
            }
        }
    }

    /// <summary>
    /// Runs the comment toggle for nine map-related controls, each looked up as the first element
    /// of its name under the ESRI prefix. The Map itself, tasks and resource managers are never
    /// commented out here.
    /// </summary>
    private static void PerformCommentOperationsForMapElements(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, TagPrefixCollection coll, ADFWebPage wPage, bool isEditingXmlFile)
    {
        // magnifier
        PerformCommentOperationForMapElement(wPage.Magnifier, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "Magnifier", isEditingXmlFile);
        // maptips
        PerformCommentOperationForMapElement(wPage.MapTips, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "MapTips", isEditingXmlFile);
        // navigation
        PerformCommentOperationForMapElement(wPage.Navigation, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "Navigation", isEditingXmlFile);
        // overview map
        PerformCommentOperationForMapElement(wPage.OverviewMap, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "OverviewMap", isEditingXmlFile);
        // scalebar
        PerformCommentOperationForMapElement(wPage.ScaleBar, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "ScaleBar", isEditingXmlFile);
        // toc
        PerformCommentOperationForMapElement(wPage.Toc, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "Toc", isEditingXmlFile);
        // zoomlevel
        PerformCommentOperationForMapElement(wPage.ZoomLevel, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "ZoomLevel", isEditingXmlFile);
        // copyright text
        PerformCommentOperationForMapElement(wPage.MapCopyrightText, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "MapCopyrightText", isEditingXmlFile);

        // toolbar
        PerformCommentOperationForMapElement(wPage.Toolbar, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            coll, wPage, 0, "Toolbar", isEditingXmlFile);
    }

    /// <summary>
    /// A control element absent from the document is left alone. Otherwise a null model control
    /// means it was removed from the page, so the element and its extenders are commented out. A
    /// non-null one has them uncommented.
    /// </summary>
    private static void PerformCommentOperationForMapElement(object control, XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, TagPrefixCollection coll, ADFWebPage wPage, 
        int controlInstance, string controlName, bool isEditingXmlFile)
    {
        // Only the first element with this name is considered, and none is created. The instance
        // argument 0 has no effect on a pure lookup.
        XmlNode controlElement = GetWebControlNodeinXmlDocument(controlName, xDoc, nmsmgr, esriTagPrefix,
            esriNamespace, 0, false);
        if (controlElement != null)
        {
            if (control == null)
            {
                // For a missing control the ID is synthesized as name plus "1", for example
                // "Toc1". That assumes the default ID the merge gives new elements, and it is used
                // to find attached extenders.
                string controlID = String.Format("{0}1", controlName);
                if (isEditingXmlFile)
                {
                    // Fresh documents being edited use the simple comment form. Final merges into
                    // aspx use comment nodes, and the matching removal call below must use the
                    // same form.
                    AspxXmlHelper.InsertSimpleXmlCommentAroundNode(xDoc, controlElement);
                }
                else
                {
                    AspxXmlHelper.InsertCommentNodeAroundNode(xDoc, controlElement);
                }

                // Extenders targeting the control would reference a commented-out element, so they
                // are commented out with it.
                CommentOutExtendersForControl(controlID, xDoc, nmsmgr, wPage, esriTagPrefix, esriNamespace,
                    isEditingXmlFile);
            }
            else
            {
                // A present control supplies its real ID when set, falling back to type name plus
                // "1", so extenders for renamed controls are found too.
                string controlID = GetIDForControl(control, 0);
                if (isEditingXmlFile)
                {
                    AspxXmlHelper.RemoveSimpleXmlCommentAroundNode(xDoc, controlElement);
                }
                else
                {
                    AspxXmlHelper.RemoveCommentNodeAroundNode(xDoc, controlElement);
                }

                // Restores extenders previously commented out together with this control, using
                // the same comment form as the control itself.
                UnCommentExtendersForControl(controlID, xDoc, nmsmgr, wPage, esriTagPrefix, esriNamespace,
                    isEditingXmlFile);
            }
        }
    }

    /// <summary>
    /// Extenders come from the page model through FindExtendersForControl, then each is located in
    /// XML by its type name and ID under the ESRI prefix. Extenders with no element in the document
    /// are skipped.
    /// </summary>
    private static void CommentOutExtendersForControl(string controlID, XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        ADFWebPage wPage, string esriTagPrefix, string esriNamespace, bool isEditingXmlFile)
    {
        List<Extenders.ExtenderControlBase> extenders = wPage.FindExtendersForControl(controlID);

        foreach (Extenders.ExtenderControlBase extender in extenders)
        {
            // Example: a DockExtender with ID "DockExtender1" gives
            // "//p:DockExtender[@ID='DockExtender1']", where p is esriTagPrefix.
            string xpath = string.Format("//{0}:{1}[@ID='{2}']", esriTagPrefix, extender.GetType().Name,
                extender.ID);
            XmlNode node = xDoc.SelectSingleNode(xpath, nmsmgr);
            if (node != null)
            {
                if (isEditingXmlFile)
                {
                    AspxXmlHelper.InsertSimpleXmlCommentAroundNode(xDoc, node);
                }
                else
                {
                    AspxXmlHelper.InsertCommentNodeAroundNode(xDoc, node);
                }
            }
        }
    }

    /// <summary>
    /// Mirror of CommentOutExtendersForControl. The same XPath is used to find each extender node
    /// so its comment wrapping can be removed.
    /// </summary>
    private static void UnCommentExtendersForControl(string controlID, XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        ADFWebPage wPage, string esriTagPrefix, string esriNamespace, bool isEditingXmlFile)
    {
        List<Extenders.ExtenderControlBase> extenders = wPage.FindExtendersForControl(controlID);

        foreach (Extenders.ExtenderControlBase extender in extenders)
        {
            // The extender is found by its own ID, not by TargetControlID as in
            // MergeExtenderControlToXmlDocument.
            string xpath = string.Format("//{0}:{1}[@ID='{2}']", esriTagPrefix, extender.GetType().Name,
                extender.ID);
            XmlNode node = xDoc.SelectSingleNode(xpath, nmsmgr);
            if (node != null)
            {
                if (isEditingXmlFile)
                {
                    AspxXmlHelper.RemoveSimpleXmlCommentAroundNode(xDoc, node);
                }
                else
                {
                    AspxXmlHelper.RemoveCommentNodeAroundNode(xDoc, node);
                }
            }
        }
    }

    /// <summary>
    /// Each extender is merged with its position in the list as the instance number, so a newly
    /// created element gets an ID such as "HoverExpandExtender1" for index 0. A null list is
    /// skipped.
    /// </summary>
    private static void MergeHoverExpandExtendersToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, TagPrefixCollection coll,
        List<HoverExpandExtender> extenders, bool forceNewNode, ControlPropertiesCollection setProperties)
    {
        if (extenders != null)
        {
            int ctrlCount = 0;
            foreach (Extenders.ExtenderControlBase extender in extenders)
            {
                MergeExtenderControlToXmlDocument(extender, xDoc, nmsmgr, esriTagPrefix, esriNamespace, 
                    ctrlCount, forceNewNode, setProperties);
                ctrlCount++;
            }
        }
    }

    /// <summary>
    /// Same loop as for hover-expand extenders. Position in the list drives the generated ID when
    /// forceNewNode creates a missing element.
    /// </summary>
    private static void MergeDockExtendersToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, TagPrefixCollection coll,
        List<DockExtender> extenders, bool forceNewNode, ControlPropertiesCollection setProperties)
    {
        if (extenders != null)
        {
            int ctrlCount = 0;
            foreach (Extenders.ExtenderControlBase extender in extenders)
            {
                MergeExtenderControlToXmlDocument(extender, xDoc, nmsmgr, esriTagPrefix, esriNamespace, ctrlCount, 
                    forceNewNode, setProperties);
                ctrlCount++;
            }
        }
    }

    /// <summary>
    /// Writes the menu as an asp:Menu element, fixing its ID to "TitleMenu" and rebuilding its
    /// items child from the model. Existing menu items in the markup are discarded.
    /// </summary>
    private static void MergeMenuControlToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        TagPrefixCollection coll, Menu menu, bool forceNewNode, ControlPropertiesCollection setProperties)
    {
        if (menu == null) return;

        // Separator images are normalized on the model first, so the serialized items carry them.
        EnsureSeperatorImageUrlForMenu(menu);

        string nspace = menu.GetType().Namespace;

        // "asp" and the Menu type's namespace are used, so the first asp:Menu in the document is
        // the one updated.
        XmlNode node = GetWebControlNodeinXmlDocument("Menu", xDoc, nmsmgr, "asp", nspace, 0, forceNewNode);
        
        if (node != null)
        {
            // Set Identifier
            XmlNode id = xDoc.CreateNode(XmlNodeType.Attribute, "ID", null);
            // The ID is always overwritten with "TitleMenu", whatever ID the existing element had.
            id.Value = "TitleMenu";
            node.Attributes.SetNamedItem(id);

            // Get "Items" subnode
            XmlNode itemsNode = null;
            // Whitespace, comments and nodes that IsManagerSpecialNode flags are skipped. The name
            // match is case-insensitive, so "Items" and "items" both count.
            foreach (XmlNode currentNode in node.ChildNodes)
            {
                if (currentNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(currentNode))
                {
                    if (string.Compare(currentNode.LocalName, "items", true) == 0)
                    {
                        itemsNode = currentNode;
                        break;
                    }
                }
            }

            // When missing, an "items" element in the helper's default namespace is appended at
            // the end, between formatting nodes. InsertBefore with null behaves as AppendChild.
            if (itemsNode == null)
            {
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, node);
                itemsNode = xDoc.CreateNode(XmlNodeType.Element, null, "items", AspxXmlHelper.DefaultNamespace);
                node.InsertBefore(itemsNode, null);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, node);

            }

            // Get rid of existing child nodes
            itemsNode.RemoveAll();

            // Stamp menu items
            XmlNode newTitle = null;
            // The RemoveAll above clears both children and attributes of the items element, so
            // every menu item is regenerated from the model in order.
            foreach (MenuItem item in menu.Items)
            {
                // Each top-level item becomes an asp:MenuItem. The recursive call fills in its
                // attributes and nested child items.
                newTitle = xDoc.CreateNode(XmlNodeType.Element, "asp", "MenuItem", nspace);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, itemsNode);
                itemsNode.AppendChild(newTitle);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, itemsNode);
                MergeXmlNodeForMenuItem(item, newTitle, xDoc, coll, nspace, setProperties);
            }


        }

    }

    /// <summary>
    /// Ensures every top-level menu item except the last shows a separator. The first non-empty
    /// SeparatorImageUrl found is shared by all of them, and "~/images/separator.gif" is used when
    /// none is set.
    /// </summary>
    private static void EnsureSeperatorImageUrlForMenu(Menu menu)
    {
        string sepImage = @"~/images/separator.gif";
        MenuItem item;
        // Example: three items, where only the second has "dot.gif". sepImage becomes "dot.gif",
        // items 0 and 1 get it, and item 2 gets an empty string.
        foreach (object subItem in menu.Items)
        {
            item = (MenuItem)subItem;
            if (!string.IsNullOrEmpty(item.SeparatorImageUrl))
            {
                sepImage = item.SeparatorImageUrl;
                break;
            }
        }
        int itemCount = menu.Items.Count;
        for (int i = 0; i < itemCount; i++)
        {
            item = menu.Items[i];
            // The last item never gets a separator. With a single item, it is both first and last
            // and ends up empty.
            if (i == itemCount - 1)
                item.SeparatorImageUrl = string.Empty;
            else
                item.SeparatorImageUrl = sepImage;
        }
    }

    /// <summary>
    /// Serializes one menu item onto its node, then recursively appends and fills an asp:MenuItem
    /// child for each ChildItems entry, producing a depth-first copy of the menu tree.
    /// </summary>
    private static void MergeXmlNodeForMenuItem(MenuItem mItem, XmlNode root, XmlDocument xDoc,
        TagPrefixCollection coll, string namespaceString, ControlPropertiesCollection setProperties)
    {
        if (mItem != null && root != null)
        {
            // Do self
            AspxXmlHelper.SerializeWebControlToXml(xDoc, root, mItem, 0, true, setProperties);

            // Do child nodes
            XmlNode child;
            // Child nodes are created with the same "asp" prefix and namespace passed down from
            // the menu, so nested levels stay consistent.
            foreach (MenuItem item in mItem.ChildItems)
            {
                child = xDoc.CreateNode(XmlNodeType.Element, "asp", "MenuItem", namespaceString);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, root);
                root.AppendChild(child);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, root);
                MergeXmlNodeForMenuItem(item, child, xDoc, coll, namespaceString, setProperties);
            }
        }
    }

    /// <summary>
    /// Returns a new collection holding a TagPrefix for each task control type whose namespace and
    /// assembly are not yet registered, named by the task's own TagPrefix. Tasks without a control
    /// type are ignored.
    /// </summary>
    private static TagPrefixCollection GetAdditionalTagPrefixesForTasks(TagPrefixCollection tagPrefixes,
        List<TaskInfo> taskInfos)
    {
        TagPrefixCollection additionalTags = new TagPrefixCollection();
        Type taskControlType;
        TagPrefix tPrefix;
        string assNameString;
        string assNamespaceString;
        foreach (TaskInfo info in taskInfos)
        {
            taskControlType = info.GetTaskControlType();
            if (taskControlType == null)
            {
                continue;
            }
            // Matching uses both namespace and assembly full name, so the same namespace in
            // another assembly still needs its own prefix.
            tPrefix = tagPrefixes.GetTagPrefixByNamespaceAndAssembly(taskControlType.Namespace,
                taskControlType.Assembly.FullName);
            if (tPrefix == null)
            {
                assNameString = taskControlType.Assembly.FullName;
                assNamespaceString = taskControlType.Namespace;
                tPrefix = new TagPrefix(info.TagPrefix, assNamespaceString, assNameString);
                additionalTags.AddTagPrefix(tPrefix);
            }
        }
        return additionalTags;
    }

    /// <summary>
    /// Finds the TaskManager element by the model's ID, creating it when missing, then rewrites its
    /// task children from the page's task list.
    /// </summary>
    private static void MergeTasksToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, ADFWebPage webPage, TagPrefixCollection tagPrefixes, 
        out TagPrefixCollection additionalTagPrefixes)
    {
        // Merge task manager into xml document
        XmlNode taskManagerNode = MergeResourceManagerToXmlDocument("TaskManager", 
            webPage.TaskManager.ID, xDoc, nmsmgr,
            esriTagPrefix, esriNamespace, webPage.TaskManager, webPage.SetProperties);

        // Merge task infos into xml document
        MergeTaskInfosToXmlDocument(taskManagerNode, xDoc, nmsmgr, esriTagPrefix, esriNamespace, webPage,
            tagPrefixes, out additionalTagPrefixes);
    }

    /// <summary>
    /// Every existing child of the TaskManager element is discarded. Each task is restamped from
    /// its stored tag, or a default tag, with a fresh sequential ID.
    /// </summary>
    private static void MergeTaskInfosToXmlDocument(XmlNode taskManagerNode, XmlDocument xDoc,
        XmlNamespaceManager nmsmgr, string esriTagPrefix, string esriNamespace, ADFWebPage wPage,
        TagPrefixCollection tagPrefixes, out TagPrefixCollection additionalTagPrefixes)
    {
        // Get rid of existing tasks
        while (taskManagerNode.HasChildNodes)
            taskManagerNode.RemoveChild(taskManagerNode.FirstChild);

        // Receives the prefix of every stamped task, whether it was already known or just added,
        // so the caller can declare all of them.
        additionalTagPrefixes = new TagPrefixCollection();
        // The counter advances only for tasks that have a control type. With tasks named
        // QueryTask, (no type), FindTask, the IDs are QueryTask1 and FindTask2.
        int taskCnt = 0;
        ControlCollection ctrlCol = wPage.GetADFControlsCollection();
        foreach (TaskInfo info in wPage.TaskInfos)
        {
            Type taskControlType = info.GetTaskControlType();
            if (taskControlType == null)
            {
                continue;
            }
            taskCnt++;

            // prepare to stamp task
            string id = String.Format("{0}{1}", info.Name, taskCnt);
            // All prefixes should already be present because GetAdditionalTagPrefixesForTasks ran
            // before the merge. A miss here aborts the whole merge.
            TagPrefix tPrefix = tagPrefixes.GetTagPrefixByNamespaceAndAssembly(taskControlType.Namespace,
                taskControlType.Assembly.FullName);
            if (tPrefix == null)
            {
                throw new ApplicationException("Tag Prefix not found for " + taskControlType.FullName);
            }
            additionalTagPrefixes.AddTagPrefix(tPrefix);
            // The empty task element is attached before its tag is built, so it remains, childless
            // and without attributes, even if no tag text is found.
            XmlNode taskNode = GetTaskNodeForTask(info, tPrefix, taskManagerNode, xDoc);
            string tagString = String.Empty;

            // A stored tag is reused as-is except for its first ID attribute, which the non-greedy
            // pattern rewrites to the new ID. Example: ID="task7" becomes ID="QueryTask1".
            bool hasTag = !String.IsNullOrEmpty(info.Tag);
            if (hasTag)
            {
                tagString = info.Tag;
                tagString = RegexUtility.Replace(tagString, "ID=\".*?\"", String.Format("ID=\"{0}\"", id), 1);
            }
            else
            {
                // Without a stored tag, the default markup is taken, in order, from the task
                // control, its configurator, or the ToolboxData attribute on the control type. The
                // {0} placeholders are filled with the task's tag prefix.
                IDefaultWebConfiguration taskAsDefWeb = info.CreateTaskControl() as IDefaultWebConfiguration;
                if (taskAsDefWeb != null)
                {
                    string tag = taskAsDefWeb.GetDefaultTag(ctrlCol);
                    tagString = String.Format(tag, info.TagPrefix);
                    tagString = ControlTagParsingUtility.SetProperty(tagString, "ID", id);
                }
                else
                {
                    IDefaultWebConfiguration taskConfigAsDefWeb = info.CreateConfigurator() as IDefaultWebConfiguration;
                    if (taskConfigAsDefWeb != null)
                    {
                        string tag = taskConfigAsDefWeb.GetDefaultTag(ctrlCol);
                        tagString = String.Format(tag, info.TagPrefix);
                        tagString = ControlTagParsingUtility.SetProperty(tagString, "ID", id);
                    }
                    else
                    {
                        // Inherited ToolboxData attributes count. If none exists, tagString stays
                        // empty and the task element is left bare.
                        object[] attrs = taskControlType.GetCustomAttributes(typeof(System.Web.UI.ToolboxDataAttribute), true);
                        if (attrs != null && attrs.Length > 0)
                        {
                            string tag = ((ToolboxDataAttribute)attrs[0]).Data;
                            tagString = String.Format(tag, info.TagPrefix);
                            tagString = ControlTagParsingUtility.SetProperty(tagString, "ID", id);
                        }
                    }
                }
            }
            
            // Path, title and task control path are HTML-encoded through HttpContext.Current, so
            // this code needs a current HTTP request.
            string path = info.Path;
            if (!string.IsNullOrEmpty(path))
                tagString = ControlTagParsingUtility.SetProperty(tagString, "NavigationPath", HttpContext.Current.Server.HtmlEncode(path));

            string title = info.Title;
            if (!string.IsNullOrEmpty(title))
                tagString = ControlTagParsingUtility.SetProperty(tagString, "Title", HttpContext.Current.Server.HtmlEncode(title));

            // The task control path is computed relative to the configured user-control
            // destination. It is written only when non-empty.
            string taskControl = info.GenerateTaskControlRelativePath(AppSettings.UserControlTasksDestinationPath);
            if (!string.IsNullOrEmpty(taskControl))
                tagString = ControlTagParsingUtility.SetProperty(tagString, "TaskControl", HttpContext.Current.Server.HtmlEncode(taskControl));
            
            // The tag is parsed only when some markup was produced. An empty tag leaves the bare
            // element appended by GetTaskNodeForTask.
            if (!String.IsNullOrEmpty(tagString))
            {
                SerializeTaskNodeFromTagString(taskNode, tagString, xDoc, tagPrefixes);
            }
        }
    }

    /// <summary>
    /// Parses one task's aspx tag text and copies its root element's attributes and inner markup
    /// onto taskNode, replacing whatever attributes taskNode had.
    /// </summary>
    private static void SerializeTaskNodeFromTagString(XmlNode taskNode, string tag, XmlDocument xDoc,
        TagPrefixCollection tagPrefixes)
    {
        XmlReaderSettings settings = new XmlReaderSettings();
        // DTD processing stays enabled, but the null resolver keeps the reader from fetching
        // anything external while parsing the wrapped tag.
        settings.ConformanceLevel = ConformanceLevel.Document;
        settings.ProhibitDtd = false;
        settings.XmlResolver = null;
        // The tag is wrapped in a "TasksXml" root by the helper, which supplies the known prefixes
        // so elements like "prefix:QueryTask" parse as namespaced XML.
        string sTag = AspxXmlHelper.GetValidXmlStringForWebFormText(tag, tagPrefixes, "TasksXml", null, true);
        StringReader sReader = new StringReader(sTag);
        using (XmlReader tReader = XmlReader.Create(sReader, settings))
        {
            // MoveToContent lands on the wrapper root, and Read moves to its first child, which is
            // expected to be the task element itself.
            tReader.MoveToContent();
            tReader.Read();

            taskNode.Attributes.RemoveAll();
            if (tReader.HasAttributes)
            {
                // Namespace declarations ("xmlns" and "xmlns:..." attributes) are skipped. Every
                // other attribute is recreated on taskNode with no namespace, under its qualified
                // name.
                while (tReader.MoveToNextAttribute())
                {
                    string key = tReader.Name;
                    if (!String.IsNullOrEmpty(key) && !key.StartsWith("xmlns"))
                    {
                        string val = tReader.Value;
                        XmlNode attr = xDoc.CreateNode(XmlNodeType.Attribute, key, null);
                        attr.Value = val;
                        taskNode.Attributes.SetNamedItem(attr);
                    }
                }
            }

            // Moves the reader from the last attribute back to the task element, so ReadInnerXml
            // returns its child markup rather than an attribute value.
            tReader.MoveToContent();
            string content = tReader.ReadInnerXml();

            // Assigning InnerXml reparses the child markup in the context of taskNode within the
            // target document.
            taskNode.InnerXml = content;
        }
    }

    /// <summary>
    /// Creates an element named after the task's Name, not its control type name, in the prefix's
    /// namespace, and appends it to the TaskManager element between newline formatting nodes.
    /// </summary>
    private static XmlNode GetTaskNodeForTask(TaskInfo tInfo, TagPrefix tagPrefix, XmlNode taskManagerNode, 
        XmlDocument xDoc)
    {
        XmlNode taskNode = xDoc.CreateNode(XmlNodeType.Element, tagPrefix.Name, tInfo.Name, tagPrefix.Namespace);
        AspxXmlHelper.AppendNewLineFormattingNode(xDoc, taskManagerNode);
        taskManagerNode.AppendChild(taskNode);
        AspxXmlHelper.AppendNewLineFormattingNode(xDoc, taskManagerNode);
        return taskNode;
    }

    /// <summary>
    /// Updates the toolbar element, creating it when missing, with its items and buddy controls.
    /// Each list is rebuilt only when the model has entries, so an empty list leaves existing
    /// markup untouched.
    /// </summary>
    private static void MergeToolbarControlToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, Toolbar toolbar, TagPrefixCollection tagPrefixes, 
        ControlPropertiesCollection setProperties)
    {
        if (toolbar == null) return;
        XmlNode toolbarNode = GetResourceManagerNodeFromXmlDocument("Toolbar", xDoc,
            nmsmgr, esriTagPrefix, esriNamespace);

        // Merge toolbar
        if (toolbar.ToolbarItems != null && toolbar.ToolbarItems.Count > 0)
        {
            XmlNode itemsNode = null;
            // Unlike the menu's items search, "ToolbarItems" is matched case-sensitively.
            foreach (XmlNode currentNode in toolbarNode.ChildNodes)
            {
                if (currentNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(currentNode))
                {
                    if (string.Compare(currentNode.LocalName, "ToolbarItems") == 0)
                    {
                        itemsNode = currentNode;
                        break;
                    }
                }
            }

            if (itemsNode == null)
            {
                itemsNode = xDoc.CreateNode(XmlNodeType.Element, null, "ToolbarItems", AspxXmlHelper.DefaultNamespace);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, toolbarNode);
                toolbarNode.InsertBefore(itemsNode, null);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, toolbarNode);
            }

            // The existing ToolbarItems element is cleared of children and attributes, then
            // refilled from the model in index order.
            itemsNode.RemoveAll();

            int count = toolbar.ToolbarItems.Count;
            for (int i = 0; i < count; i++)
            {
                ToolbarItem tItem = toolbar.ToolbarItems[i];
                Type tItemType = tItem.GetType();
                string elementName = tItemType.Name;
                // A prefix is found by namespace alone, and the ESRI prefix and namespace are the
                // fallback, so custom tool types from other namespaces keep their own prefix.
                TagPrefix tagPrefix = tagPrefixes.GetTagPrefixByNamespace(tItemType.Namespace);
                string tagPrefixString = tagPrefix != null ? tagPrefix.Name : esriTagPrefix;
                XmlNode node = xDoc.CreateNode(XmlNodeType.Element, string.Format("{0}:{1}", tagPrefixString, elementName),
                    tagPrefix != null ? tagPrefix.Namespace : esriNamespace);
                // The item is serialized before it is attached, and its index i is passed as the
                // instance number for that serialization.
                AspxXmlHelper.SerializeWebControlToXml(xDoc, node, tItem, i, false, setProperties);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, itemsNode);
                itemsNode.AppendChild(node);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, itemsNode);
            }
        }

        // merge in BuddyControls
        if (toolbar.BuddyControls != null && toolbar.BuddyControls.Count > 0)
        {
            XmlNode buddiesNode = null;
            foreach (XmlNode currentNode in toolbarNode.ChildNodes)
            {
                if (currentNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(currentNode))
                {
                    // Case-sensitive match on "BuddyControls". A new one is appended after any
                    // existing toolbar children.
                    if (string.Compare(currentNode.LocalName, "BuddyControls") == 0)
                    {
                        buddiesNode = currentNode;
                        break;
                    }
                }
            }

            if (buddiesNode == null)
            {
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, toolbarNode);
                buddiesNode = xDoc.CreateNode(XmlNodeType.Element, null, "BuddyControls", AspxXmlHelper.DefaultNamespace);
                toolbarNode.AppendChild(buddiesNode);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, toolbarNode);
            }

            buddiesNode.RemoveAll();

            int count = toolbar.BuddyControls.Count;
            for (int i = 0; i < count; i++)
            {
                BuddyControl bControl = toolbar.BuddyControls[i];
                XmlNode node = xDoc.CreateNode(XmlNodeType.Element, string.Format("{0}:BuddyControl",
                    esriTagPrefix), esriNamespace);
                AspxXmlHelper.SerializeWebControlToXml(xDoc, node, bControl, i, true, setProperties);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, buddiesNode);
                buddiesNode.AppendChild(node);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, buddiesNode);
            }
        }
    }

    /// <summary>
    /// Merges the geoprocessing resource manager element and replaces its ResourceItems child with
    /// the model's items. Zero or null items drop the ResourceItems element entirely.
    /// </summary>
    private static void MergeGeoprocessingResourceManagerToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, GeoprocessingResourceManager geoprocessingResourceMgr, 
        ControlPropertiesCollection setProperties)
    {
        XmlNode node = MergeResourceManagerToXmlDocument("GeoprocessingResourceManager", 
            geoprocessingResourceMgr.ID,
            xDoc, nmsmgr, esriTagPrefix, esriNamespace, geoprocessingResourceMgr, setProperties);
        
        // A null item list counts as zero items. The items are copied into an object array so one
        // shared routine can write items of every manager kind.
        int count = geoprocessingResourceMgr.ResourceItems == null ? 0 : 
            geoprocessingResourceMgr.ResourceItems.Count;
        object[] items = new object[count];
        for (int i = 0; i < count; i++)
        {
            items[i] = geoprocessingResourceMgr.ResourceItems[i];
        }

        MergeResourceItemsForResourceManagerNode("GeoprocessingResourceItem", node, 
            xDoc, nmsmgr, esriTagPrefix, esriNamespace, items, setProperties);
    }

    /// <summary>
    /// Same pattern as for geoprocessing, writing GeocodeResourceItem elements under the geocode
    /// manager's element.
    /// </summary>
    private static void MergeGeocodeResourceManagerToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, GeocodeResourceManager geocodeResourceMgr, 
        ControlPropertiesCollection setProperties)
    {
        XmlNode node = MergeResourceManagerToXmlDocument("GeocodeResourceManager",
            geocodeResourceMgr.ID, xDoc, nmsmgr, esriTagPrefix, esriNamespace, geocodeResourceMgr, setProperties);

        // Null ResourceItems yields an empty array, which makes the shared routine remove the
        // ResourceItems element.
        int count = geocodeResourceMgr.ResourceItems == null ? 0 : geocodeResourceMgr.ResourceItems.Count;
        object[] items = new object[count];
        for (int i = 0; i < count; i++)
        {
            items[i] = geocodeResourceMgr.ResourceItems[i];
        }

        MergeResourceItemsForResourceManagerNode("GeocodeResourceItem", node,
            xDoc, nmsmgr, esriTagPrefix, esriNamespace, items, setProperties);
    }

    /// <summary>
    /// Handles a single map resource manager. Items become MapResourceItem elements, in list order.
    /// </summary>
    private static void MergeMapResourceManagerToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, MapResourceManager mapResourceMgr, 
        ControlPropertiesCollection setProperties)
    {
        XmlNode node = MergeResourceManagerToXmlDocument("MapResourceManager", 
            mapResourceMgr.ID, xDoc, nmsmgr,
            esriTagPrefix, esriNamespace, mapResourceMgr, setProperties);
        
        // The copy into object[] keeps the shared item routine independent of the concrete
        // resource item type.
        int count = mapResourceMgr.ResourceItems == null ? 0 : mapResourceMgr.ResourceItems.Count;
        object[] items = new object[count];
        for (int i = 0; i < count; i++)
        {
            items[i] = mapResourceMgr.ResourceItems[i];
        }

        MergeResourceItemsForResourceManagerNode("MapResourceItem", node, 
            xDoc, nmsmgr, esriTagPrefix, esriNamespace, items, setProperties);
    }

    /// <summary>
    /// Every manager in the list is merged in order, each matched to its own element by ID. A null
    /// list writes nothing.
    /// </summary>
    private static void MergeMapResourceManagersToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, List<MapResourceManager> mapResourceMgrs, 
        ControlPropertiesCollection setProperties)
    {
        if (mapResourceMgrs != null)
        {
            foreach (MapResourceManager resMgr in mapResourceMgrs)
            {
                MergeMapResourceManagerToXmlDocument(xDoc, nmsmgr, esriTagPrefix, esriNamespace, resMgr, 
                    setProperties);
            }
        }
    }

    /// <summary>
    /// Merges the Navigation element, then, when a DisplayCharacter is set, serializes it into a
    /// DisplayCharacter child element, created if absent.
    /// </summary>
    private static void MergeNavigationControlToXmlDocument(XmlDocument xDoc, XmlNamespaceManager nmsmgr,
        string esriTagPrefix, string esriNamespace, Navigation nav, bool forceNewNode,
        ControlPropertiesCollection setProperties)
    {
        MergeWebControlToXmlDocument("Navigation", xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            nav, 0, forceNewNode, setProperties);
        
        // A navigation element that was not found or created, or a null DisplayCharacter, leaves
        // the child element as it is.
        if (nav != null && nav.DisplayCharacter != null)
        {
            XmlNode navNode = GetWebControlNodeinXmlDocument("Navigation", xDoc, nmsmgr,
                esriTagPrefix, esriNamespace, 0, false);
            if (navNode == null) return;
            
            // Get DisplayCharacter subnode
            XmlNode dcNode = null;
            foreach (XmlNode currentNode in navNode.ChildNodes)
            {
                if (currentNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(currentNode))
                {
                    // The DisplayCharacter child is matched case-insensitively and reused when
                    // present, so its serialization overwrites rather than duplicates it.
                    if (string.Compare(currentNode.LocalName, "DisplayCharacter", true) == 0)
                    {
                        dcNode = currentNode;
                        break;
                    }
                }
            }

            if (dcNode == null)
            {
                dcNode = xDoc.CreateNode(XmlNodeType.Element, null, "DisplayCharacter", AspxXmlHelper.DefaultNamespace);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, navNode);
                navNode.AppendChild(dcNode);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, navNode);

            }

            AspxXmlHelper.SerializeWebControlToXml(xDoc, dcNode, nav.DisplayCharacter, 0, true, setProperties);
        }
        
    }

    private static XmlNode MergeResourceManagerToXmlDocument(string resourceManagerName, string resourceManagerId,
        XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, string esriNamespace, object resourceManager, 
        ControlPropertiesCollection setProperties)
    {
        XmlNode resMgrNode = xDoc.SelectSingleNode(string.Format("//{0}:{1}[@ID='{2}']", esriTagPrefix,
            resourceManagerName, resourceManagerId ), nmsmgr);
        // Managers are created without consulting forceNewNode, so even final merges into an
        // existing aspx gain missing managers.
        if (resMgrNode == null)
        {
            resMgrNode = AppendControlElementToXmlDocument(xDoc, esriTagPrefix, esriNamespace, resourceManagerName,
                resourceManagerId);
        }
        
        AspxXmlHelper.SerializeWebControlToXml(xDoc, resMgrNode, resourceManager, 0, false, setProperties);
        return resMgrNode;
    }

    /// <summary>
    /// Finds or creates the ResourceItems child of a manager element, clears it, and writes one
    /// prefixed element per item, passing each item's index to the serializer.
    /// </summary>
    private static void MergeResourceItemsForResourceManagerNode(string resourceItemName, XmlNode resourceMgrNode,  
        XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, string esriNamespace, 
        object[] resourceItems, ControlPropertiesCollection setProperties)
    {
        XmlNode resourceItemsNode = null;
        foreach (XmlNode currentNode in resourceMgrNode.ChildNodes)
        {
            if (currentNode.NodeType == XmlNodeType.Element && !AspxXmlHelper.IsManagerSpecialNode(currentNode))
            {
                if (string.Compare(currentNode.LocalName, "ResourceItems", true) == 0)
                {
                    resourceItemsNode = currentNode;
                    break;
                }
            }
        }

        if (resourceItemsNode == null)
        {
            AspxXmlHelper.AppendNewLineFormattingNode(xDoc, resourceMgrNode);
            resourceItemsNode = xDoc.CreateNode(XmlNodeType.Element, null, "ResourceItems",
                AspxXmlHelper.DefaultNamespace);
            resourceMgrNode.AppendChild(resourceItemsNode);
            AspxXmlHelper.AppendNewLineFormattingNode(xDoc, resourceMgrNode);
        }

        // Clearing first means items removed from the model disappear from the markup, and the
        // order always follows the array.
        resourceItemsNode.RemoveAll();
        if (resourceItems != null)
        {
            // An empty array removes the ResourceItems element altogether, including the
            // formatting nodes around it. The callers always pass an array, never null.
            if (resourceItems.Length == 0)
            {
                resourceMgrNode.RemoveChild(resourceItemsNode);
            }
            else
            {
                int count = resourceItems.Length;
                for (int i = 0; i < count; i++)
                {
                    object item = resourceItems[i];
                    XmlNode node = xDoc.CreateNode(XmlNodeType.Element, string.Format("{0}:{1}", esriTagPrefix, 
                        resourceItemName),
                        esriNamespace);
                    AspxXmlHelper.SerializeWebControlToXml(xDoc, node, item, i, true, setProperties);
                    AspxXmlHelper.AppendNewLineFormattingNode(xDoc, resourceItemsNode);
                    resourceItemsNode.AppendChild(node);
                    AspxXmlHelper.AppendNewLineFormattingNode(xDoc, resourceItemsNode);
                }
            }
        }
    }

    /// <summary>
    /// Extender elements are found by their TargetControlID, not their ID. When none exists and
    /// forceNewNode is set, a new element is appended with an ID of type name plus instance plus
    /// one.
    /// </summary>
    private static void MergeExtenderControlToXmlDocument(Extenders.ExtenderControlBase extender, XmlDocument xDoc, 
        XmlNamespaceManager nmsmgr, string tagPrefix, string namespaceString, 
        int controlInstance, bool forceNewNode, ControlPropertiesCollection setProperties)
    {
        if (extender != null)
        {
            string type = extender.GetType().Name;
            // Example: a DockExtender targeting "Toc1" is looked up with
            // "//p:DockExtender[@TargetControlID='Toc1']".
            XmlNode node = xDoc.SelectSingleNode(string.Format("//{0}:{1}[@TargetControlID='{2}']", tagPrefix,
                type, extender.TargetControlID), nmsmgr);
            if (node == null && forceNewNode)
            {
                string id = string.Format("{0}{1}", type, controlInstance + 1);
                node = AppendControlElementToXmlDocument(xDoc, tagPrefix, namespaceString, type, id);
            }
            if (node != null)
            {
                AspxXmlHelper.SerializeWebControlToXml(xDoc, node, extender, controlInstance, true, setProperties);
            }
        }
    }

    /// <summary>
    /// A control with no element, when not forced, or a null model control leaves the document
    /// unchanged. A null control with an existing element leaves that element for the comment pass.
    /// </summary>
    private static void MergeWebControlToXmlDocument(string controlName, XmlDocument xDoc, 
        XmlNamespaceManager nmsmgr, string tagPrefix, string namespaceString, 
        object control, int controlInstance, bool forceNewNode, ControlPropertiesCollection setProperties)
    {
        XmlNode node = GetWebControlNodeinXmlDocument(controlName, xDoc, nmsmgr, tagPrefix, namespaceString,
            controlInstance, forceNewNode); 
        if (node != null && control != null)
            AspxXmlHelper.SerializeWebControlToXml(xDoc, node, control, controlInstance, false, setProperties);
    }

    /// <summary>
    /// Resource-manager-style lookup that always creates the element when it is missing, using
    /// instance 0, so the ID becomes the name plus "1".
    /// </summary>
    private static XmlNode GetResourceManagerNodeFromXmlDocument(string resourceManagerName,
        XmlDocument xDoc, XmlNamespaceManager nmsmgr, string esriTagPrefix, string esriNamespace)
    {
        return GetWebControlNodeinXmlDocument(resourceManagerName, xDoc, nmsmgr, esriTagPrefix, esriNamespace,
            0, true);
    }

    /// <summary>
    /// Returns the first element in document order with this prefix and name. controlInstance only
    /// shapes the ID of a newly created element, for example "Toc" and instance 0 give "Toc1".
    /// </summary>
    private static XmlNode GetWebControlNodeinXmlDocument(string controlName, XmlDocument xDoc,
        XmlNamespaceManager nmsmgr, string tagPrefix, string namespaceString,
        int controlInstance, bool forceNewNode)
    {
        // Get or create the control element node
        XmlNode wcNode = xDoc.SelectSingleNode(string.Format("//{0}:{1}", tagPrefix, controlName), nmsmgr);
        if (wcNode == null && forceNewNode)
        {
            string id = string.Format("{0}{1}", controlName, controlInstance + 1);
            wcNode = AppendControlElementToXmlDocument(xDoc, tagPrefix, namespaceString, controlName, id);
        }
        
        return wcNode;
    }

    /// <summary>
    /// Prefers the control's own non-empty ID. Otherwise it falls back to type name plus instance
    /// plus one, matching the IDs that element creation generates.
    /// </summary>
    private static string GetIDForControl(object control, int controlInstance)
    {
        Control wCtrl = control as Control;
        if (wCtrl != null && !string.IsNullOrEmpty(wCtrl.ID)) 
            return wCtrl.ID;
        else
            return string.Format("{0}{1}", control.GetType().Name, controlInstance + 1);
    }

    /// <summary>
    /// Creates a prefixed control element with ID and runat="server" attributes, and places it
    /// under the ADFWebControls root or inside the form element.
    /// </summary>
    private static XmlNode AppendControlElementToXmlDocument(XmlDocument xDoc, string tagPrefix, string namespaceString,
        string controlName, string controlID)
    {
        XmlNode node = xDoc.CreateNode(XmlNodeType.Element, string.Format("{0}:{1}", tagPrefix, controlName), namespaceString);
        AspxXmlHelper.SetXmlAttribute(xDoc, node, "ID", controlID, string.Empty);
        AspxXmlHelper.SetXmlAttribute(xDoc, node, "runat", "server", string.Empty);

        // A document without a root element cannot receive controls, so this is treated as an
        // error rather than creating a root.
        if (xDoc.DocumentElement == null)
            throw new ApplicationException("Document element missing.");

        // Generated documents, recognised by the ADFWebControls root, or an empty root, take
        // controls directly under the root element.
        if (xDoc.DocumentElement.FirstChild == null || 
            (string.Compare(xDoc.DocumentElement.LocalName, "ADFWebControls", true) == 0))
        {
            AspxXmlHelper.AppendNewLineFormattingNode(xDoc, xDoc.DocumentElement);
            xDoc.DocumentElement.AppendChild(node);
            AspxXmlHelper.AppendNewLineFormattingNode(xDoc, xDoc.DocumentElement);
        }
        else
        {
            // For aspx-derived documents, a new control goes inside the form when the root's first
            // child is a form element.
            if (string.Compare(xDoc.DocumentElement.FirstChild.LocalName, "form", true) == 0)
            {
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, xDoc.DocumentElement.FirstChild);
                xDoc.DocumentElement.FirstChild.AppendChild(node);
                AspxXmlHelper.AppendNewLineFormattingNode(xDoc, xDoc.DocumentElement.FirstChild);
            }
            else
            {
                // In any other layout, only a debug assertion fires. The node is still returned,
                // but it is not attached to the document.
                System.Diagnostics.Debug.Fail("Unable to append " + controlID + " at right location.");
            }
        }
        return node;
    }
}
