/*
 * Renders a hidden popup in which the user browses data sources and their folders and resources,
 * previews one and picks it, or adds and removes data sources. OnLoad fills two trees from
 * DataSources: the visible explorer tree and the hidden internalTree, which carries the
 * DataSourceInfo and ResourceInfo data. Client actions arrive in GetCallbackResult, which
 * dispatches on EventArg and replies with callback results that set HTML or call the client object
 * created in OnPreRender. Items are addressed by index paths such as "0/3/1" into internalTree, so
 * both trees must keep their data sources in the same order. Host pages follow changes through the
 * events.
 */
using System;
using System.Drawing;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Collections.Generic;
using System.ComponentModel;
using System.Collections.Specialized;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer;
using System.Drawing.Design;
using System.Reflection;
using Image = System.Web.UI.WebControls.Image;
using CompositeControl = ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl;
/// <summary>
/// Services browser that allows the user to look through registered data sources as well as local Data sources
/// that support <see cref="ESRI.ArcGIS.ADF.Web.DataSources.IDataSourceDiscovery"/>. Using the browser, the user can 
/// preview a map service, a geocode service and geoprocessing service. 
/// </summary>
public class ServicesBrowser : CompositeControl
{
    #region Private Fields
    /// <summary>
    /// Pattern tested against a new data source's definition in AddNewDataSourceWithResourceItems.
    /// It matches http or https URLs whose host ends in arcgisonline.com. A match keeps such a data
    /// source from being merged into an existing node that has the same text.
    /// </summary>
    private const string IsAGSOnlineUrlRegexTest = "http(s?)://(.+?).arcgisonline.com/(.+?)";
    /// <summary>
    /// Display text used wherever a stored data source type or definition equals
    /// MicrosoftVirtualEarth. Only what the user sees changes; the stored DataSourceInfo values
    /// keep the original string.
    /// </summary>
    private const string MicrosoftBingMaps = "Bing Maps";
    /// <summary>
    /// Stored value for that data source type. It is compared case-sensitively throughout, so a
    /// value with different casing is shown unchanged.
    /// </summary>
    private const string MicrosoftVirtualEarth = "Microsoft Virtual Earth";

    #region Web Controls
    /// <summary>
    /// Placeholder panel that will hold all the other panels in the services browser.
    /// </summary>
    private Panel panel = null;
    /// <summary>
    /// The drop-down tree used to navigate the data sources.
    /// </summary>
    private TreeViewPlus explorer = null;
    /// <summary>
    /// The hyperlink button to start the process of adding an available server.
    /// </summary>
    private HyperLink addServerButton = null;
    /// <summary>
    /// The hyperlink button to remove available servers from the 
    /// service browser.
    /// </summary>
    private HyperLink removeServerButton = null;
    /// <summary>
    /// Placeholder panel that is used to show a preview of the service.
    /// </summary>
    private Panel previewSection = null;
    /// <summary>
    /// Button used to select a resource.
    /// </summary>
    private HtmlInputButton okButton = null;
    /// <summary>
    /// Button used to cancel the service browsing.
    /// </summary>
    private HtmlInputButton cancelButton = null;
    /// <summary>
    /// Status label that will be used to display status messages.
    /// </summary>
    private Label statusLabel = null;
    /// <summary>
    /// The panel that is used to contain the three panels for adding an 
    /// available server.
    /// </summary>
    private Panel AddDataSourcePanel = null;
    /// <summary>
    /// Drop down list to show the data sources that are supported
    /// by the definers.
    /// </summary>
    private DropDownList dataSourceTypes = null;
    /// <summary>
    /// Label to report error messages from the definers.
    /// </summary>
    private Label lblDSDErrorMessage = null;
    /// <summary>
    /// Placeholder panel that is to hold the control for the data source
    /// definer.
    /// </summary>
    private Panel DataSourceDefiners = null;
    /// <summary>
    /// The explorer panel that hold the explorer
    /// </summary>
    private HtmlGenericControl explorerTreePanel = null;
    /// <summary>
    /// Button to navigate back through history.
    /// </summary>
    private Image backNav = null;
    /// <summary>
    /// Button that navigates forward through history.
    /// </summary>
    private Image forwardNav = null;
    /// <summary>
    /// Button to navigate up the hierarchy.
    /// </summary>
    private Image upNav = null;
    /// <summary>
    /// Button which will refresh the current node.
    /// </summary>
    private Image refreshNav = null;
    /// <summary>
    /// Button which will reset the data sources.
    /// </summary>
    private Image homeNav = null;
    /// <summary>
    /// Div that will display the address bar
    /// </summary>
    private HtmlGenericControl addressBar = null;
    /// <summary>
    /// Shows the progress of an operation when a path leading into the data source is taken.
    /// </summary>
    private Image progressImage = null;
    /// <summary>
    /// Panel that will show all the contents, displaying either data sources or a list
    /// of folders or resources.
    /// </summary>
    private HtmlGenericControl contentsDiv = null;
    /// <summary>
    /// Hyperlink for the show/hide details on the information of the currently 
    /// selected resource.
    /// </summary>
    private HyperLink showHidePreview = null;
    /// <summary>
    /// Hidden tree that will be used to hold the data source hierarchy.
    /// </summary>
    protected TreeViewPlus browserTree = null;
    /// <summary>
    /// The internal tree that maps 1 - 1 with the actual datasource hierarchy.
    /// </summary>
    protected TreeViewPlus internalTree = null;
    /// <summary>
    /// Control used to show messages.
    /// </summary>
    private Label lblMessage = null;
    /// <summary>
    /// Wraps the address bar table and its dropdown arrow image. Its client ID is sent to the
    /// client script through ControlsToClientID_JSON, together with the IDs of explorerTreePanel
    /// and the explorer.
    /// </summary>
    private HtmlGenericControl dropDownDiv = null;
    #endregion

    /// <summary>
    /// Restricts the returned resources to the resource types used in
    /// this list.
    /// </summary>
    private ResourceType[] _ResourceTypes = new ResourceType[] { ResourceType.MapServer,
                                                                 ResourceType.GeocodeServer, 
                                                                 ResourceType.GeoprocessingServer};

    /// <summary>
    /// Specify whether to display just ArcGIS Server data sources or display all data sources.
    /// The ArcGIS Server data sources includes ArcGIS Server local, ArcGIS Server Internet, 
    /// Virtual Earth, and VEMaps.
    /// other types.
    /// </summary>
    private bool _ArcGISServerOnly = false;

    /// <summary>
    /// Specify whether to display only ArcGIS Server Internet data sources or all data sources, 
    /// including local data sources and data sources generated by Virtual Earth Web Control or VEMaps.
    /// </summary>
    private bool _ArcGISServerInternetOnly = false;

    /// <summary>
    /// Specify whether OGC_WMS data sources should be included when generating data source list.
    /// </summary>
    private bool _Include_OGC_WMS_DataSources = true;

    #region Properties
    #endregion
    /// <summary>
    /// Backing store for DataSources. Only OnLoad reads it, and only on requests that are neither
    /// callbacks nor async postbacks, where it is passed to PopulateDataSources.
    /// </summary>
    [Browsable(false)]
    private DataSourceInfoCollection _dataSources;

    /// <summary>
    /// Allowed resource types. Every definer receives them in AddDataSourceDefinersAndTypes, again
    /// in definer_DefinitionCompleted, and again when GetResourcesForDataSource creates a definer
    /// to refetch resources. The default allows map, geocode and geoprocessing services.
    /// </summary>
    [Browsable(false)]
    public ResourceType[] ResourceTypes
    {
        get { return _ResourceTypes; }
        set { _ResourceTypes = value; }
    }

    /// <summary>
    /// Initial data sources to list; null gives an empty listing. Entries rejected by the ArcGIS
    /// Server flags or by Include_OGC_WMS_DataSources get no index. The indices in item values
    /// therefore count only the entries that are shown.
    /// </summary>
    public DataSourceInfoCollection DataSources
    {
        get { return _dataSources; }
        set { _dataSources = value; }
    }

    /// <summary>
    /// When true, AddDataSourceDefinersAndTypes offers only types whose names start with "ArcGIS
    /// Server" in any case, and PopulateDataSources hides data sources of other types. WMS data
    /// sources in PopulateDataSources follow Include_OGC_WMS_DataSources instead of this flag.
    /// </summary>
    public bool ArcGISServerOnly
    {
        get { return _ArcGISServerOnly; }
        set { _ArcGISServerOnly = value; }
    }

    /// <summary>
    /// Drops types that start with "ArcGIS Server Local". In AddDataSourceDefinersAndTypes it only
    /// acts when ArcGISServerOnly is also true. In PopulateDataSources it applies to any ArcGIS
    /// Server data source on its own.
    /// </summary>
    public bool ArcGISServerInternetOnly
    {
        get { return _ArcGISServerInternetOnly; }
        set { _ArcGISServerInternetOnly = value; }
    }

    /// <summary>
    /// Decides whether data sources whose formatted display text contains the OGC_WMS resource
    /// string are listed. It does not affect which definer types are offered for adding a server.
    /// </summary>
    public bool Include_OGC_WMS_DataSources
    {
        get { return _Include_OGC_WMS_DataSources; }
        set { _Include_OGC_WMS_DataSources = value; }
    }

    /// <summary>
    /// Copied into the title label only while CreateChildControls runs, so it must be set before
    /// the child controls are built.
    /// </summary>
    private string _titleText = string.Empty;

    public string TitleText
    {
        get { return _titleText; }
        set { _titleText = value; }
    }
    private bool _navigationHistoryEnabled = false;

    /// <summary>
    /// When false, the back and forward cells are hidden. The value is read while the toolbar is
    /// built, and OnLoad forces that early through EnsureChildControls, so set it before the
    /// control loads.
    /// </summary>
    public bool NavigationHistoryEnabled
    {
        get { return _navigationHistoryEnabled; }
        set { _navigationHistoryEnabled = value; }
    }

    #endregion

    #region Private Methods

    /// <summary>
    /// Maps the first part of an item value to its data source node in internalTree. An index at or
    /// past the node count returns null instead of throwing.
    /// </summary>
    private TreeViewPlusNode GetTreeViewPlusNodeForDataSource(int dataSourceIndex)
    {
        if (dataSourceIndex < internalTree.Nodes.Count)
            return internalTree.Nodes[dataSourceIndex];
        return null;
    }

    /// <summary>
    /// Returns the child at folderIndex under the given data source, or null when either index is
    /// past its collection. For example, "0/3" gives internalTree.Nodes[0].Nodes[3].
    /// </summary>
    private TreeViewPlusNode GetTreeViewPlusNodeForFolderInDataSource(int dataSourceIndex, int folderIndex)
    {
        TreeViewPlusNode dataSourceNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
        if (dataSourceNode != null)
        {
            if (folderIndex < dataSourceNode.Nodes.Count)
                return dataSourceNode.Nodes[folderIndex];
        }
        return null;
    }

    /// <summary>
    /// Walks three levels of internalTree for a value like "0/3/1": data source 0, its child 3,
    /// then that child's child 1. It returns null as soon as any index is past the end of its
    /// collection.
    /// </summary>
    private TreeViewPlusNode GetTreeViewPlusNodeForResourceInFolder(int dataSourceIndex, int folderIndex, int resourceIndex)
    {
        TreeViewPlusNode dataSourceNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
        if (dataSourceNode != null)
        {
            if (folderIndex < dataSourceNode.Nodes.Count)
            {
                TreeViewPlusNode folderNode = dataSourceNode.Nodes[folderIndex];
                if (resourceIndex < folderNode.Nodes.Count)
                {
                    return folderNode.Nodes[resourceIndex];
                }
            }
        }
        return null;
    }

    /// <summary>
    /// Same lookup as GetTreeViewPlusNodeForFolderInDataSource. The preview and address bar code
    /// use this one, while the listing code uses the other.
    /// </summary>
    private TreeViewPlusNode GetTreeViewPlusNodeForFolder(int dataSourceIndex, int folderIndex)
    {
        TreeViewPlusNode dataSourceNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
        if (dataSourceNode != null)
        {
            if (folderIndex < dataSourceNode.Nodes.Count)
            {
                return dataSourceNode.Nodes[folderIndex];
            }
        }
        return null;
    }

    /// <summary>
    /// Handles two-part values such as "0/2", where the resource sits directly under the data
    /// source node. It returns null when either index is out of range.
    /// </summary>
    private TreeViewPlusNode GetTreeViewPlusNodeForResourceNotInFolder(int dataSourceIndex, int resourceIndex)
    {
        TreeViewPlusNode dataSourceNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
        if (dataSourceNode != null)
        {
            if (resourceIndex < dataSourceNode.Nodes.Count)
                return dataSourceNode.Nodes[resourceIndex];
        }
        return null;
    }

    /// <summary>
    /// Generates a preview html for a particular dataSource.
    /// </summary>
    /// <param name="dsInfo">datasource information</param>
    /// <returns>Preview html</returns>
    protected string FormatDataSourceInfoAsHtml(DataSourceInfo dsInfo)
    {
        // Builds a two-column layout: an icon box on the left and a nested table of label/value
        // rows on the right. The two closing appends after the if/else end both tables.
        StringBuilder sb = new StringBuilder();
        sb.Append("<table cellpadding='5' cellspacing='5'><tbody>");
        sb.AppendFormat("<tr><td><div style=\"height:60px;width:60px;border:'1px solid silver';text-align: center\"><table><tbody><tr valign='center' align='middle'><td><img src=\"{0}\" /></td></tr></tbody></table></div></td><td valign=\"top\"><table><tbody>",
            Page.ResolveClientUrl("~/Framework/images/ServicesBrowser/dataSource.gif"));
        if (dsInfo != null)
        {
            // The server row is left out when the definition is empty. A definition equal to
            // MicrosoftVirtualEarth is shown as MicrosoftBingMaps, and the value is HTML-encoded
            // before it is inserted.
            if (!string.IsNullOrEmpty(dsInfo.DataSourceDefinition))
                sb.AppendFormat("<tr><td><strong>{0}</strong></td><td><span style='word-wrap:break-word;'>{1}</span></td></tr>", Resources.ManagerResources.GISServerPrompt, HttpUtility.HtmlEncode(MicrosoftVirtualEarth.Equals(dsInfo.DataSourceDefinition) ? MicrosoftBingMaps : dsInfo.DataSourceDefinition));
            sb.AppendFormat("<tr><td><strong>{0}</strong></td><td><span style='word-wrap:break-word;'>{1}</span></td></tr>", Resources.ManagerResources.DataSourceType, HttpUtility.HtmlEncode(MicrosoftVirtualEarth.Equals(dsInfo.DataSourceType) ? MicrosoftBingMaps : dsInfo.DataSourceType));
            if (dsInfo.Identity != null && !string.IsNullOrEmpty(dsInfo.Identity.UserName))
            {
                string userName = dsInfo.Identity.UserName;
                if (!string.IsNullOrEmpty(dsInfo.Identity.Domain))
                    userName = string.Format("{0}\\{1}", dsInfo.Identity.Domain, userName);
                sb.AppendFormat("<tr><td><strong>{0}</strong></td><td>{1}</td></tr>", Resources.ManagerResources.DataSourceIdentity, HttpUtility.HtmlEncode(userName));
            }
        }
        else
        {
            // With no DataSourceInfo, a single row says the details could not be retrieved, so the
            // preview panel is never left empty.
            sb.AppendFormat("<tr><td>{0}</td></tr>", Resources.ManagerResources.UnableToRetrieveDataSourceDetails);
        }
        sb.Append("</td></tr></tbody></table>");
        sb.Append("</tbody></table>");
        return sb.ToString();
    }

    /// <summary>
    /// Generates the add DataSourceDefiners and types in this.
    /// </summary>
    private void AddDataSourceDefinersAndTypes()
    {
        // Goes through every discoverable data source type. Each accepted type gets one dropdown
        // entry and one hidden panel in DataSourceDefiners, added in the same order, so entry n
        // and panel n belong to the same type.
        Dictionary<string, TypeConfig> types = DataSourceDiscovery.GetDiscoverableDataSourceTypes(DataSourceDiscoveryTarget.All.ToString());
        foreach (KeyValuePair<string, TypeConfig> pair in types)
        {
            string theType = pair.Key;
            bool match = false;
            // Type filter. With ArcGISServerOnly off, every type matches. With it on, only names
            // starting with "ArcGIS Server" in any case match, and ArcGISServerInternetOnly then
            // also drops "ArcGIS Server Local".
            if (ArcGISServerOnly)
            {
                if (theType.StartsWith("ArcGIS Server", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (ArcGISServerInternetOnly)
                        match = (!theType.StartsWith("ArcGIS Server Local"));
                    else
                        match = true;
                }
            }
            else
            {
                match = true;
            }

            if (match)
            {
                // The dropdown text and the panel ID use the display name, while the definer's ID
                // and DataSourceType keep the original type name that discovery knows.
                string typeDisplayText = MicrosoftVirtualEarth.Equals(theType) ? MicrosoftBingMaps : theType;

                dataSourceTypes.Items.Add(typeDisplayText);
                Panel typeDefinerPanel = new Panel();
                // Every definer panel starts hidden.
                typeDefinerPanel.Style[HtmlTextWriterStyle.Display] = "none";
                typeDefinerPanel.ID = string.Format("dataSourceTypePanel_{0}", typeDisplayText);
                string errorMessage = null;
                // When creating the definer reports an error, the panel shows that error text in
                // place of a definer, and the dropdown entry is still kept.
                IDataSourceDefiner definer = DataSourceDiscovery.CreateDataSourceDefiner(theType, DataSourceDiscoveryTarget.All.ToString(), out errorMessage);
                if (errorMessage != null)
                {
                    Label label = new Label();
                    label.Text = errorMessage;
                    typeDefinerPanel.Controls.Add(label);
                }
                else
                {
                    // A definer that is not a WebControl cannot be placed in the panel. It gets a
                    // message instead, and no completion or cancel handlers are attached to it.
                    System.Web.UI.WebControls.WebControl webControlDefiner = definer as System.Web.UI.WebControls.WebControl;
                    if (webControlDefiner == null)
                    {
                        Label label = new Label();
                        label.Text = string.Format("Definer for {0} is not a web control.", theType);
                        typeDefinerPanel.Controls.Add(label);
                    }
                    else
                    {
                        webControlDefiner.ID = string.Format("Definer_{0}", theType);
                        // A finished definition goes to definer_DefinitionCompleted, which fetches
                        // the resources and adds the data source. A cancel goes to
                        // definer_DefinitionCanceled, which closes the dialog.
                        definer.DefinitionCompleted += new DataSourceDefinitionCompletedEventHandler(definer_DefinitionCompleted);
                        definer.DefinitionCanceled += new DataSourceDefinitionCanceledEventHandler(definer_DefinitionCanceled);
                        typeDefinerPanel.Controls.Add(webControlDefiner);
                        definer.DataSourceType = theType;
                        definer.ResourceTypes = ResourceTypes;
                    }
                }
                // The panel is added in the error cases too, so every dropdown entry keeps a
                // matching panel.
                DataSourceDefiners.Controls.Add(typeDefinerPanel);
            }
        }
    }
    #region GenerateControls

    /// <summary>
    /// Generates the address section.
    /// This will be a div that holds the current datasource name or the root thereby
    /// giving the user a sense of where they are in the hierarchy.
    /// </summary>
    /// <param name="enclosingDiv"></param>
    private void GenerateToolbarAndAddressSection(HtmlGenericControl enclosingDiv)
    {
        // Outer one-row table. The first cell holds the navigation buttons; the second holds the
        // address bar, its dropdown arrow and the hidden explorer tree panel.
        Table toolbarLayout = new Table();
        toolbarLayout.ID = "ToolbarLayout";
        toolbarLayout.CellSpacing = 0;
        enclosingDiv.Controls.Add(toolbarLayout);
        TableRow rootRow = new TableRow();
        toolbarLayout.Rows.Add(rootRow);
        TableCell navigatorCell = new TableCell();
        rootRow.Cells.Add(navigatorCell);
        Table navLayout = new Table();
        navLayout.ID = "NavigationButtons";
        navLayout.CellSpacing = 0;
        navigatorCell.Controls.Add(navLayout);

        TableRow r1 = new TableRow();
        navLayout.Rows.Add(r1);
        r1.Style[HtmlTextWriterStyle.Height] = "25px";
        TableCell r1c1 = new TableCell();
        r1.Cells.Add(r1c1);
        Table buttonsLayout = new Table();
        buttonsLayout.ID = "NavigationButtonsLayout";
        r1c1.Controls.Add(buttonsLayout);

        TableRow buttonsRow = new TableRow();
        buttonsLayout.Rows.Add(buttonsRow);

        TableCell backButtonCell = new TableCell();
        buttonsRow.Cells.Add(backButtonCell);
        // Only the cell is hidden. The back image is still created, because its client ID is sent
        // to the client script.
        if (!NavigationHistoryEnabled)
            backButtonCell.Style[HtmlTextWriterStyle.Display] = "none";
        backNav = new Image();
        backButtonCell.Controls.Add(backNav);
        backNav.ID = "backNav";
        // Back, forward and up start with disabled images and a default cursor. Refresh and home,
        // below, start enabled.
        GenerateToolbarItem(backNav, "~/Framework/images/Browser/backDisabled.gif", true, Resources.ManagerResources.Back);

        TableCell forwardButtonCell = new TableCell();
        buttonsRow.Cells.Add(forwardButtonCell);
        if (!NavigationHistoryEnabled)
            forwardButtonCell.Style[HtmlTextWriterStyle.Display] = "none";
        forwardNav = new Image();
        forwardButtonCell.Controls.Add(forwardNav);
        forwardNav.ID = "forwardNav";
        GenerateToolbarItem(forwardNav, "~/Framework/images/Browser/forwardDisabled.gif", true, Resources.ManagerResources.Forward);

        TableCell upButtonCell = new TableCell();
        buttonsRow.Cells.Add(upButtonCell);
        upNav = new Image();
        upButtonCell.Controls.Add(upNav);
        upNav.ID = "upNav";
        GenerateToolbarItem(upNav, "~/Framework/images/Browser/upDisabled.gif", true, Resources.ManagerResources.Up);

        TableCell refreshButtonCell = new TableCell();
        buttonsRow.Cells.Add(refreshButtonCell);
        refreshNav = new Image();
        refreshButtonCell.Controls.Add(refreshNav);
        refreshNav.ID = "refreshNav";
        GenerateToolbarItem(refreshNav, "~/Framework/images/Browser/refreshNav.gif", false, Resources.ManagerResources.Refresh);

        TableCell homeButtonCell = new TableCell();
        buttonsRow.Cells.Add(homeButtonCell);
        homeNav = new Image();
        homeButtonCell.Controls.Add(homeNav);
        homeNav.ID = "homeNav";
        GenerateToolbarItem(homeNav, "~/Framework/images/Browser/homeNav.gif", false, Resources.ManagerResources.Home);

        TableCell dataSourceListCell = new TableCell();
        rootRow.Cells.Add(dataSourceListCell);
        dataSourceListCell.VerticalAlign = VerticalAlign.Bottom;
        Table addressBarContainer = new Table();

        addressBarContainer.ID = "AddressBar";
        addressBarContainer.CellSpacing = addressBarContainer.CellPadding = 0;
        dataSourceListCell.Controls.Add(addressBarContainer);
        TableRow containerRow = new TableRow();
        addressBarContainer.Rows.Add(containerRow);
        containerRow.Style[HtmlTextWriterStyle.Height] = "25px";
        TableCell addressBarLabel = new TableCell();
        containerRow.Cells.Add(addressBarLabel);
        Label lblAddress = new Label();
        addressBarLabel.Controls.Add(lblAddress);
        lblAddress.Text = Resources.ManagerResources.LayersInPrompt;
        lblAddress.Font.Bold = true;
        addressBarLabel.Controls.Add(new LiteralControl("&nbsp;"));
        TableCell addressBarCell = new TableCell();

        containerRow.Cells.Add(addressBarCell);
        dropDownDiv = new HtmlGenericControl("div");
        dropDownDiv.ID = "dropDownDiv";
        addressBarCell.Controls.Add(dropDownDiv);
        Table addressBarLayout = new Table();
        addressBarLayout.ID = "AddressBarLayout";
        dropDownDiv.Controls.Add(addressBarLayout);
        addressBarLayout.CellSpacing = addressBarLayout.CellPadding = 0;
        TableRow addressBarLayoutRow = new TableRow();
        addressBarLayout.Rows.Add(addressBarLayoutRow);
        TableCell addressTextCell = new TableCell();
        addressBarLayoutRow.Cells.Add(addressTextCell);
        addressTextCell.VerticalAlign = VerticalAlign.Bottom;
        addressBar = new HtmlGenericControl("div");
        addressBar.ID = "AddressBarPlaceholder";
        addressBar.Style[HtmlTextWriterStyle.Width] = "330px";
        addressBar.Style[HtmlTextWriterStyle.BorderStyle] = "solid";
        addressBar.Style[HtmlTextWriterStyle.BorderColor] = "silver";
        addressBar.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
        addressBar.Style[HtmlTextWriterStyle.Padding] = "0px";
        addressBar.Style[HtmlTextWriterStyle.Height] = "21px";
        // The address bar starts at the catalog root. Later callbacks replace its content through
        // UpdateAddressBar.
        addressBar.InnerHtml = FormatAddressBarHtmlForCatalog();
        addressTextCell.Controls.Add(addressBar);

        TableCell dropdownButtonCell = new TableCell();
        addressBarLayoutRow.Cells.Add(dropdownButtonCell);
        dropdownButtonCell.VerticalAlign = VerticalAlign.Bottom;
        dropdownButtonCell.HorizontalAlign = HorizontalAlign.Left;
        HtmlGenericControl dropdown = new HtmlGenericControl("div");
        dropdown.ID = "AddressBarDropdown";
        dropdownButtonCell.Controls.Add(dropdown);
        Image dropDownImage = new Image();
        dropDownImage.ID = "dropDownImage";
        dropDownImage.ImageUrl = "~/Framework/images/ServicesBrowser/dropDown.gif";
        dropDownImage.Height = new Unit(24);
        dropdown.Controls.Add(dropDownImage);

        explorerTreePanel = new HtmlGenericControl("div");
        explorerTreePanel.ID = "explorerTreePanel";
        // Hidden and absolutely positioned, so the explorer tree can appear as a drop-down over
        // the content beneath the address bar.
        explorerTreePanel.Style[HtmlTextWriterStyle.Display] = "none";
        explorerTreePanel.Style[HtmlTextWriterStyle.Position] = "absolute";
        addressBarCell.Controls.Add(explorerTreePanel);

        explorer = new TreeViewPlus();
        explorer.ID = "explorer";
        explorerTreePanel.Controls.Add(explorer);
        explorer.BackColor = Color.White;
        explorer.Font.Name = "Verdana";
        explorer.Font.Size = new FontUnit(8);
        explorer.EnableViewState = false;
        explorer.BorderColor = Color.Silver;
        explorer.BorderWidth = new Unit(1);
        explorer.BorderStyle = BorderStyle.Solid;
        explorer.Style[HtmlTextWriterStyle.Overflow] = "auto";
        explorer.Width = new Unit(352);
        explorer.Height = new Unit(200);
        // Selecting a node in the explorer calls explorer_NodeSelected, which moves the contents
        // list to that data source or folder.
        explorer.NodeSelected += new TreeViewPlusNodeSelectedEventHandler(explorer_NodeSelected);
    }

    /// <summary>
    /// Styles a toolbar image. isDisabled only chooses the cursor, and the hover scripts draw a
    /// black border only while the cursor is "pointer", so an image marked disabled shows no hover
    /// effect.
    /// </summary>
    private void GenerateToolbarItem(Image img, string imageUrl, bool isDisabled, string tooltip)
    {
        img.ImageUrl = imageUrl;
        img.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        img.BorderColor = Color.White;
        img.BorderStyle = BorderStyle.Solid;
        img.BorderWidth = new Unit(1);
        img.ToolTip = tooltip;
        img.Attributes["onmouseover"] = "if(this.style.cursor=='pointer')this.style.border = '1px solid black';";
        img.Attributes["onmouseout"] = "if(this.style.cursor=='pointer')this.style.border = '1px solid white';";
        if (!isDisabled)
            img.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        else
            img.Style[HtmlTextWriterStyle.Cursor] = "default";
    }

    /// <summary>
    /// Generates the action available Span, or menu where the user can pick items in the contents Span as well as perform an action
    /// on the resources.
    /// </summary>
    private void GenerateActionBarSection(HtmlGenericControl enclosingDiv)
    {
        // One-row table: an icon and link to add a server, a spacer cell, then an icon and link to
        // remove a server.
        Table actionBarContainer = new Table();
        actionBarContainer.ID = "ActionsBarContainer";
        enclosingDiv.Controls.Add(actionBarContainer);
        actionBarContainer.CellPadding = actionBarContainer.CellSpacing = 0;
        TableRow actionBarContainerRow = new TableRow();
        actionBarContainer.Rows.Add(actionBarContainerRow);
        actionBarContainerRow.Style[HtmlTextWriterStyle.PaddingLeft] = "10px";
        TableCell addServerImageCell = new TableCell();
        actionBarContainerRow.Cells.Add(addServerImageCell);
        addServerImageCell.Style[HtmlTextWriterStyle.Width] = "17px";
        addServerImageCell.Style[HtmlTextWriterStyle.Height] = "20px";
        Image addServerImage = new Image();
        addServerImageCell.Controls.Add(addServerImage);
        addServerImage.ImageAlign = ImageAlign.Middle;
        addServerImage.ImageUrl = "~/Framework/images/ServicesBrowser/add-gis-service_16x16.gif";
        addServerImage.ToolTip = Resources.ManagerResources.AddAvailableServer;
        TableCell addServerLinkCell = new TableCell();
        actionBarContainerRow.Cells.Add(addServerLinkCell);
        addServerLinkCell.Style[HtmlTextWriterStyle.Height] = "20px";
        addServerButton = new HyperLink();
        addServerButton.ID = "addServerButton";
        addServerLinkCell.Controls.Add(addServerButton);
        addServerButton.Text = Resources.ManagerResources.AddAvailableServer;
        addServerButton.Style[HtmlTextWriterStyle.TextDecoration] = "none";

        TableCell spacing = new TableCell();
        spacing.Controls.Add(new LiteralControl("&nbsp;&nbsp;"));
        actionBarContainerRow.Cells.Add(spacing);

        // The cell and image variables are reused for the remove-server icon and its link cell.
        addServerImageCell = new TableCell();
        actionBarContainerRow.Cells.Add(addServerImageCell);
        addServerImageCell.Style[HtmlTextWriterStyle.Width] = "17px";
        addServerImageCell.Style[HtmlTextWriterStyle.Height] = "20px";
        addServerImage = new Image();
        addServerImageCell.Controls.Add(addServerImage);
        addServerImage.ImageAlign = ImageAlign.Middle;
        addServerImage.ImageUrl = "~/Framework/images/ServicesBrowser/remove-gis-service_16x16.gif";
        addServerImage.ToolTip = Resources.ManagerResources.RemoveServer;
        addServerLinkCell = new TableCell();
        actionBarContainerRow.Cells.Add(addServerLinkCell);
        addServerLinkCell.Style[HtmlTextWriterStyle.Height] = "20px";
        removeServerButton = new HyperLink();
        removeServerButton.ID = "removeServerButton";
        // The remove link starts disabled and grey with a default cursor. Its client ID is passed
        // to the client script together with the add link's ID.
        removeServerButton.Attributes["disabled"] = "disabled";
        removeServerButton.Style[HtmlTextWriterStyle.Cursor] = "default";
        removeServerButton.Style[HtmlTextWriterStyle.TextDecoration] = "none";
        removeServerButton.Style[HtmlTextWriterStyle.Color] = "#c0c0c0";
        addServerLinkCell.Controls.Add(removeServerButton);
        removeServerButton.Text = Resources.ManagerResources.RemoveServer;
    }

    /// <summary>
    /// Writes the root listing straight into contentsDiv as HTML. Later listings arrive as callback
    /// results that replace the content of the same div.
    /// </summary>
    private void LoadInitialBrowserContent(List<ServicesBrowserItem> items)
    {
        contentsDiv.InnerHtml = BrowserItemListToHtml(items, ClientID);
    }

    /// <summary>
    /// Generates the header div.
    /// </summary>
    /// <param name="headerDiv"></param>
    private void GenerateHeaderDiv(HtmlGenericControl headerDiv)
    {
        // Header row for the contents list: the name column takes 60% and the type column takes
        // the rest.
        Table headerTable = new Table();
        headerDiv.Controls.Add(headerTable);
        headerTable.Style[HtmlTextWriterStyle.Width] = "100%";
        headerTable.Style[HtmlTextWriterStyle.FontWeight] = "bold";
        headerTable.CellPadding = headerTable.CellSpacing = 0;
        TableRow headerTableRow = new TableRow();
        headerTable.Rows.Add(headerTableRow);
        TableCell nameCell = new TableCell();
        headerTableRow.Cells.Add(nameCell);
        nameCell.Style[HtmlTextWriterStyle.Width] = "60%";
        nameCell.Style[HtmlTextWriterStyle.Padding] = "4px";
        nameCell.Text = Resources.ManagerResources.ServicesBrowserHeaderName;

        TableCell typeCell = new TableCell();
        headerTableRow.Cells.Add(typeCell);
        typeCell.Style[HtmlTextWriterStyle.Padding] = "4px";
        typeCell.Text = Resources.ManagerResources.ServicesBrowserHeaderType;
    }

    /// <summary>
    /// Generates the preview section of the browser that will be used to show a preview of the resource.
    /// </summary>
    /// <param name="enclosingDiv"></param>
    private void GenereatePreviewSectionSection(HtmlGenericControl enclosingDiv)
    {
        // Starts hidden and shows the no-preview message until a callback sets its inner content
        // through previewSection's client ID.
        previewSection = new Panel();
        previewSection.ID = "previewSection";
        enclosingDiv.Controls.Add(previewSection);
        previewSection.Style[HtmlTextWriterStyle.Display] = "none"; ;
        previewSection.Style[HtmlTextWriterStyle.Height] = "110px";
        previewSection.Style[HtmlTextWriterStyle.Width] = "504px";
        previewSection.BorderWidth = new Unit(1);
        previewSection.BorderColor = Color.Silver;
        previewSection.EnableViewState = false;
        previewSection.ScrollBars = ScrollBars.Auto;
        LiteralControl lc = new LiteralControl(GetNoPreviewAvailableHtml());
        previewSection.Controls.Add(lc);
    }

    /// <summary>
    /// Generates the area under the preview that has the status label
    /// </summary>
    private void GenerateStatusLabelSection()
    {
        // Added straight to this control's Controls, outside the layout table, so the bold red
        // status text sits below the add and close buttons.
        HtmlGenericControl statusLabelDiv = new HtmlGenericControl("div");
        Controls.Add(statusLabelDiv);
        statusLabelDiv.Attributes["style"] = "word-wrap:break-word;";
        statusLabelDiv.Style[HtmlTextWriterStyle.Width] = "450px";
        statusLabel = new Label();
        statusLabel.ID = "statusLabel";
        statusLabelDiv.Controls.Add(statusLabel);
        statusLabel.Font.Bold = true;
        statusLabel.ForeColor = Color.Red;
    }

    /// <summary>
    /// Generates the add/cancel section
    /// </summary>
    private void GenerateAddCancelSection(HtmlGenericControl enclosingDiv)
    {
        // The left cell holds the hidden progress image and the message label; the right cell
        // holds the Add and Close buttons.
        Table layout = new Table();
        layout.ID = "AddCancelButtonsLayout";
        enclosingDiv.Controls.Add(layout);
        TableRow r1 = new TableRow();
        layout.Rows.Add(r1);
        layout.Style[HtmlTextWriterStyle.Width] = "100%";
        TableCell r1c1 = new TableCell();
        r1.Cells.Add(r1c1);
        r1c1.HorizontalAlign = HorizontalAlign.Left;
        r1c1.Attributes["style"] = "word-wrap:break-word;font-weight:bold;";
        progressImage = new Image();
        progressImage.ID = "progressImage";
        r1c1.Controls.Add(progressImage);
        progressImage.Style[HtmlTextWriterStyle.Display] = "none";
        progressImage.ImageUrl = "~/Framework/images/progressBar.gif";
        lblMessage = new Label();
        lblMessage.ID = "lblMessage";
        r1c1.Controls.Add(lblMessage);
        TableCell r1c2 = new TableCell();
        r1.Cells.Add(r1c2);
        r1c2.HorizontalAlign = HorizontalAlign.Right;
        // A plain type="button" input does not submit the form. The Add button starts disabled,
        // and its client ID goes to the client script.
        okButton = new HtmlInputButton();
        okButton.ID = "okButton";
        okButton.Attributes["class"] = "button";
        okButton.Attributes["type"] = "button";
        okButton.Style[HtmlTextWriterStyle.Width] = "75px";
        okButton.Disabled = true;
        okButton.Style[HtmlTextWriterStyle.Height] = "20px";
        r1c2.Controls.Add(okButton);
        okButton.Value = Resources.ManagerResources.Add;
        r1c2.Controls.Add(new LiteralControl("&nbsp;"));
        cancelButton = new HtmlInputButton();
        cancelButton.ID = "cancelButton";
        cancelButton.Attributes["class"] = "button";
        cancelButton.Attributes["type"] = "button";
        cancelButton.Style[HtmlTextWriterStyle.Width] = "75px";
        cancelButton.Style[HtmlTextWriterStyle.Height] = "20px";
        r1c2.Controls.Add(cancelButton);
        cancelButton.Value = Resources.ManagerResources.Close;
    }
    #endregion
    #endregion

    /// <summary>
    /// Creates this's children controls
    /// </summary>
    protected override void CreateChildControls()
    {
        // Removes any earlier children so that building again does not duplicate them. The fields
        // then point to the new controls.
        Controls.Clear();

        // The layout table gets seven rows in order: title, toolbar and address bar, actions,
        // contents, the show/hide link, the preview, and the buttons.
        panel = new Panel();
        panel.ID = "ServicesBrowserPanel";
        Controls.Add(panel);

        Table layout = new Table();
        layout.ID = "ServicesBrowserLayout";
        panel.Controls.Add(layout);
        layout.CellPadding = 1;

        #region Section 1 : Title
        TableRow r1 = new TableRow();
        r1.CssClass = "modalDialogHeaderRow";
        layout.Rows.Add(r1);
        TableCell r1c1 = new TableCell();
        r1.Cells.Add(r1c1);
        Label titleLabel = new Label();
        r1c1.Controls.Add(titleLabel);
        r1c1.Style[HtmlTextWriterStyle.Padding] = "10px";
        titleLabel.Text = TitleText;
        #endregion

        #region Section 2 : Address Bar and Navigator (Back/Forward/Up)
        r1 = new TableRow();
        layout.Rows.Add(r1);
        r1c1 = new TableCell();
        r1c1.Style[HtmlTextWriterStyle.PaddingTop] = "0px";
        r1c1.Style[HtmlTextWriterStyle.PaddingBottom] = "0px";
        r1c1.Style[HtmlTextWriterStyle.PaddingLeft] = "5px";
        r1c1.Style[HtmlTextWriterStyle.PaddingRight] = "5px";
        r1.Cells.Add(r1c1);
        HtmlGenericControl containerDiv = new HtmlGenericControl("div");
        containerDiv.ID = "ToolbarPanel";
        r1c1.Controls.Add(containerDiv);
        GenerateToolbarAndAddressSection(containerDiv);
        #endregion

        #region Section 3 : Actions Available
        r1 = new TableRow();
        layout.Rows.Add(r1);
        r1c1 = new TableCell();
        r1c1.Style[HtmlTextWriterStyle.PaddingLeft] = "5px";
        r1c1.Style[HtmlTextWriterStyle.PaddingRight] = "5px";
        r1.Cells.Add(r1c1);
        HtmlGenericControl actionsBarDiv = new HtmlGenericControl("div");
        actionsBarDiv.ID = "ActionsBarPanel";
        r1c1.Controls.Add(actionsBarDiv);
        GenerateActionBarSection(actionsBarDiv);
        #endregion

        #region Section 4 : Items in Contents range
        r1 = new TableRow();
        layout.Rows.Add(r1);
        r1c1 = new TableCell();
        r1c1.Style[HtmlTextWriterStyle.PaddingLeft] = "5px";
        r1c1.Style[HtmlTextWriterStyle.PaddingRight] = "5px";
        r1.Cells.Add(r1c1);
        HtmlGenericControl enclosingDiv = new HtmlGenericControl("div");
        r1c1.Controls.Add(enclosingDiv);
        enclosingDiv.Style[HtmlTextWriterStyle.BorderColor] = "silver";
        enclosingDiv.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
        enclosingDiv.Style[HtmlTextWriterStyle.BorderStyle] = "solid";
        enclosingDiv.Style[HtmlTextWriterStyle.Width] = "100%";
        enclosingDiv.Style[HtmlTextWriterStyle.BackgroundColor] = "#A0A0A0";
        enclosingDiv.Style[HtmlTextWriterStyle.Color] = "white";

        GenerateHeaderDiv(enclosingDiv);

        // contentsDiv sits beside the grey header div in the same cell. It is fixed at 170px high
        // and scrolls. Its HTML is set by LoadInitialBrowserContent and by callbacks, using its
        // client ID.
        contentsDiv = new HtmlGenericControl("div");
        contentsDiv.ID = "contentsDiv";
        r1c1.Controls.Add(contentsDiv);
        contentsDiv.Style[HtmlTextWriterStyle.Height] = "170px";
        contentsDiv.Style[HtmlTextWriterStyle.BorderColor] = "silver";
        contentsDiv.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
        contentsDiv.Style[HtmlTextWriterStyle.BorderStyle] = "solid";
        contentsDiv.Style[HtmlTextWriterStyle.Width] = "100%";
        contentsDiv.Style[HtmlTextWriterStyle.Overflow] = "auto";
        #endregion

        #region Section 5 : Show/Hide Preview link
        r1 = new TableRow();
        layout.Rows.Add(r1);
        r1c1 = new TableCell();
        r1c1.Style[HtmlTextWriterStyle.PaddingLeft] = "5px";
        r1c1.Style[HtmlTextWriterStyle.PaddingRight] = "5px";
        r1.Cells.Add(r1c1);
        showHidePreview = new HyperLink();
        showHidePreview.ID = "showHidePreview";
        showHidePreview.Text = Resources.ManagerResources.ShowDetails;
        r1c1.Controls.Add(showHidePreview);
        #endregion

        #region Section 6 : The Preview Placeholder
        r1 = new TableRow();
        layout.Rows.Add(r1);
        r1c1 = new TableCell();
        r1c1.Style[HtmlTextWriterStyle.PaddingLeft] = "5px";
        r1.Cells.Add(r1c1);
        HtmlGenericControl previewDiv = new HtmlGenericControl("div");
        previewDiv.ID = "PreviewSectionPlaceholder";
        r1c1.Controls.Add(previewDiv);
        GenereatePreviewSectionSection(previewDiv);
        #endregion

        #region Section 7 : The Add / Close Buttons
        r1 = new TableRow();
        layout.Rows.Add(r1);
        r1c1 = new TableCell();
        r1c1.Style[HtmlTextWriterStyle.PaddingLeft] = "5px";
        r1c1.Style[HtmlTextWriterStyle.PaddingRight] = "5px";
        r1.Cells.Add(r1c1);
        HtmlGenericControl addCancelButtonsDiv = new HtmlGenericControl("div");
        addCancelButtonsDiv.ID = "AddCancelButtonsContainer";
        r1c1.Controls.Add(addCancelButtonsDiv);
        GenerateAddCancelSection(addCancelButtonsDiv);
        #endregion

        GenerateStatusLabelSection();

        #region Add DataSource Panel
        // The add-server panel lives outside the layout table, starts hidden and keeps no view
        // state. Its definer panels are filled on each load by AddDataSourceDefinersAndTypes.
        AddDataSourcePanel = new Panel();
        AddDataSourcePanel.BackColor = Color.White;
        AddDataSourcePanel.EnableViewState = false;
        AddDataSourcePanel.Style[HtmlTextWriterStyle.Display] = "none";
        AddDataSourcePanel.ID = "AddDataSourcePanel";
        Controls.Add(AddDataSourcePanel);
        GenerateAddDataSourcesSection(AddDataSourcePanel);
        #endregion

        // internalTree is built last and never shown. It is the store that item values index into,
        // so it must exist before PopulateDataSources or any callback lookup runs.
        internalTree = new TreeViewPlus();
        internalTree.ID = "internalTree";
        internalTree.Style[HtmlTextWriterStyle.Display] = "none";
        Controls.Add(internalTree);
    }

    /// <summary>
    /// Generates the add data sources section.
    /// Also generates the data source type definer in a placholder listed.
    /// </summary>
    /// <param name="AddDataSourcePanel"></param>
    private void GenerateAddDataSourcesSection(Panel AddDataSourcePanel)
    {
        // Four rows: a header, the data source type dropdown, an error label, and the
        // DataSourceDefiners panel that receives one panel per type.
        Table dataSourceLayout = new Table();
        dataSourceLayout.ID = "DataSourceSection";
        AddDataSourcePanel.Controls.Add(dataSourceLayout);
        dataSourceLayout.CellPadding = 0;

        TableRow dsr1 = new TableRow();
        dataSourceLayout.Rows.Add(dsr1);
        TableCell dsr1c1 = new TableCell();
        dsr1c1.CssClass = "modalDialogHeaderRow";
        dsr1.Cells.Add(dsr1c1);
        Label dataSourcePrompt = new Label();
        dsr1c1.Controls.Add(dataSourcePrompt);
        dataSourcePrompt.Text = Resources.ManagerResources.AddServer;

        dsr1 = new TableRow();
        dataSourceLayout.Rows.Add(dsr1);
        dsr1c1 = new TableCell();
        dsr1.Cells.Add(dsr1c1);
        HtmlGenericControl dsdLayoutHolder = new HtmlGenericControl("div");
        dsdLayoutHolder.ID = "DataSourceSectionLayout";
        dsdLayoutHolder.Style[HtmlTextWriterStyle.PaddingLeft] = "11px";
        dsdLayoutHolder.Style[HtmlTextWriterStyle.PaddingTop] = "5px";
        dsr1c1.Controls.Add(dsdLayoutHolder);
        Table dsTypeLayout = new Table();
        dsTypeLayout.ID = "DataSourceTypeSection";
        dsTypeLayout.CellPadding = dsTypeLayout.CellSpacing = 0;
        dsdLayoutHolder.Controls.Add(dsTypeLayout);
        TableRow dsTypeLayoutRow = new TableRow();
        dsTypeLayout.Rows.Add(dsTypeLayoutRow);
        TableCell dsTypeRow0Cell = new TableCell();
        dsTypeLayoutRow.Cells.Add(dsTypeRow0Cell);
        Label lblDataSource = new Label();
        dsTypeRow0Cell.Controls.Add(lblDataSource);
        lblDataSource.Text = Resources.ManagerResources.DataSourceType;
        dsTypeRow0Cell.Width = new Unit(103);
        TableCell dsTypeRow0Cell1 = new TableCell();
        dsTypeLayoutRow.Cells.Add(dsTypeRow0Cell1);
        dataSourceTypes = new DropDownList();
        dataSourceTypes.ID = "dataSourceTypes";
        dsTypeRow0Cell1.Controls.Add(dataSourceTypes);
        // View state is off, and the items are added again on every load by
        // AddDataSourceDefinersAndTypes.
        dataSourceTypes.EnableViewState = false;

        dsr1 = new TableRow();
        dataSourceLayout.Rows.Add(dsr1);
        dsr1c1 = new TableCell();
        dsr1.Cells.Add(dsr1c1);
        lblDSDErrorMessage = new Label();
        lblDSDErrorMessage.ID = "lblDSDErrorMessage";
        dsr1c1.Controls.Add(lblDSDErrorMessage);
        lblDSDErrorMessage.ForeColor = Color.Red;

        dsr1 = new TableRow();
        dataSourceLayout.Rows.Add(dsr1);
        dsr1c1 = new TableCell();
        dsr1.Cells.Add(dsr1c1);
        DataSourceDefiners = new Panel();
        DataSourceDefiners.Style[HtmlTextWriterStyle.PaddingLeft] = "8px";
        dsr1c1.Controls.Add(DataSourceDefiners);
    }
    #region Event Delegates
    /// <summary>
    /// Signatures for the control's events. Each event is backed by a private delegate field that
    /// is invoked only after a null check.
    /// </summary>
    public delegate void OnDataSourceAdd(CompositeControl sender, DataSourceInfo dsi);
    public delegate void OnDataSourceRemove(CompositeControl sender, DataSourceInfo dsi);
    public delegate void OnServicePicked(CompositeControl sender, ResourceInfo resourceInfo, string resourceDisplayName, DataSourceInfo dataSourceInfo);
    public delegate void OnServicePickCancelled(CompositeControl sender, EventArgs args);
    /// <summary>
    /// Handlers return the replacement data source list through the out parameter. With no handler,
    /// or a null result, a reset changes nothing.
    /// </summary>
    public delegate void OnDataSourceListReset(CompositeControl sender, out DataSourceInfoCollection args);
    /// <summary>
    /// Handlers get the root by reference, so they can prune it or replace it before its children
    /// are attached under a data source.
    /// </summary>
    public delegate void OnFilterServices(CompositeControl sender, ref TreeViewPlusNode root);
    public delegate void OnServicesRetrievalFailure(CompositeControl sender, string errorMessage);
    public delegate void OnServicesRetrievalSuccess(CompositeControl sender, TreeViewPlusNode dataSourceNode);
    #endregion

    #region Event Declarations
    private OnDataSourceAdd onDataSourceAdd;
    /// <summary>
    /// Raised in AddNewDataSourceWithResourceItems just before a new data source node is appended.
    /// It is not raised when an existing node with the same text has its resources replaced.
    /// </summary>
    public event OnDataSourceAdd DataSourceAdd
    {
        add
        {
            onDataSourceAdd += value;
        }
        remove
        {
            onDataSourceAdd -= value;
        }
    }

    private OnDataSourceRemove onDataSourceRemove;
    /// <summary>
    /// Raised from RemoveDataSource before the node at that index leaves both trees. It passes the
    /// node's Data as DataSourceInfo, which is null if the Data is of another type.
    /// </summary>
    public event OnDataSourceRemove DataSourceRemove
    {
        add
        {
            onDataSourceRemove += value;
        }
        remove
        {
            onDataSourceRemove -= value;
        }
    }

    private OnServicePicked onServicePicked;
    /// <summary>
    /// Raised on okClicked. It passes a new ResourceInfo built from the node's data, the node's
    /// text as the display name, and the owning data source's DataSourceInfo.
    /// </summary>
    public event OnServicePicked ServicePicked
    {
        add
        {
            onServicePicked += value;
        }
        remove
        {
            onServicePicked -= value;
        }
    }

    private OnServicePickCancelled onServicePickCancelled;
    /// <summary>
    /// Raised on the cancelClicked callback, after the client-side cancel script has been queued in
    /// CallbackResults.
    /// </summary>
    public event OnServicePickCancelled ServicePickCancelled
    {
        add
        {
            onServicePickCancelled += value;
        }
        remove
        {
            onServicePickCancelled -= value;
        }
    }

    private OnDataSourceListReset onDataSourceListReset;
    /// <summary>
    /// Raised on the reset callback. A non-null out value makes PopulateDataSources rebuild both
    /// trees from it.
    /// </summary>
    public event OnDataSourceListReset DataSourceListReset
    {
        add
        {
            onDataSourceListReset += value;
        }
        remove
        {
            onDataSourceListReset -= value;
        }
    }

    private OnFilterServices onFilterServices;
    /// <summary>
    /// Raised in GetResourcesForDataSource for every resource tree it retrieves, and in
    /// definer_DefinitionCompleted for a newly defined data source, before any nodes are attached.
    /// </summary>
    public event OnFilterServices FilterServices
    {
        add
        {
            onFilterServices += value;
        }
        remove
        {
            onFilterServices -= value;
        }
    }


    private OnServicesRetrievalFailure onServicesRetrievalFailure;
    /// <summary>
    /// Raised when GetResourcesForDataSource fails. The message passed has already been escaped for
    /// use inside a JavaScript string.
    /// </summary>
    public event OnServicesRetrievalFailure ServicesRetrievalFailure
    {
        add
        {
            onServicesRetrievalFailure += value;
        }
        remove
        {
            onServicesRetrievalFailure -= value;
        }
    }

    private OnServicesRetrievalSuccess onServicesRetrievalSuccess;
    /// <summary>
    /// Raised after the retrieved resources are attached under the data source node. It passes the
    /// root node that came out of the filter step.
    /// </summary>
    public event OnServicesRetrievalSuccess ServicesRetrievalSuccess
    {
        add
        {
            onServicesRetrievalSuccess += value;
        }
        remove
        {
            onServicesRetrievalSuccess -= value;
        }
    }
    #endregion

    /// <summary>
    /// We need to build up the data sources this time around.
    /// </summary>
    /// <param name="e"></param>
    protected override void OnLoad(EventArgs e)
    {
        base.OnLoad(e);
        // Trees and the root listing are rebuilt only on full requests with a ScriptManager
        // present. Without a ScriptManager, or during an async postback, this block neither forces
        // child controls nor loads any data sources.
        if (ScriptManager.GetCurrent(Page) != null && !ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            // Need to ensure that the child controls are built early
            EnsureChildControls();
            // not on a callback: the data sources' resources found by an earlier callback stay in the trees
            if (!Page.IsCallback)
            {
                List<ServicesBrowserItem> items = PopulateDataSources(DataSources);
                // Each item's value is its index among the accepted data sources, which matches
                // the node order in both trees.
                LoadInitialBrowserContent(items);
            }
        }
        // Runs on every request, callbacks included, so the definer controls and their completion
        // and cancel handlers exist on each request. It needs dataSourceTypes and
        // DataSourceDefiners, which CreateChildControls creates.
        AddDataSourceDefinersAndTypes();
    }

    #region Render Methods
    protected override HtmlTextWriterTag TagKey
    {
        // The control renders as a single outer div that wraps every child.
        get { return HtmlTextWriterTag.Div; }
    }

    /// <summary>
    /// Initially the div must be hidden as it will be a popup.
    /// </summary>
    /// <param name="writer"></param>
    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        // Base attributes, including the ID that the $create script finds with $get, are written
        // first. The div is then rendered white and hidden.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }

    /// <summary>
    /// Registers the required scripts to support client side execution of this control.
    /// </summary>
    /// <param name="e"></param>
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        RegisterScriptControl();
    }
    #endregion

    #region Callback Methods

    public override string GetCallbackResult()
    {
        // Parses the callback argument into name/value pairs. itemValue and itemDisplayName arrive
        // with "&" encoded as "__amp__" and are decoded before use.
        NameValueCollection callbackArgs = CallbackUtility.ParseStringIntoNameValueCollection(CallbackEventArgument);
        string sourceEventArg = callbackArgs["EventArg"];
        string itemValue = callbackArgs["itemValue"];
        if (!string.IsNullOrEmpty(itemValue))
            itemValue = itemValue.Replace("__amp__", "&");
        // Holds the contentsDivId argument: the client ID of the element whose inner HTML receives
        // the listing.
        string contentsDivColor = (callbackArgs["contentsDivId"]);
        string itemType = callbackArgs["itemType"];
        string itemDisplayName = callbackArgs["itemDisplayName"];
        if (!string.IsNullOrEmpty(itemDisplayName))
            itemDisplayName = itemDisplayName.Replace("__amp__", "&");
        // A missing itemType falls back to MapResource. Enum.Parse matches case-sensitively and
        // throws on a name that is not a ServicesBrowserItemType.
        ServicesBrowserItemType iType = ServicesBrowserItemType.MapResource; // default
        if (!string.IsNullOrEmpty(itemType))
            iType = (ServicesBrowserItemType)Enum.Parse(typeof(ServicesBrowserItemType), itemType, false);
        bool generatePreview = false;
        // Convert.ToBoolean accepts only "true" or "false" in any case, and throws on any other
        // text.
        if (!string.IsNullOrEmpty(callbackArgs["generatePreview"]))
            generatePreview = Convert.ToBoolean(callbackArgs["generatePreview"]);
        switch (sourceEventArg)
        {
            // A double-click opens the item and adds a history entry. navButtonClick shows the
            // item the same way but adds no history entry.
            case "browserItemDblClick":
                CallbackResults.CopyFrom(GetCallbackResultsForItem(iType, itemValue, contentsDivColor, itemDisplayName, true, true, generatePreview));
                break;
            case "navButtonClick":
                CallbackResults.CopyFrom(GetCallbackResultsForItem(iType, itemValue, contentsDivColor, itemDisplayName, false, true, generatePreview));
                break;
            // Up goes to the parent item: "0/3/1" becomes "0/3" as Folder, "0/3" becomes "0" as
            // DataSource, and "0" stays "0" as Root. The display name sent is still the child's.
            case "upButtonClick":
                string parentItemValue = GetParentItemValue(iType, itemValue);
                ServicesBrowserItemType parentItemType = GetParentItemType(iType, itemValue);
                CallbackResults.CopyFrom(GetCallbackResultsForItem(parentItemType, parentItemValue, contentsDivColor, itemDisplayName, true, true, generatePreview));
                break;
            case "homeButtonClick":
                // Home lists the item the client sent and adds a history entry, but always skips
                // the preview.
                CallbackResults.CopyFrom(GetCallbackResultsForItem(iType, itemValue, contentsDivColor, itemDisplayName, true, true, false));
                break;
            case "cancelClicked":
                // The client-side cancel event is queued before the server-side
                // ServicePickCancelled handlers run.
                CallbackResults.Add(CallbackResult.CreateJavaScript(string.Format("$find('{0}')._raiseResourcePickCancelledOnClient();", ClientID)));
                if (onServicePickCancelled != null)
                    onServicePickCancelled(this, EventArgs.Empty);
                break;
            case "okClicked":
                CallbackResults.Add(ResourcePickedOnOk(iType, itemValue));
                break;
            case "deleteServer":
                // itemValue carries the data source index here. After removal, the root listing is
                // sent with "" as its display name and no history entry.
                int index = Convert.ToInt32(itemValue);
                RemoveDataSource(index);
                CallbackResults.CopyFrom(GetCallbackResultsForItem(ServicesBrowserItemType.Root, itemValue, contentsDivColor, string.Empty, false, true, false));
                break;
            case "generatePreview":
                // A single selection only refreshes the preview and leaves the listing alone.
                // reset asks the host for a new list through DataSourceListReset.
                CallbackResults.CopyFrom(GenereatePreviewForSelectedItem(iType, itemValue));
                break;
            case "reset":
                ResetListOfDataSources();
                break;
            default:
                break;
        }
        // Every branch writes into CallbackResults, and that collection serialized is the
        // callback's response. An unknown EventArg returns whatever the collection already holds.
        return CallbackResults.ToString();
    }

    /// <summary>
    /// This is called when the treeView is clicked on
    /// </summary>
    /// <param name="itemType"></param>
    /// <param name="itemValue">the value will be uniquely generated. basically it is hierarchical in nature.
    /// test@server = 0
    /// test@server/libraries = 0/2 (this will be non data source folders)
    /// test@server/Users = 0/3
    /// test@server/Users/Planning = 0/3/1
    /// </param>
    /// <returns></returns>
    private List<ServicesBrowserItem> GetBrowserItemsOnCallback(ServicesBrowserItemType itemType, string itemValue)
    {
        List<ServicesBrowserItem> itemList = new List<ServicesBrowserItem>();
        int dataSourceIndex = 1;
        switch (itemType)
        {
            // Root lists every data source in internalTree, with values "0", "1" and so on by
            // position.
            case ServicesBrowserItemType.Root:
                return TreeNodeCollectionToBrowserItems(internalTree.Nodes, string.Empty);
            // Opening a data source fetches its resources from the server again, replacing its
            // earlier children. They are then listed with values prefixed by its index, such as
            // "2/0" and "2/1".
            case ServicesBrowserItemType.DataSource:
                // find the data source based on the itemValue
                dataSourceIndex = Convert.ToInt32(itemValue);
                string message = string.Empty;
                CallbackResultCollection errorCallback = GetResourcesForDataSource(dataSourceIndex, out message);
                // An empty message means success. Otherwise the failure results, such as the
                // delete-data-source dialog script, go straight into CallbackResults, and null
                // tells the caller to skip the listing.
                if (string.IsNullOrEmpty(message))
                {
                    TreeViewPlusNode currentNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
                    return TreeNodeCollectionToBrowserItems(currentNode.Nodes, dataSourceIndex.ToString());
                }

                CallbackResults.CopyFrom(errorCallback);
                return null;

            case ServicesBrowserItemType.Folder:
                // A folder value "ds/folder" is looked up among children already in internalTree,
                // with no server request. Its children are listed under the prefix "ds/folder",
                // such as "0/3/1".
                string[] valueParts = itemValue.Split('/');
                dataSourceIndex = Convert.ToInt32(valueParts[0]);
                int folderNode = Convert.ToInt32(valueParts[1]);
                TreeViewPlusNode currentFolderNode = GetTreeViewPlusNodeForFolderInDataSource(dataSourceIndex, folderNode);
                if (currentFolderNode != null)
                {
                    string newValuePrefix = string.Format("{0}/{1}", dataSourceIndex, folderNode);
                    return TreeNodeCollectionToBrowserItems(currentFolderNode.Nodes, newValuePrefix);
                }
                return null;

            default:
                break;
        }
        // Any other type, a resource for example, gives an empty list, which the listing renders
        // as the single no-items row.
        return itemList;
    }

    private CallbackResultCollection GenereatePreviewForSelectedItem(ServicesBrowserItemType itemType, string itemValue)
    {
        CallbackResultCollection resultCollection = new CallbackResultCollection();
        // Hide the progres bar
        resultCollection.Add(CallbackResult.CreateJavaScript(string.Format("$find('{0}')._hideProgressBar();", ClientID)));
        string message = string.Empty;
        // Root or an empty value gets the no-preview message. For every other type, the first path
        // part selects the data source node whose DataSourceInfo feeds the preview.
        if (!string.IsNullOrEmpty(itemValue) && itemType != ServicesBrowserItemType.Root)
        {
            string[] itemIndiciesData = itemValue.Split('/');
            int dataSourceIndex = Convert.ToInt32(itemIndiciesData[0]);
            TreeViewPlusNode dsNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
            int folderIndex = -1;
            int resourceIndex = -1;
            DataSourceInfo dsInfo = dsNode.Data as DataSourceInfo;
            if (itemType == ServicesBrowserItemType.Root)
            {
                message = GetNoPreviewAvailableHtml();
            }
            else if (itemType == ServicesBrowserItemType.DataSource)
            {
                message = FormatDataSourceInfoAsHtml(dsInfo);
            }
            else if (itemType == ServicesBrowserItemType.Folder)
            {
                // A folder preview shows the folder's text together with its data source's server
                // and identity.
                folderIndex = Convert.ToInt32(itemIndiciesData[1]);
                TreeViewPlusNode folderNode = GetTreeViewPlusNodeForFolder(dataSourceIndex, folderIndex);
                message = FormatFolderInfoAsHtml(dsInfo, folderNode.Text);
            }
            else
            {
                // Any other type is a resource. Three parts mean data source, folder and resource;
                // two parts mean a resource directly under the data source.
                TreeViewPlusNode resourceNode = null;
                if (itemIndiciesData.Length > 2)
                {
                    folderIndex = Convert.ToInt32(itemIndiciesData[1]);
                    resourceIndex = Convert.ToInt32(itemIndiciesData[2]);
                    resourceNode = GetTreeViewPlusNodeForResourceInFolder(dataSourceIndex, folderIndex, resourceIndex);
                }
                else
                {
                    resourceIndex = Convert.ToInt32(itemIndiciesData[1]);
                    resourceNode = GetTreeViewPlusNodeForResourceNotInFolder(dataSourceIndex, resourceIndex);
                }

                if (resourceNode != null)
                {
                    ResourceInfo resourceInfo = resourceNode.Data as ResourceInfo;
                    // Details come from a new data source instance built from the stored
                    // DataSourceInfo, through its IDataSourceDiscovery implementation. Script tags
                    // returned with the HTML are added as callback results ahead of the content
                    // update.
                    IGISDataSource dataSource = DataSourceDiscovery.CreateDataSourceInstance(null, dsInfo);
                    IDataSourceDiscovery discoveryObject = dataSource as IDataSourceDiscovery;
                    WebResourceLocation loc = new WebResourceLocation(Page);
                    loc.UseEmbeddedResources = true;
                    ScriptTag[] loadedScriptTags;
                    try
                    {
                        message = discoveryObject.GetResourceDetails(resourceInfo, loc, out loadedScriptTags);
                        resultCollection.CopyFrom(ESRI.ArcGIS.ADF.Web.UI.WebControls.Converter.ToCallbackResults(loadedScriptTags));
                    }
                    catch (Exception ex)
                    {
                        // Any failure while fetching details, including a data source that does
                        // not implement discovery, shows the HTML-encoded exception message in the
                        // preview.
                        message = HttpUtility.HtmlEncode(ex.Message);
                    }
                }
                else
                {
                    message = GetNoPreviewAvailableHtml();
                }
            }

        }
        else
        {
            message = GetNoPreviewAvailableHtml();
        }
        // Every path ends by setting previewSection's content, after the script that hides the
        // progress bar, which was added first.
        resultCollection.Add(CallbackResult.CreateSetInnerContent(previewSection.ClientID, message));
        return resultCollection;
    }

    private CallbackResult ResourcePickedOnOk(ServicesBrowserItemType itemType, string itemValue)
    {
        // The value splits as "ds/folder/resource" or "ds/resource". In both branches folderIndex
        // ends up holding the resource's own index.
        string[] itemIndiciesData = itemValue.Split('/');
        int dataSourceIndex = Convert.ToInt32(itemIndiciesData[0]);
        TreeViewPlusNode dsNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
        DataSourceInfo dsInfo = dsNode.Data as DataSourceInfo;
        TreeViewPlusNode resourceNode = null;
        int folderIndex = -1;
        if (itemIndiciesData.Length > 2)
        {
            int origFolderIndex = Convert.ToInt32(itemIndiciesData[1]);
            folderIndex = Convert.ToInt32(itemIndiciesData[2]);
            resourceNode = GetTreeViewPlusNodeForResourceInFolder(dataSourceIndex, origFolderIndex, folderIndex);
        }
        else
        {
            folderIndex = Convert.ToInt32(itemIndiciesData[1]);
            resourceNode = GetTreeViewPlusNodeForResourceNotInFolder(dataSourceIndex, folderIndex);
        }

        if (resourceNode != null)
        {
            ResourceInfo resourceInfo = resourceNode.Data as ResourceInfo;
            if (onServicePicked != null && resourceInfo != null)
            {
                // Handlers receive a new ResourceInfo built from the node's definition, type and
                // configuration flags, not the node's own object.
                ResourceInfo origResourceInfo = new ResourceInfo(resourceInfo.ResourceDefinition, resourceInfo.Type, resourceInfo.Configurable, resourceInfo.ConfigurationComplete);
                onServicePicked(this, origResourceInfo, resourceNode.Text, dsInfo);
            }
        }

        // The client pick script is returned even when no resource node or handler was found.
        return CallbackResult.CreateJavaScript(string.Format("$find('{0}')._raiseResourcePickedOnClient();", ClientID));
    }

    /// <summary>
    /// Removes the data source at index and the corresponding editor
    /// </summary>
    /// <param name="dataSourceIndex"></param>
    private void RemoveDataSource(int dataSourceIndex)
    {
        // The same index is removed from internalTree and from the explorer, after
        // DataSourceRemove handlers have run, which keeps the two trees aligned.
        TreeViewPlusNode theNode = internalTree.Nodes[dataSourceIndex];
        if (theNode != null)
        {
            if (onDataSourceRemove != null)
                onDataSourceRemove(this, theNode.Data as DataSourceInfo);
            internalTree.Nodes.RemoveAt(dataSourceIndex);
            explorer.Nodes.RemoveAt(dataSourceIndex);
            // re-number the tree nodes
            for (int i = 0; i < explorer.Nodes.Count; i++)
            {
                // Explorer values are renumbered to match positions again. Removing index 1 of
                // three turns the former "2" into "1".
                explorer.Nodes[i].Value = i.ToString();
            }
        }
    }

    /// <summary>
    /// Retrieves the list of data sources and repopulates the tree
    /// </summary>
    private void ResetListOfDataSources()
    {
        DataSourceInfoCollection listOfDataSources = null;
        if (onDataSourceListReset != null)
            onDataSourceListReset(this, out listOfDataSources);
        // With a new list, both trees are rebuilt. The root listing, rebuilt from internalTree,
        // goes to the contents div with a history entry and an explorer sync.
        if (listOfDataSources != null)
        {
            PopulateDataSources(listOfDataSources);
            CallbackResults.CopyFrom(GetCallbackResultsForItem(ServicesBrowserItemType.Root, string.Empty, contentsDiv.ClientID, string.Empty, true, true, false));
        }
    }

    private CallbackResult GenereatePreviewForDataSource(DataSourceInfo dsInfo)
    {
        // Builds a callback result that sets the preview panel to this data source's details.
        string message = FormatDataSourceInfoAsHtml(dsInfo);
        return CallbackResult.CreateSetInnerContent(previewSection.ClientID, message);
    }

    private CallbackResult GeneratePreviewForRoot()
    {
        // Builds a callback result that sets the preview panel to the no-preview message.
        string message = GetNoPreviewAvailableHtml();
        return CallbackResult.CreateSetInnerContent(previewSection.ClientID, message);
    }

    /// <summary>
    /// Retrieves the resources of the data source at the given index and adds them below its node
    /// in the internal tree.
    /// </summary>
    /// <param name="dataSourceIndex">index of the data source</param>
    /// <param name="errorMessage">error message, empty when the retrieval succeeded</param>
    /// <returns>callback results to report a failure to the client</returns>
    private CallbackResultCollection GetResourcesForDataSource(int dataSourceIndex, out string errorMessage)
    {
        errorMessage = string.Empty;
        CallbackResultCollection resultCollection = new CallbackResultCollection();
        TreeViewPlusNode dsNode = GetTreeViewPlusNodeForDataSource(dataSourceIndex);
        if (dsNode == null)
        {
            errorMessage = "Unable to find correct node in tree";
            // With no node at that index, the message is set and the returned collection is null.
            return null;
        }
        DataSourceInfo dsInfo = dsNode.Data as DataSourceInfo;
        if (dsInfo != null)
        {
            // Earlier children are cleared before the request, so a failed retrieval leaves the
            // data source with no resources listed.
            dsNode.Nodes.Clear();
            // A new definer of the stored type is created by reflection from its discovery
            // configuration. It is given the type, the resource types, the identity and the
            // definition, then asked for the resource tree.
            TypeConfig typeConfig = getTypeConfig(dsInfo.DataSourceType);
            IDataSourceDefiner definer = GetInstanceOfType(typeConfig.AssemblyName, typeConfig.ClassName) as IDataSourceDefiner;
            definer.DataSourceType = dsInfo.DataSourceType;
            definer.ResourceTypes = ResourceTypes;
            
            DataSourceDefinerWeb dsd = definer as DataSourceDefinerWeb;
            dsd.DataSourceType = dsInfo.DataSourceType;

            // Cannot pass dataSourceInfo.Identity for ArcGIS Server local or any 
            // DataSourceProviders that are not 1:1 with this assembly/process/appdomain
            if (String.Compare(dsInfo.DataSourceType, "ArcGIS Server Local") == 0)
            {
                dsd.Identity = null;
            }
            else
            {
                dsd.Identity = dsInfo.Identity;
            }

            dsd.Definition = dsInfo.DataSourceDefinition;
            
            dsd.UseDefaultWebResources = false;
            // Web resources are resolved relative to the current page instead of the definer's
            // defaults.
            dsd.WebResourceLocation = Page.ResolveClientUrl("./");
            string error;
            if (dsd != null)
            {
                DataSourceInfoTree infoTree = dsd.GetDataSourceInfo(true, out error);
                if (string.IsNullOrEmpty(error))
                {
                    WebResourceLocation location = new WebResourceLocation(Page);
                    location.UseEmbeddedResources = true;
                    // The info tree becomes a node tree. Only the root's children go under the
                    // existing data source node, so the data source keeps its own node and index.
                    TreeViewPlusNode rootNode = DataSourceDiscovery.ToTreeViewPlusNode(infoTree, location);
                    // run any filters here
                    if (onFilterServices != null)
                        onFilterServices(this, ref rootNode);
                    foreach (TreeViewPlusNode node in rootNode.Nodes)
                    {
                        dsNode.Nodes.Add(node);
                    }
                    if (onServicesRetrievalSuccess != null)
                        onServicesRetrievalSuccess(this, rootNode);
                }
                else
                {
                    errorMessage = error;
                    // The failure is written to the event log. The client then gets a dialog
                    // offering to delete the data source, with the message escaped for a
                    // single-quoted script string.
                    System.Diagnostics.EventLog.WriteEntry(@"ArcGIS Server Manager", error);
                    error = Utility.MakeStringJavascriptSafe(error);
                    string js = string.Format("$find('{0}')._launchDeleteDataSourceDialog('{1}');", ClientID, error);
                    resultCollection.Add(CallbackResult.CreateJavaScript(js));
                    if (onServicesRetrievalFailure != null)
                        onServicesRetrievalFailure(this, error);
                }
            }
            else
            {
                errorMessage = "No web definer found";
                System.Diagnostics.EventLog.WriteEntry(@"ArcGIS Server Manager", "No web definer found");
                string js = string.Format("$find('{0}')._launchDeleteDataSourceDialog('{1}');", ClientID, errorMessage);
                resultCollection.Add(CallbackResult.CreateJavaScript(js));
                if (onServicesRetrievalFailure != null)
                    onServicesRetrievalFailure(this, "No web definer found");
            }
        }
        return resultCollection;
    }
    /// <summary>
    /// this creates the javascript that will be needed to change the browser so that it
    /// displays the items that correspond to the item type and value
    /// </summary>
    /// <param name="itemType"></param>
    /// <param name="itemValue"></param>
    /// <param name="contentsDivId"></param>
    /// <returns></returns>
    private CallbackResultCollection GetCallbackResultsForItem(ServicesBrowserItemType itemType, string itemValue, string contentsDivId, string itemDisplayName, bool updateNavigationHistory, bool addTreeCallbackResults, bool generatePreview)
    {
        CallbackResultCollection resultCollection = new CallbackResultCollection();
        try
        {
            // Results are put together in a fixed order: listing HTML, optional preview, optional
            // history entry, address bar, then explorer updates. A null listing, after a failed
            // retrieval, skips all of them.
            List<ServicesBrowserItem> matchingItems = GetBrowserItemsOnCallback(itemType, itemValue);
            if (matchingItems != null)
            {
                string html = BrowserItemListToHtml(matchingItems, ClientID);
                resultCollection.Add(CallbackResult.CreateSetInnerContent(contentsDivId, html));
                if (generatePreview)
                {
                    resultCollection.CopyFrom(GenereatePreviewForSelectedItem(itemType, itemValue));

                }

                if (updateNavigationHistory)
                {
                    resultCollection.Add(UpdateNavigationHistory(itemType, itemValue, itemDisplayName));
                }

                resultCollection.Add(UpdateAddressBar(itemType, itemValue, true));

                // SyncExplorerTree always rebuilds the explorer's children. addTreeCallbackResults
                // is false when the caller already returns the explorer's own callback results, as
                // explorer_NodeSelected does.
                CallbackResultCollection treeResults = SyncExplorerTree(itemType, itemValue);
                if (addTreeCallbackResults)
                    resultCollection.CopyFrom(treeResults);
            }
        }
        catch (Exception e)
        {
            // Any exception is written to the console and the event log. The user sees an alert,
            // and the same script hides the progress bar.
            System.Console.WriteLine(e.Message + "\r\n" + e.StackTrace);
            System.Diagnostics.EventLog.WriteEntry(@"ArcGIS Server Manager", e.Message + "\r\n" + e.StackTrace, System.Diagnostics.EventLogEntryType.Error);
            resultCollection.Add(CreateErrorMessage(e.Message));
        }
        return resultCollection;
    }

    /// <summary>
    /// Sends new address bar HTML to the client's _updateAddressBar. The flag is written as a
    /// script literal, and the HTML is escaped for a single-quoted string.
    /// </summary>
    private CallbackResult UpdateAddressBar(ServicesBrowserItemType itemType, string itemValue, bool disableButtons)
    {
        string html = GetAddressBarHtml(itemType, itemValue);
        return CallbackResult.CreateJavaScript(string.Format("$find('{0}')._updateAddressBar({1},'{2}');", ClientID, disableButtons ? "true" : "false", ToScriptString(html)));
    }

    /// <summary>
    /// Collapses every explorer data source. Then, for a value with at least two parts, it adds a
    /// copy of internalTree's second-level node under that data source and expands it. For "0/3/1"
    /// the node at "0/3" is shown; for "0" nothing is added.
    /// </summary>
    protected virtual CallbackResultCollection SyncExplorerTree(ServicesBrowserItemType itemType, string itemValue)
    {
        foreach (TreeViewPlusNode ds in explorer.Nodes)
        {
            ds.Nodes.Clear();
        }
        string[] itemValueParts = itemValue.Split('/');
        if (itemValueParts.Length >= 2)
        {
            int dsIndex = Convert.ToInt32(itemValueParts[0]);
            TreeViewPlusNode dataSourceNode = explorer.Nodes[dsIndex];
            TreeViewPlusNode hiddenTreeNode = internalTree.Nodes[dsIndex];
            int folderIndex = Convert.ToInt32(itemValueParts[1]);
            TreeViewPlusNode folderNode = hiddenTreeNode.Nodes[folderIndex];
            TreeViewPlusNode folderCopy = new TreeViewPlusNode(folderNode.Text);
            folderCopy.ShowCheckBox = folderCopy.ShowClearButton = false;
            folderCopy.Data = folderNode.Data;
            folderCopy.ClickBehavior = TreeViewPlusNodeClickBehavior.Select;
            folderCopy.LegendCollapsedImage = folderCopy.LegendExpandedImage = Page.ResolveClientUrl("~/Framework/images/ServicesBrowser/folder-closed_16x16.gif");
            // The copy keeps the node's Data and gets the value "ds/index", which
            // explorer_NodeSelected passes back as the item value.
            folderCopy.Value = string.Format("{0}/{1}", dsIndex, folderIndex);
            dataSourceNode.Nodes.Add(folderCopy);
            dataSourceNode.Expanded = true;

        }

        explorer.Refresh();
        return explorer.CallbackResults;
    }

    /// <summary>
    /// Hides the progress bar and shows an alert. The message is escaped because it sits inside
    /// single quotes.
    /// </summary>
    private CallbackResult CreateErrorMessage(string errorMessage)
    {
        errorMessage = Utility.MakeStringJavascriptSafe(errorMessage);
        return CallbackResult.CreateJavaScript(string.Format("$find('{0}')._hideProgressBar();alert('{1}');", ClientID, errorMessage));
    }

    /// <summary>
    /// Adds a history entry on the client with the value, the type name and the display name. Null
    /// or empty strings become empty.
    /// </summary>
    private CallbackResult UpdateNavigationHistory(ServicesBrowserItemType itemType, string itemValue, string itemDisplayName)
    {
        return CallbackResult.CreateJavaScript(string.Format("$find('{0}')._addItemToHistory('{1}', '{2}', '{3}');", ClientID, ToScriptString(itemValue), itemType, ToScriptString(itemDisplayName)));
    }

    private static string ToScriptString(string value)
    {
        return string.IsNullOrEmpty(value) ? string.Empty : Utility.MakeStringJavascriptSafe(value);
    }

    /// <summary>
    /// Reports a failed or empty definition through the client's _displayConnectionStatus.
    /// definer_DefinitionCompleted uses it before returning without closing the dialog.
    /// </summary>
    private CallbackResult DisplayConnectionStatusError(string errorLabelText)
    {
        errorLabelText = Utility.MakeStringJavascriptSafe(errorLabelText);
        return CallbackResult.CreateJavaScript(string.Format("$find('{0}')._displayConnectionStatus('{1}');", ClientID, errorLabelText));
    }
    /// <summary>
    /// Adds a newly defined data source to both trees, or, when a node with the same text already
    /// exists, reuses that node's index. It then sends the data source's listing, preview and
    /// history entry.
    /// </summary>
    private CallbackResultCollection AddNewDataSourceWithResourceItems(TreeViewPlusNode dsNode)
    {
        CallbackResultCollection resultCollection = new CallbackResultCollection();
        DataSourceInfo dsInfo = dsNode.Data as DataSourceInfo;
        if (dsInfo != null)
        {
            bool deleteNode = false;
            int matchingIndex = -1;
            TreeViewPlusNode textMatchingNode = null;
            // matchingIndex counts every node visited, so after the break it holds the matching
            // node's index. A match is kept as a separate entry when the existing text contains
            // either WMS end point setting, or when the new definition is an arcgisonline.com URL.
            foreach (TreeViewPlusNode current in internalTree.Nodes)
            {
                matchingIndex++;
                if (current.Text.CompareTo(dsNode.Text) == 0)
                {
                    deleteNode = true;
                    textMatchingNode = current;

                    bool isAGSOnlineUrl = (dsInfo.DataSourceDefinition != null && Regex.IsMatch(dsInfo.DataSourceDefinition, IsAGSOnlineUrlRegexTest));

                    if (current.Text.IndexOf(AppSettings.OGC_WMS_EndPoint1) > -1
                        || current.Text.IndexOf(AppSettings.OGC_WMS_EndPoint2) > -1 || isAGSOnlineUrl)
                    {
                        deleteNode = false;
                    }

                    if (deleteNode)
                    {
                        break;
                    }
                }
            }

            // Explorer data source nodes lose any folder children before the new listing is shown.
            foreach (TreeViewPlusNode n in explorer.Nodes)
                n.Nodes.Clear();

            // With three data sources and a merge at position 1, the value is "1". Without a merge
            // the new node gets "3", the next free position in both trees.
            string indexOfNode = deleteNode ? matchingIndex.ToString() : explorer.Nodes.Count.ToString();
            if (!deleteNode)
            {
                if (onDataSourceAdd != null)
                    onDataSourceAdd(this, dsInfo);
                // The node is appended to internalTree, and a copy holding only its text, icon and
                // index goes into the explorer. DataSourceAdd handlers have already run.
                internalTree.Nodes.Add(dsNode);
                textMatchingNode = internalTree.Nodes[internalTree.Nodes.Count - 1];
                TreeViewPlusNode dsTree = new TreeViewPlusNode(dsNode.Text);
                dsTree.Value = indexOfNode;
                dsTree.ShowClearButton = dsTree.ShowCheckBox = false;
                dsTree.LegendExpandedImage = dsTree.LegendCollapsedImage = Page.ResolveClientUrl(@"~/Framework/images/ServicesBrowser/dataSource.gif");
                dsTree.ClickBehavior = TreeViewPlusNodeClickBehavior.Select;
                explorer.Nodes.Add(dsTree);

                explorer.Refresh();
                resultCollection.CopyFrom(explorer.CallbackResults);
            }

            if (textMatchingNode != null)
            {
                textMatchingNode.Nodes.Clear();
                foreach (TreeViewPlusNode origResource in dsNode.Nodes)
                {
                    textMatchingNode.Nodes.Add(origResource);
                }
            }

            // Sends the data source's listing, preview and history entry. The explorer results
            // were already added above, so the sync results are not added again.
            resultCollection.CopyFrom(GetCallbackResultsForItem(ServicesBrowserItemType.DataSource, indexOfNode, contentsDiv.ClientID, dsNode.Text, true, false, true));
        }
        return resultCollection;
    }
    /// <summary>
    /// Closes the definer dialog by adding a script to the definer's own callback results. A sender
    /// that is not a DataSourceDefinerWeb is ignored.
    /// </summary>
    protected void definer_DefinitionCanceled(object sender, EventArgs args)
    {
        DataSourceDefinerWeb dsd = sender as DataSourceDefinerWeb;
        if (dsd != null)
        {
            dsd.CallbackResults.Add(CallbackResult.CreateJavaScript(string.Format("$find('{0}')._closeDataSourceDefinerDialogWindow();", ClientID)));
        }
    }
    /// <summary>
    /// Asks the finished definer for its resource tree. An error or an empty tree is reported
    /// through DisplayConnectionStatusError and the dialog stays open. Otherwise the node is named,
    /// filtered and added, and the dialog closes.
    /// </summary>
    protected void definer_DefinitionCompleted(object sender, EventArgs args)
    {
        DataSourceDefinerWeb dsd = sender as DataSourceDefinerWeb;
        dsd.UseDefaultWebResources = false;
        dsd.WebResourceLocation = "./";
        dsd.ResourceTypes = ResourceTypes;

        string error;
        DataSourceInfoTree infoTree = dsd.GetDataSourceInfo(true, out error);

        if (!string.IsNullOrEmpty(error))
        {
            // The error is prefixed with the localized Error text.
            error = string.Format("{0} {1}", Resources.ManagerResources.Error, error);
            dsd.CallbackResults.Add(DisplayConnectionStatusError(error));
            return;
        }
        if (infoTree == null || infoTree.Nodes.Count < 1)
        {
            error = Resources.ManagerResources.ErrNoResourcesAvailable;
            dsd.CallbackResults.Add(DisplayConnectionStatusError(error));
            return;
        }
        WebResourceLocation loc = new WebResourceLocation(Page);
        loc.UseEmbeddedResources = true;
        TreeViewPlusNode node = DataSourceDiscovery.ToTreeViewPlusNode(infoTree, loc);
        // set the first node to the text of the datasource
        string tooltip = string.Empty;
        node.Text = FormatDisplayTextForDataSourceNode(node.Data as DataSourceInfo, node.Text, out tooltip);
        node.ToolTip = tooltip;
        node.LegendCollapsedImage                       = node.LegendExpandedImage                      = Page.ResolveClientUrl(@"~/Framework/images/ServicesBrowser/dataSource.gif");
        // Filter handlers here receive the sender cast to CompositeControl instead of this
        // control.
        if (onFilterServices != null)
            onFilterServices(sender as CompositeControl, ref node);
        // Both the listing results and the close script go into the definer's callback results, so
        // they return together in that callback's response.
        dsd.CallbackResults.CopyFrom(AddNewDataSourceWithResourceItems(node));
        dsd.CallbackResults.Add(CallbackResult.CreateJavaScript(string.Format("$find('{0}')._closeDataSourceDefinerDialogWindow();", ClientID)));
    }

    protected void explorer_NodeSelected(object sender, TreeViewPlusNodeEventArgs args)
    {
        // Nodes at a depth above 1 are treated as folders and all others as data sources. The
        // node's Value is already the index path that the lookups expect.
        TreeViewPlusNode node = args.Node;
        TreeViewPlus tree = sender as TreeViewPlus;
        string nodeValue = node.Value;
        ServicesBrowserItemType itemType = ServicesBrowserItemType.DataSource;
        if (node.Depth > 1)
        {
            itemType = ServicesBrowserItemType.Folder;
        }
        explorer.CallbackResults.CopyFrom(
            GetCallbackResultsForItem(itemType, nodeValue, contentsDiv.ClientID, node.Text, true, false, true));
    }
    #endregion
    /// <summary>
    /// Script for a double-click on a resource node; it is passed to FilterNodeByResourceType.
    /// </summary>
    private string DoubleClickJavascript
    {
        get { return string.Format("$find('{0}')._onResourceNodeDoubleClick();", ClientID); }
    }

    #region Private Methods

    /// <summary>
    /// Builds the $create call that attaches the client ESRI.ADF.UI.ServicesBrowser type to this
    /// div. It passes the callback function, the client IDs of the child controls, and the
    /// localized messages. Braces are doubled because the text goes through AppendFormat.
    /// </summary>
    private string GetExtenderScript()
    {
        StringBuilder sb = new StringBuilder();
        sb.AppendFormat("$create(ESRI.ADF.UI.ServicesBrowser,{{\"callbackFunctionString\":\"{1}\",\"ids\":{2},\"confirmDeleteHostMsg\":\"{3}\",\"msgErrorConnecting\":\"{4}\",\"msgRefreshing\":\"{5}\",\"showDetailsMsg\":\"{6}\",\"hideDetailsMsg\":\"{7}\"}}, null, null, $get('{0}'));",
            ClientID,
            CallbackFunctionString,
            ControlsToClientID_JSON(),
            Resources.ManagerResources.ConfirmRemoveHost,
            Resources.ManagerResources.ErrConnectingToServer,
            Resources.ManagerResources.RetrievingDetails,
            Resources.ManagerResources.ShowDetails,
            Resources.ManagerResources.HideDetails);
        return sb.ToString();
    }

    /// <summary>
    /// Walks up the parents of a node until one holds a DataSourceInfo, and returns null after
    /// passing the top without finding one.
    /// </summary>
    private DataSourceInfo getDataSourceInfo(TreeViewPlusNode resourceNode)
    {
        TreeViewPlusNode parent = resourceNode.Parent as TreeViewPlusNode;
        if (parent != null)
        {
            if (parent.Data is DataSourceInfo)
                return parent.Data as DataSourceInfo;
            return getDataSourceInfo(parent);
        }
        return null;
    }

    /// <summary>
    /// Checks whether the resource type is one of the allowed resource types
    /// </summary>
    /// <param name="allowedResourceTypes"></param>
    /// <param name="rInfo"></param>
    private static bool IsAllowedResourceType(ResourceType[] allowedResourceTypes, ResourceType rInfo)
    {
        foreach (ResourceType current in allowedResourceTypes)
            if (current == rInfo)
                return true;
        return false;
    }

    /// <summary>
    /// Finds the configuration of a discoverable data source type
    /// </summary>
    /// <returns></returns>
    private TypeConfig getTypeConfig(string type)
    {
        Dictionary<string, TypeConfig> dict =
            DataSourceDiscovery.GetDiscoverableDataSourceTypes(DataSourceDiscoveryTarget.All.ToString());
        foreach (KeyValuePair<string, TypeConfig> pair in dict)
        {
            if (pair.Key == type)
                return pair.Value;
        }
        return null;
    }

    /// <param name="assemblyName"></param>
    /// <param name="type"></param>
    /// <returns></returns>
    private static object GetInstanceOfType(string assemblyName, string type)
    {
        object obj = null;
        try
        {
            Assembly assembly = Assembly.LoadWithPartialName(assemblyName);
            obj = assembly.CreateInstance(type);
            if (obj == null)
            {
                Type _type = assembly.GetType(type);
                if (_type != null)
                    obj = _type.Assembly.CreateInstance(_type.FullName);
            }
        }
        catch (Exception)
        {
        }
        return obj;
    }

    /// <param name="root"></param>
    /// <param name="allowedResourceTypes"></param>
    /// <param name="dblClickJS"></param>
    private bool FilterNodeByResourceType(ref TreeViewPlusNode root, ResourceType[] allowedResourceTypes, string dblClickJS)
    {
        if (root != null && root.Nodes != null && root.Nodes.Count > 0)
        {
            int index = 0;
            // index advances only when the child at that position stayed. After a removal, the
            // next child has moved into the same slot and is examined without advancing.
            while (index < root.Nodes.Count)
            {
                TreeViewPlusNode node = root.Nodes[index];
                if (node != null)
                {
                    if (FilterNodeByResourceType(ref node, allowedResourceTypes, DoubleClickJavascript))
                        continue;
                    else
                        index++;
                }
                // A folder whose only child was a disallowed resource becomes empty, is removed
                // from its own parent, and returns true so that parent re-reads the same index.
                if (root.Nodes.Count == 0)
                {
                    if (root.Parent != null)
                    {
                        root.Parent.Nodes.Remove(root);
                        return true; // we removed root from it's parent because it had no nodes left
                    }
                }
            }
        }
        else
        {
            ResourceInfo rInfo = root.Data as ResourceInfo;
            if (rInfo != null)
            {
                if (!IsAllowedResourceType(allowedResourceTypes, rInfo.Type))
                {
                    root.Parent.Nodes.Remove(root);
                    return true;
                }
                else
                {
                    if (!string.IsNullOrEmpty(dblClickJS))
                        root.TextCellAttributes["ondblclick"] = dblClickJS;
                }
            }
        }
        return false;
    }

    /// <summary>
    /// Turns one level of tree nodes into browser items, numbering them by position. Data source
    /// nodes get the bare index as their value and everything else gets "prefix/index", so prefix
    /// "0/3" and the second node give "0/3/1".
    /// </summary>
    private static List<ServicesBrowserItem> TreeNodeCollectionToBrowserItems(TreeViewPlusNodeCollection nodes, string itemValuePrefix)
    {
        List<ServicesBrowserItem> browserItems = new List<ServicesBrowserItem>();
        if (nodes != null)
        {
            int index = 0;
            foreach (TreeViewPlusNode node in nodes)
            {
                string nodeValue = string.Empty;
                ServicesBrowserItemType itemType = ServicesBrowserItemType.Folder;
                bool isNotSelectable = false;
                string type = string.Empty;
                string itemToolTip = string.Empty;
                if (node.Data is DataSourceInfo)
                {
                    itemType = ServicesBrowserItemType.DataSource;
                    nodeValue = string.Format("{0}", index);
                    DataSourceInfo dsi = node.Data as DataSourceInfo;
                    type = dsi.DataSourceType;
                    // WMS and ArcGIS Online data sources use their definition as the tooltip.
                    // MicrosoftVirtualEarth ones show MicrosoftBingMaps as type and tooltip, and
                    // the node's text is rewritten in place.
                    if ((string.Compare(dsi.DataSourceType, AppSettings.OGC_WMS_EndPoint1, true) == 0)
                        || (string.Compare(dsi.DataSourceType, AppSettings.OGC_WMS_EndPoint2, true) == 0)
                        || ((dsi.DataSourceDefinition != null) && (string.Compare(dsi.DataSourceDefinition,AppSettings.ArcGISOnline_EndPoint) == 0))
                    )
                    {
                        itemToolTip = dsi.DataSourceDefinition;
                    }
                    else if (dsi.DataSourceType == MicrosoftVirtualEarth)
                    {
                        itemToolTip = type = MicrosoftBingMaps;
                        if (node.Text.Contains(MicrosoftVirtualEarth))
                            node.Text = node.Text.Replace(MicrosoftVirtualEarth, MicrosoftBingMaps);
                    }
                }
                else if (node.Data is ResourceInfo)
                {
                    isNotSelectable = true;
                    ResourceInfo ri = node.Data as ResourceInfo;
                    if (ri.Type == ResourceType.MapServer)
                    {
                        // Map services whose definition is recognised as an image resource get the
                        // image map type and icon.
                        if (ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.ImageResourceBase.IsImageResourceDefinition(ri.ResourceDefinition))
                        {
                            itemType = ServicesBrowserItemType.ImageMapResource;
                            type = Resources.ManagerResources.ImageMapResource;
                        }
                        else
                        {
                            itemType = ServicesBrowserItemType.MapResource;
                            type = Resources.ManagerResources.MapService;
                        }
                    }
                    else if (ri.Type == ResourceType.GeocodeServer)
                    {
                        itemType = ServicesBrowserItemType.GeocodeResource;
                        type = Resources.ManagerResources.GeocodeService;
                    }
                    else if (ri.Type == ResourceType.GeoprocessingServer)
                    {
                        itemType = ServicesBrowserItemType.GeoprocessingResource;
                        type = Resources.ManagerResources.GeoprocessingService;
                    }
                    nodeValue = string.Format("{0}/{1}", itemValuePrefix, index);
                }
                else
                {
                    // Nodes holding neither a DataSourceInfo nor a ResourceInfo are listed as
                    // folders.
                    itemType = ServicesBrowserItemType.Folder;
                    nodeValue = string.Format("{0}/{1}", itemValuePrefix, index);
                    type = Resources.ManagerResources.Folder;
                }
                ServicesBrowserItem item = new ServicesBrowserItem(itemType, node.Text, nodeValue, isNotSelectable, type);
                if (!string.IsNullOrEmpty(itemToolTip))
                    item.ToolTip = itemToolTip;
                browserItems.Add(item);
                index++;
            }
        }
        return browserItems;
    }

    /// <summary>
    /// Clears both trees and refills them from the list, returning one browser item per accepted
    /// data source. Only accepted entries get an index: with A rejected and then B and C accepted,
    /// B gets "0" and C gets "1".
    /// </summary>
    private List<ServicesBrowserItem> PopulateDataSources(DataSourceInfoCollection dataSources)
    {
        explorer.Nodes.Clear();
        internalTree.Nodes.Clear();

        List<ServicesBrowserItem> browserItems = new List<ServicesBrowserItem>();
        if (dataSources != null)
        {
            int i = 0;
            foreach (DataSourceInfo dsInfo in dataSources)
            {
                string host = string.Empty;
                // The host shown is the definition, except for WMS types, which get none, and
                // MicrosoftVirtualEarth, which shows MicrosoftBingMaps.
                if (String.Compare(dsInfo.DataSourceType, AppSettings.OGC_WMS_EndPoint1) != 0
                    && String.Compare(dsInfo.DataSourceType, AppSettings.OGC_WMS_EndPoint2) != 0)
                {
                    host = dsInfo.DataSourceDefinition;
                }
                if (String.Compare(dsInfo.DataSourceType, MicrosoftVirtualEarth) == 0)
                {
                    host = MicrosoftBingMaps;
                }

                #region Create a hyperlink for the explorer
                TreeViewPlusNode node = DataSourceDiscovery.CreateNewDataSourceNode(dsInfo, host);
                string tooltip = string.Empty;
                node.Text = FormatDisplayTextForDataSourceNode(dsInfo, node.Text, out tooltip);
                node.ToolTip = tooltip;

                bool allowedDS = true;

                // WMS is recognised by the OGC_WMS resource text in the formatted node text, which
                // FormatDisplayTextForDataSourceNode sets for WMS types. ArcGIS Server is
                // recognised by its type prefix.
                bool isWMS = (node.Text.IndexOf(Resources.ManagerResources.OGC_WMS, StringComparison.InvariantCultureIgnoreCase) > -1);
                bool isAGS = dsInfo.DataSourceType.StartsWith("ArcGIS Server", StringComparison.InvariantCultureIgnoreCase);

                if (isWMS)
                {
                    allowedDS = this.Include_OGC_WMS_DataSources;
                }
                else if (isAGS)
                {
                    if (ArcGISServerInternetOnly)
                        allowedDS = (!dsInfo.DataSourceType.StartsWith("ArcGIS Server Local"));
                    else
                        allowedDS = true;
                }
                // Generic checks for third party datasources
                else if (!isAGS)
                {
                    // A data source that is neither WMS nor ArcGIS Server is shown only when
                    // ArcGISServerOnly is false.
                    allowedDS = !ArcGISServerOnly;
                }

                if (allowedDS)
                {
                    node.AlwaysShowExpandCollapseButton = false;
                    node.Expanded = false;
                    node.LegendCollapsedImage = node.LegendExpandedImage = Page.ResolveClientUrl(@"~/Framework/images/ServicesBrowser/dataSource.gif");
                    node.Value = i.ToString();
                    explorer.Nodes.Add(node);
                    // internalTree gets a separate node with the same Data and Value, so resources
                    // can be attached under it while the explorer node stays childless.
                    TreeViewPlusNode dataSourceCopy = new TreeViewPlusNode(node.Text);
                    dataSourceCopy.ShowClearButton = dataSourceCopy.ShowCheckBox = false;
                    dataSourceCopy.Data = node.Data;
                    dataSourceCopy.Value = node.Value;
                    internalTree.Nodes.Add(dataSourceCopy);
                    ServicesBrowserItem item = new ServicesBrowserItem(ServicesBrowserItemType.DataSource, node.Text, i.ToString(), false, dsInfo.DataSourceType);
                    tooltip = string.Empty;
                    item.DisplayName = node.Text;
                    item.ToolTip = node.ToolTip;
                    if (dsInfo.DataSourceType == MicrosoftVirtualEarth)
                    {
                        item.DisplayType = MicrosoftBingMaps;
                    }
                    browserItems.Add(item);
                    // i counts accepted data sources only, which keeps the explorer, internalTree
                    // and the item values aligned.
                    i++;

                }
                #endregion
            }
        }
        return browserItems;
    }

    /// <summary>
    /// Wraps the $create script in Sys.Application.add_init so it runs when the client application
    /// initializes. It registers through ScriptManager outside async postbacks and through
    /// ClientScript otherwise, under the key ID + "_startup".
    /// </summary>
    private void RegisterScriptControl()
    {
        StringBuilder sb = new StringBuilder();
        sb.AppendLine("Sys.Application.add_init(function() {");
        sb.AppendLine(GetExtenderScript());
        sb.AppendLine("});");
        if (ScriptManager.GetCurrent(Page) != null && !ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            // Register control with script manager
            ScriptManager.RegisterStartupScript(this, GetType(), ID + "_startup", sb.ToString(), true);
        }
        else
        {
            // Register control with script manager
            Page.ClientScript.RegisterStartupScript(GetType(), ID + "_startup", sb.ToString(), true);
        }
    }

    /// <summary>
    /// Collects the child controls the client script works with and turns them into the ids JSON
    /// object for $create. It runs from OnPreRender, after the child controls exist.
    /// </summary>
    private string ControlsToClientID_JSON()
    {
        List<Control> controlList = new List<Control>();
        controlList.Add(okButton);
        controlList.Add(cancelButton);
        controlList.Add(backNav);
        controlList.Add(forwardNav);
        controlList.Add(upNav);
        controlList.Add(refreshNav);
        controlList.Add(homeNav);
        controlList.Add(addressBar);
        controlList.Add(dropDownDiv);
        controlList.Add(progressImage);
        controlList.Add(explorer);
        controlList.Add(explorerTreePanel);
        controlList.Add(contentsDiv);
        controlList.Add(addServerButton);
        controlList.Add(removeServerButton);
        controlList.Add(dataSourceTypes);
        controlList.Add(lblDSDErrorMessage);
        controlList.Add(AddDataSourcePanel);
        controlList.Add(showHidePreview);
        controlList.Add(previewSection);
        controlList.Add(statusLabel);
        controlList.Add(lblMessage);
        return Utility.GetWebControlsClientIDs_JSON(controlList);
    }  
    #endregion

    #region Protected Methods
    /// <summary>
    /// Generates the preview html for a folder, showing its name, type and the details
    /// of the data source it belongs to.
    /// </summary>
    /// <param name="dsInfo"></param>
    /// <param name="folderNameText"></param>
    /// <returns></returns>
    private string FormatFolderInfoAsHtml(DataSourceInfo dsInfo, string folderNameText)
    {
        StringBuilder html = new StringBuilder();

        html.Append("<table cellpadding='5' cellspacing='5'><tbody>");
        html.AppendFormat("<tr><td><div style=\"height:60px;width:60px;border:'1px solid silver';text-align: center\"><table><tbody><tr valign='center' align='middle'><td><img src=\"{0}\" /></td></tr></tbody></table></div></td><td valign=\"top\"><table><tbody>",
            Page.ResolveClientUrl(@"~/Framework/images/ServicesBrowser/folder-closed_16x16.gif"));
        html.AppendFormat("<tr><td><strong>{0}</strong></td><td><span style='word-wrap:break-word;'>{1}</span></td></tr>", Resources.ManagerResources.NamePrompt, HttpUtility.HtmlEncode(folderNameText));
        html.AppendFormat("<tr><td><strong>{0}</strong></td><td><span style='word-wrap:break-word;'>{1}</span></td></tr>", Resources.ManagerResources.DataSourceType, Resources.ManagerResources.FolderType);
        if (dsInfo != null)
        {
            if (!string.IsNullOrEmpty(dsInfo.DataSourceDefinition))
                html.AppendFormat("<tr><td><strong>{0}</strong></td><td><span style='word-wrap:break-wrap'>{1}</span></td></tr>", Resources.ManagerResources.GISServerPrompt, HttpUtility.HtmlEncode(dsInfo.DataSourceDefinition));
            if (dsInfo.Identity != null && !string.IsNullOrEmpty(dsInfo.Identity.UserName))
            {
                string userName = dsInfo.Identity.UserName;
                if (!string.IsNullOrEmpty(dsInfo.Identity.Domain))
                    userName = string.Format("{0}\\{1}", dsInfo.Identity.Domain, userName);
                html.AppendFormat("<tr><td><strong>{0}</strong></td><td>{1}</td></tr>", Resources.ManagerResources.DataSourceIdentity, HttpUtility.HtmlEncode(userName));
            }
        }
        else
        {
            html.AppendFormat("<tr><td>{0}</td></tr>", Resources.ManagerResources.UnableToRetrieveDataSourceDetails);
        }
        html.Append("</td></tr></tbody></table>");

        html.Append("</tbody></table>");

        return html.ToString();
    }

    /// <summary>
    /// Drops the last path part: "0/3/1" gives "0/3", and a value without "/" comes back unchanged.
    /// itemType is not used.
    /// </summary>
    private static string GetParentItemValue(ServicesBrowserItemType itemType, string itemValue)
    {
        int index = itemValue.LastIndexOf("/");
        if (index > -1)
        {
            return itemValue.Substring(0, index);
        }
        else
        {
            return itemValue;
        }
    }

    /// <summary>
    /// Data sources go up to Root and folders to their data source. Resources go by depth: two
    /// parts such as "0/2" go to DataSource, three parts such as "0/3/1" go to Folder.
    /// </summary>
    private static ServicesBrowserItemType GetParentItemType(ServicesBrowserItemType itemType, string itemValue)
    {
        if (itemType == ServicesBrowserItemType.DataSource)
        {
            return ServicesBrowserItemType.Root;
        }
        else if (itemType == ServicesBrowserItemType.Folder)
        {
            return ServicesBrowserItemType.DataSource;
        }
        else
        {
            string[] components = itemValue.Split('/');
            if (components.Length < 3)
            {
                return ServicesBrowserItemType.DataSource;
            }
            else
            {
                return ServicesBrowserItemType.Folder;
            }
        }
    }

    /// <summary>
    /// Centred message that fills the preview panel.
    /// </summary>
    private static string GetNoPreviewAvailableHtml()
    {
        return String.Format("<table width=\"100%\" height=\"100%\"><tbody><tr align=\"center\"><td valign=\"middle\"><strong>{0}</strong></td></tr></tbody></table>", Resources.ManagerResources.NoPreviewAvailable);
    }

    /// <summary>
    /// Wraps the rows in a table with ID "&lt;clientID&gt;_contentTable" that blocks text
    /// selection. A null or empty list gives a single no-items row.
    /// </summary>
    private static string BrowserItemListToHtml(List<ServicesBrowserItem> items, string clientID)
    {
        StringBuilder htmlText = new StringBuilder();
        htmlText.AppendFormat("<table id=\"{0}_contentTable\" width=\"95%\" cellpadding=\"0\" cellspacing=\"0\" onselectstart=\"return false;\" style=\"-moz-user-select:none;\"><tbody>", clientID);
        if (items != null && items.Count > 0)
        {
            int itemIndex = 0;
            foreach (ServicesBrowserItem item in items)
            {
                htmlText.Append(BrowserItemAsTableRow(item, itemIndex++, clientID));
            }
        }
        else
        {
            htmlText.AppendFormat("<tr><td>{0}</td></tr>", Resources.ManagerResources.NoItemsFound);
        }
        htmlText.Append("</tbody></table>");
        return htmlText.ToString();
    }

    private static string BrowserItemAsTableRow(ServicesBrowserItem item, int itemIndex, string clientID)
    {
        // Sets the item's click scripts and icon, then renders a row. The row's div carries
        // itemValue, itemType, itemSelectable and itemDisplayName attributes, the same names the
        // callback arguments use.
        item.OnClickJavascript = string.Format("$find('{0}')._onBrowserItemSingleClick(this)", clientID);
        item.OnDblClickJavascript = string.Format("$find('{0}')._onBrowserItemDoubleClick(this)", clientID);
        item.DisplayImageUrl = GetDisplayImageUrlForBrowserItemType(item.BrowserItemType);
        string itemText = item.DisplayName;
        // Names over 47 characters are cut to 47 plus "...", so a 60-character name shows 50
        // characters. The full name stays in the itemDisplayName attribute.
        if (itemText.Length > 47)
        {
            itemText = itemText.Substring(0, 47) + "...";
        }
        string mouseOverScript = "if(this.className!='selectedItem')this.style.backgroundColor='LightGrey';";
        string mouseOutScript = "if(this.className!='selectedItem')this.style.backgroundColor='';";
        string tableRowText =
            "<tr><td style=\"width:17px\"><img src=\"{11}\" /></td><td style=\"width:56%\"><div id=\"{0}_item_{1}\" itemValue=\"{2}\" itemType=\"{3}\" itemSelectable=\"{4}\" itemDisplayName=\"{5}\" onclick=\"{6}\" ondblclick=\"{7}\" title=\"{8}\" onmouseover=\"{9}\" onmouseout=\"{10}\" style=\"cursor: pointer;padding:3px;\">{12}</div></td><td><div style=\"padding:3px\">{13}</div></td></tr>";

        // Text values are HTML-encoded. The scripts, the item type and the image URL are built by
        // this class and inserted as they are.
        return string.Format(tableRowText,
                                clientID,
                                itemIndex,
                                HttpUtility.HtmlEncode(item.ItemValue),
                                item.BrowserItemType,
                                Convert.ToString(item.IsItemSelectable).ToLower(),
                                HttpUtility.HtmlEncode(item.DisplayName),
                                item.OnClickJavascript,
                                item.OnDblClickJavascript,
                                HttpUtility.HtmlEncode(item.ToolTip),
                                mouseOverScript,
                                mouseOutScript,
                                item.DisplayImageUrl,
                                HttpUtility.HtmlEncode(itemText),
                                HttpUtility.HtmlEncode(item.DisplayType));
    }

    /// <summary>
    /// Maps an item type to its icon. Data sources and folders use the services browser images and
    /// resources use the service type images. Root and any other type fall back to the map service
    /// icon.
    /// </summary>
    protected static string GetDisplayImageUrlForBrowserItemType(ServicesBrowserItemType itemType)
    {
        string imageDirectory = VirtualPathUtility.ToAbsolute("~/Framework/images/ServicesBrowser");
        string serviceTypesImageDir = VirtualPathUtility.ToAbsolute("~/Framework/images/ServiceTypes");
        switch (itemType)
        {
            case ServicesBrowserItemType.DataSource:
                return string.Format("{0}/dataSource.gif", imageDirectory);
            case ServicesBrowserItemType.Folder:
                return string.Format("{0}/folder-closed_16x16.gif", imageDirectory);
            case ServicesBrowserItemType.MapResource:
                return string.Format("{0}/MapServer.gif", serviceTypesImageDir);
            case ServicesBrowserItemType.GeocodeResource:
                return string.Format("{0}/GeocodeServer.gif", serviceTypesImageDir);
            case ServicesBrowserItemType.GeoprocessingResource:
                return string.Format("{0}/GPServer.gif", serviceTypesImageDir);
            case ServicesBrowserItemType.ImageMapResource:
                return string.Format("{0}/ImageMapResource.gif", serviceTypesImageDir);
            default:
                return string.Format("{0}/MapServer.gif", serviceTypesImageDir);
        }
    }

    private static string FormatDisplayTextForDataSourceNode(DataSourceInfo dsi, string nodeText, out string toolTip)
    {
        string userName = string.Empty;
        string text = nodeText;
        toolTip = string.Empty;
        if (dsi != null)
        {
            if (string.Compare(dsi.DataSourceType, AppSettings.OGC_WMS_EndPoint1, true) == 0 ||
                string.Compare(dsi.DataSourceType, AppSettings.OGC_WMS_EndPoint2, true) == 0)
            {
                text = Resources.ManagerResources.OGC_WMS;
                toolTip = dsi.DataSourceDefinition;
            }
            else
            {
                if (dsi.Identity != null && !string.IsNullOrEmpty(dsi.Identity.UserName))
                {
                    if (!string.IsNullOrEmpty(dsi.Identity.Domain))
                        userName = string.Format("{0}\\{1}", dsi.Identity.Domain, dsi.Identity.UserName);
                    else
                        userName = dsi.Identity.UserName;
                }

                // Tests the incoming text for both "(" and ")". The result is used below only when
                // the definition equals the ArcGIS Online end point, to decide whether the user
                // name is appended.
                bool isDSFromArcGISOnline = (nodeText.IndexOf('(') > -1) && (nodeText.IndexOf(')') > -1);

                string host = MicrosoftVirtualEarth.Equals(dsi.DataSourceDefinition) ? MicrosoftBingMaps : dsi.DataSourceDefinition;
                toolTip = host;
                if (string.Compare(dsi.DataSourceType, MicrosoftVirtualEarth) == 0)
                {
                    host = toolTip = MicrosoftBingMaps;
                }
                // An empty definition falls back to the data source type as the host.
                if (string.IsNullOrEmpty(host))
                {
                    host = dsi.DataSourceType;
                }
                if (!string.IsNullOrEmpty(userName))
                {
                    text = string.Format("{0} ({1})", host, userName);
                }
                else
                {
                    text = host;
                }
                // The tooltip chosen above is replaced with the final text, so outside the ArcGIS
                // Online case the text and tooltip are the same.
                toolTip = text;               
                
                bool isAGSOnline = false;

                if (dsi.DataSourceDefinition != null)
                    isAGSOnline = (string.Compare(dsi.DataSourceDefinition, AppSettings.ArcGISOnline_EndPoint)==0);
                
                // The ArcGIS Online end point is shown by its localized name. The user name is
                // appended only when the incoming text had parentheses.
                if (isAGSOnline)
                {
                    if (isDSFromArcGISOnline)
                    {
                        text = string.Format("{0} ({1})", Resources.ManagerResources.ArcGISOnline, userName);
                        toolTip = string.Format("{0} ({1})", dsi.DataSourceDefinition, userName);
                    }
                    else
                    {
                        text = Resources.ManagerResources.ArcGISOnline;
                        toolTip = dsi.DataSourceDefinition;
                    }
                }
            }
        }
        else
        {
            toolTip = text = nodeText;
        }
        return text;
    }
    #endregion

    #region Creation Methods to Abstract out visual structures
    /// <summary>
    /// Generates the address bar where the server is displayed (Catalog as default) when navigating from the initial location.
    /// 
    /// </summary>
    /// <param name="itemType"></param>
    /// <param name="itemValue"></param>
    /// <returns></returns>
    private string GetAddressBarHtml(ServicesBrowserItemType itemType, string itemValue)
    {
        // Chooses the address bar content: the catalog for Root, the data source for data sources
        // and for map, geocode and geoprocessing resources, and the folder name for folders.
        // Indices that find no node give an empty bar.
        switch (itemType)
        {
            case ServicesBrowserItemType.Root:
                return FormatAddressBarHtmlForCatalog();
            case ServicesBrowserItemType.DataSource:
                TreeViewPlusNode dataSourceNode = GetTreeViewPlusNodeForDataSource(Convert.ToInt32(itemValue));
                if (dataSourceNode != null)
                {
                    DataSourceInfo dsInfo = dataSourceNode.Data as DataSourceInfo;
                    return FormatAddressBarHtmlForDataSource(dsInfo);
                }
                return string.Empty;
            case ServicesBrowserItemType.Folder:
                string[] valueParts = itemValue.Split('/');
                if (valueParts.Length > 1)
                {
                    int dsIndex = Convert.ToInt32(valueParts[0]);
                    int folderIndex = Convert.ToInt32(valueParts[1]);
                    TreeViewPlusNode folderNode = GetTreeViewPlusNodeForFolder(dsIndex, folderIndex);
                    if (folderNode != null)
                        return FormatAddressBarHtmlForFolderInDataSource(folderNode.Text);
                }
                return string.Empty;
            case ServicesBrowserItemType.MapResource:
            case ServicesBrowserItemType.GeocodeResource:
            case ServicesBrowserItemType.GeoprocessingResource:
                string[] nodeValues = itemValue.Split('/');
                if (nodeValues.Length > 1)
                {
                    TreeViewPlusNode root = GetTreeViewPlusNodeForDataSource(Convert.ToInt32(nodeValues[0]));
                    if (root != null)
                    {
                        DataSourceInfo dsInfo = root.Data as DataSourceInfo;
                        return FormatAddressBarHtmlForDataSource(dsInfo);
                    }
                }
                return string.Empty;
            default:
                break;
        }
        return string.Empty;
    }


    /// <summary>
    /// Generates the formatted addres bar html for the particular item.
    /// This code needs to be separated out so that when reuqesting down the level from the explorer, a datasource may not
    /// be directly selectable for preview. However, we will need to show the parent data source.
    /// </summary>
    /// <param name="folderText"></param>
    /// <returns></returns>
    private string FormatAddressBarHtmlForFolderInDataSource(string folderText)
    {
        // Shows the HTML-encoded folder text next to a folder icon.
        return String.Format("<table><tbody><tr><td valign=\"top\"><img src=\"{0}\" /></td><td>&nbsp;&nbsp;{1}</td></tr></tbody></table>",
                    Page.ResolveUrl("~/Modules/Applications/images/folder-closed_16x16.gif"), HttpUtility.HtmlEncode(folderText));
    }

    private string FormatAddressBarHtmlForDataSource(DataSourceInfo dsInfo)
    {
        // Shows the definition, or the type when the definition is empty, or MicrosoftBingMaps for
        // that type, cut to 40 characters plus "...". A null DataSourceInfo shows "DataSource".
        string addressPrompt = dsInfo == null ? "DataSource" : dsInfo.DataSourceDefinition;
        if (string.IsNullOrEmpty(addressPrompt))
        {
            addressPrompt = dsInfo.DataSourceType;
        }
        if (dsInfo != null && dsInfo.DataSourceType == MicrosoftVirtualEarth)
        {
            addressPrompt = MicrosoftBingMaps;
        }
        if (addressPrompt.Length > 40)
        {
            addressPrompt = addressPrompt.Substring(0, 40) + "...";
        }
        return String.Format("<table><tbody><tr><td valign=\"top\"><img src=\"{0}\" /></td><td>&nbsp;&nbsp;{1}</td></tr></tbody></table>",
                    Page.ResolveUrl("~/Framework/images/ServicesBrowser/dataSource.gif"), HttpUtility.HtmlEncode(addressPrompt));
    }

    private string FormatAddressBarHtmlForCatalog()
    {
        // Root address: the catalog icon and the localized Catalog text. It is also used to fill
        // the address bar when the toolbar is first built.
        return String.Format("<table><tbody><tr><td valign=\"top\"><img src=\"{0}\" /></td><td>&nbsp;&nbsp;{1}</td></tr></tbody></table>",
                    Page.ResolveUrl("~/Framework/images/ServicesBrowser/catalog.gif"),
                    Resources.ManagerResources.Catalog);
    }
    #endregion
}
