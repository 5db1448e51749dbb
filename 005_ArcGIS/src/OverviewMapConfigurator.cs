/*
 * Builds a settings panel, rendered as a hidden div, where the user picks the overview map's
 * source (a resource from the map or a separate resource), its image format, and whether it is
 * static or interactive. On a full page request, OnPreRender registers a startup script that
 * creates the client component ESRI.ADF.UI.OverviewMapConfigurator. That script passes the
 * component the callback function string, the client IDs of the child controls, and JSON for both
 * the current and a default-constructed overview map. Client callbacks arrive in
 * GetCallbackResult, which reads the EventArg value and raises one of four events. For the load
 * request it also sends back JavaScript that fills the client lists, using the values the host's
 * handler returned. The host must subscribe to these events and set OverviewMap before pre-render
 * for its state to reach the client.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;
using System.Web;
using System.Web.Security;
using System.Web.Services;
using System.Web.Script.Serialization;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using ESRI.ArcGIS.ADF.Web.Geometry;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.UI;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using CompositeControl = ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl;

/// <summary>
/// Configures the overview map
/// </summary>
public class OverviewMapConfigurator  : CompositeControl
{
    #region Child controls declaration

    /// <summary>
    /// Drop-down of resource names for the "resource from map" option; its client ID goes to the
    /// client component, and its entries arrive through the getOverviewMapResources callback.
    /// </summary>
    private DropDownList ovMapResourcesList = null;
    private HtmlGenericControl resourceFromMap = null;
    /// <summary>
    /// Wrapper div for the separate-resource controls, mirroring resourceFromMap for the other
    /// radio choice.
    /// </summary>
    private HtmlGenericControl seperateResource = null;
    /// <summary>
    /// Shares the group name ovMapResourceFrom with rdoUseSeperateResource, so the browser lets
    /// only one of the two be checked.
    /// </summary>
    private RadioButton rdoUseResourceFromMap = null;
    private RadioButton rdoUseSeperateResource = null;
    /// <summary>
    /// Shows the separate resource's name; it is read-only, so the user cannot type into it
    /// directly.
    /// </summary>
    private TextBox txtSeperateResourceName = null;
    private Image imgShowServicesBrowser = null;
    /// <summary>
    /// Lists the names of the WebImageFormat members; the selected name is later parsed as an
    /// ImageFormat in the mapResourceImageTypeChanged callback.
    /// </summary>
    private DropDownList imageFormats = null;

    /// <summary>
    /// Shares the group ovMapMode with rdoInteractiveMode, making static and interactive mutually
    /// exclusive in the browser.
    /// </summary>
    private RadioButton rdoStaticMode = null;
    private RadioButton rdoInteractiveMode = null;

    /// <summary>
    /// Stays null until the host assigns OverviewMap; OverviewMapToJSON then falls back to a new
    /// OverviewMap when serializing.
    /// </summary>
    private OverviewMap _overviewMap = null;

    #endregion

    /// <summary>
    /// Gets or sets the overview map to be managed.
    /// </summary>
    /// <value>The overview map.</value>
    public OverviewMap OverviewMap
    {
        get { return _overviewMap; }
        set { _overviewMap = value; }
    }

    #region Create child controls

    /// <summary>
    /// Execute the UI initialization
    /// </summary>
    protected override void CreateChildControls()
    {
        // Clearing first keeps repeated calls from stacking a second copy of the UI; the child
        // fields are simply reassigned to the new instances.
        Controls.Clear();

        //
        // configuration UI for overview map resource
        //
        HtmlGenericControl container = new HtmlGenericControl("div");
        container.ID = "OverviewMapConfigurator";
        Controls.Add(container);
        // description
        Label lbl = new Label();
        lbl.Text = Resources.ManagerResources.OverviewMapDescription;
        container.Controls.Add(lbl);

        // label "Layers:" for the overview map resource
        HtmlGenericControl ovMapLayerLblPanel = new HtmlGenericControl("div");
        ovMapLayerLblPanel.ID = "OverviewMapLabelPanel";
        ovMapLayerLblPanel.Style[HtmlTextWriterStyle.PaddingTop] = "10px";
        Controls.Add(ovMapLayerLblPanel);
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.LayerPrompt;
        ovMapLayerLblPanel.Controls.Add(lbl);

        // overview map resource UI panel
        HtmlGenericControl ovMapResourcesBorder = new HtmlGenericControl("div");
        ovMapResourcesBorder.ID = "OverviewMapBorder";
        Controls.Add(ovMapResourcesBorder);
        ovMapResourcesBorder.Style[HtmlTextWriterStyle.PaddingLeft] = "18px";
        // main table
        Table ovMapResourcesLayout = new Table();
        ovMapResourcesLayout.ID = "OverviewMapLayout";
        ovMapResourcesBorder.Controls.Add(ovMapResourcesLayout);
        // 1) row: use resource from map
        TableRow ovMapResourcesRow = new TableRow();
        ovMapResourcesRow.Style[HtmlTextWriterStyle.PaddingLeft] = "8px";
        ovMapResourcesLayout.Rows.Add(ovMapResourcesRow);
        // cell for the 1s row
        TableCell ovMapResourcesCell = new TableCell();
        ovMapResourcesCell.Style[HtmlTextWriterStyle.PaddingTop] = "6px";
        ovMapResourcesRow.Cells.Add(ovMapResourcesCell);
        // radiobutton: use resource from map
        rdoUseResourceFromMap = new RadioButton();
        ovMapResourcesCell.Controls.Add(rdoUseResourceFromMap);
        rdoUseResourceFromMap.ID = "rdoUseResourceFromMap";
        rdoUseResourceFromMap.GroupName = "ovMapResourceFrom";
        rdoUseResourceFromMap.Text = Resources.ManagerResources.ResourceFromMap;

        // 2) row: resources to select
        ovMapResourcesRow = new TableRow();
        ovMapResourcesLayout.Rows.Add(ovMapResourcesRow);
        // cell for the 2s row
        ovMapResourcesCell = new TableCell();
        ovMapResourcesRow.Cells.Add(ovMapResourcesCell);

        resourceFromMap = new HtmlGenericControl("div");
        resourceFromMap.ID = "resourceFromMap";
        resourceFromMap.Style[HtmlTextWriterStyle.PaddingLeft] = "28px";
        ovMapResourcesCell.Controls.Add(resourceFromMap);
        Table ovMapResourceFromMapCtrlTable = new Table();
        ovMapResourceFromMapCtrlTable.ID = "OverviewMapResourceFromMapControls";
        // Zero padding and spacing let the nested label and drop-down sit flush inside the
        // indented resourceFromMap div.
        ovMapResourceFromMapCtrlTable.CellPadding = ovMapResourceFromMapCtrlTable.CellSpacing = 0;
        resourceFromMap.Controls.Add(ovMapResourceFromMapCtrlTable);

        TableRow ovMapControlLabelRow = new TableRow();
        ovMapResourceFromMapCtrlTable.Rows.Add(ovMapControlLabelRow);
        TableCell ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        ovMapLabelCell.Style[HtmlTextWriterStyle.PaddingRight] = "4px";
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.LayerPrompt;
        ovMapLabelCell.Controls.Add(lbl);
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        ovMapResourcesList = new DropDownList();
        ovMapResourcesList.ID = "ovMapResourcesList";
        // View state is off for this list, so its entries are not restored from server state on
        // postback; the names are sent to the client by the getOverviewMapResources callback
        // instead.
        ovMapResourcesList.EnableViewState = false;
        ovMapLabelCell.Controls.Add(ovMapResourcesList);

        // 3) row: use seperate resource
        ovMapResourcesRow = new TableRow();
        ovMapResourcesLayout.Rows.Add(ovMapResourcesRow);
        // cell for the 3s row
        ovMapResourcesCell = new TableCell();
        ovMapResourcesRow.Cells.Add(ovMapResourcesCell);
        // radiobutton: use seperate resource
        rdoUseSeperateResource = new RadioButton();
        ovMapResourcesCell.Controls.Add(rdoUseSeperateResource);
        rdoUseSeperateResource.ID = "rdoUseSeperateResource";
        rdoUseSeperateResource.GroupName = "ovMapResourceFrom";
        rdoUseSeperateResource.Text = Resources.ManagerResources.SeperateResource;

        // 4) row: selecting seperate resource
        ovMapResourcesRow = new TableRow();
        ovMapResourcesLayout.Rows.Add(ovMapResourcesRow);
        // cell for the 4s row
        ovMapResourcesCell = new TableCell();
        ovMapResourcesRow.Cells.Add(ovMapResourcesCell);

        seperateResource = new HtmlGenericControl("div");
        seperateResource.ID = "seperateResource";
        seperateResource.Style[HtmlTextWriterStyle.PaddingLeft] = "28px";
        ovMapResourcesCell.Controls.Add(seperateResource);

        Table ovMapResourceSeperateCtrlTable = new Table();
        ovMapResourceSeperateCtrlTable.ID = "OverviewMapSeperateResourceControls";
        ovMapResourceSeperateCtrlTable.CellSpacing = ovMapResourceSeperateCtrlTable.CellPadding = 0;
        seperateResource.Controls.Add(ovMapResourceSeperateCtrlTable);
        // 1) row; label and btn
        ovMapControlLabelRow = new TableRow();
        ovMapResourceSeperateCtrlTable.Rows.Add(ovMapControlLabelRow);
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        ovMapLabelCell.Style[HtmlTextWriterStyle.PaddingRight] = "4px";
        // label 
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.LayerPrompt;
        ovMapLabelCell.Controls.Add(lbl);
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        ovMapLabelCell.HorizontalAlign =HorizontalAlign.Right;
        // textbox for seperate resource
        txtSeperateResourceName = new TextBox();
        txtSeperateResourceName.ID = "txtSeperateResourceName";
        // ASP.NET ignores posted values for a ReadOnly TextBox, so the server-side Text is not
        // updated from the browser for this field.
        txtSeperateResourceName.ReadOnly = true;
        ovMapLabelCell.Controls.Add(txtSeperateResourceName);
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        ovMapLabelCell.HorizontalAlign = HorizontalAlign.Left;
        // browser button
        imgShowServicesBrowser = new Image();
        imgShowServicesBrowser.ID = "imgShowServicesBrowser";
        // The app-relative path is resolved against the application root when rendered, so the
        // icon works from any page depth.
        imgShowServicesBrowser.ImageUrl = "~/Framework/images/imgBrowse.gif";
        ovMapLabelCell.Controls.Add(imgShowServicesBrowser);
        imgShowServicesBrowser.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        imgShowServicesBrowser.Style[HtmlTextWriterStyle.PaddingLeft] = "2px";
        // 2) row: image format
        ovMapControlLabelRow = new TableRow();
        ovMapResourceSeperateCtrlTable.Rows.Add(ovMapControlLabelRow);
        ovMapResourceSeperateCtrlTable.ID = "OverviewMapImageFormats";
        ovMapControlLabelRow.Style[HtmlTextWriterStyle.PaddingTop] = "5px";
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        ovMapLabelCell.Style[HtmlTextWriterStyle.PaddingRight] = "4px";
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.LayerImageFormat;
        ovMapLabelCell.Controls.Add(lbl);
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        imageFormats = new DropDownList();
        imageFormats.ID = "imageFormats";
        // Binding the enum names means each item's text and value are member names such as PNG24,
        // which is the form Enum.Parse expects in the callback.
        imageFormats.DataSource = Enum.GetNames(typeof(WebImageFormat));
        imageFormats.DataBind();
        imageFormats.Width = new Unit(135);
        // Preselects PNG24 so the list has a defined choice before the client component loads the
        // stored format.
        Utility.SelectDropDownListItemByText(imageFormats, WebImageFormat.PNG24.ToString());
        ovMapLabelCell.Controls.Add(imageFormats);
        // empty cell
        ovMapLabelCell = new TableCell();
        ovMapControlLabelRow.Cells.Add(ovMapLabelCell);
        // The non-breaking space keeps the empty third cell from collapsing, so this row lines up
        // with the row above it, which has three cells.
        ovMapLabelCell.Controls.Add(new LiteralControl("&nbsp;"));

        //
        // configuration UI for overview map "mode"
        //
        // label mode
        HtmlGenericControl ovMapModeLblPanel = new HtmlGenericControl("div");
        Controls.Add(ovMapModeLblPanel);
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.ModePrompt;
        ovMapModeLblPanel.Controls.Add(lbl);
        // overview map mode UI panel
        HtmlGenericControl ovMapModePanel = new HtmlGenericControl("div");
        ovMapModePanel.ID = "OverviewMapModePanel";
        Controls.Add(ovMapModePanel);
        ovMapModePanel.Style[HtmlTextWriterStyle.PaddingLeft] = "18px";
        // main table
        Table ovMapModeLayout = new Table();
        ovMapModeLayout.ID = "OverviewMapModeLayout";
        ovMapModePanel.Controls.Add(ovMapModeLayout);
        // 1) row: static mode
        TableRow ovMapModeRow = new TableRow();
        ovMapModeLayout.Rows.Add(ovMapModeRow);
        // cell for the 1s row
        TableCell ovMapModeCell = new TableCell();
        ovMapModeRow.Cells.Add(ovMapModeCell);

        HtmlGenericControl ovMapModeStaticPnl = new HtmlGenericControl("div");
        ovMapModeStaticPnl.ID = "OverviewMapModeStaticPanel";
        ovMapModeCell.Controls.Add(ovMapModeStaticPnl);
        Table ovMapModeStaticLayout = new Table();
        ovMapModeStaticLayout.ID = "OverviewMapModeStaticLayout";
        ovMapModeStaticLayout.CellPadding = ovMapModeStaticLayout.CellSpacing = 0;
        ovMapModeStaticPnl.Controls.Add(ovMapModeStaticLayout);

        ovMapModeRow = new TableRow();
        ovMapModeStaticLayout.Rows.Add(ovMapModeRow);
        ovMapModeCell = new TableCell();
        ovMapModeRow.Cells.Add(ovMapModeCell);
        ovMapModeCell.Style[HtmlTextWriterStyle.PaddingRight] = "4px";
        // Top alignment keeps the radio button level with the first line of the description, which
        // can wrap to several lines.
        ovMapModeCell.VerticalAlign = VerticalAlign.Top;
        rdoStaticMode = new RadioButton();
        rdoStaticMode.ID = "rdoStaticMode";
        rdoStaticMode.GroupName = "ovMapMode";
        ovMapModeCell.Controls.Add(rdoStaticMode);
        ovMapModeCell = new TableCell();
        ovMapModeRow.Cells.Add(ovMapModeCell);
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.StaticModeDescription;
        ovMapModeCell.Controls.Add(lbl);

        // 2) row: interactive mode
        ovMapModeRow = new TableRow();
        ovMapModeLayout.Rows.Add(ovMapModeRow);
        // cell for the 2s row
        ovMapModeCell = new TableCell();
        ovMapModeRow.Cells.Add(ovMapModeCell);

        HtmlGenericControl ovMapModeInteractivePnl = new HtmlGenericControl("div");
        ovMapModeInteractivePnl.ID = "OverviewMapModeInteractivePanel";
        ovMapModeCell.Controls.Add(ovMapModeInteractivePnl);
        Table ovMapModeInteractiveLayout = new Table();
        ovMapModeInteractiveLayout.ID = "OverviewMapModeInteractiveLayout";
        ovMapModeInteractiveLayout.CellPadding = ovMapModeInteractiveLayout.CellSpacing = 0;
        ovMapModeInteractivePnl.Controls.Add(ovMapModeInteractiveLayout);

        ovMapModeRow = new TableRow();
        ovMapModeInteractiveLayout.Rows.Add(ovMapModeRow);
        ovMapModeCell = new TableCell();
        ovMapModeRow.Cells.Add(ovMapModeCell);
        ovMapModeCell.Style[HtmlTextWriterStyle.PaddingRight] = "4px";
        ovMapModeCell.VerticalAlign = VerticalAlign.Top;
        rdoInteractiveMode = new RadioButton();
        rdoInteractiveMode.ID = "rdoInteractiveMode";
        // Same group as rdoStaticMode, so checking one mode unchecks the other in the browser.
        rdoInteractiveMode.GroupName = "ovMapMode";
        ovMapModeCell.Controls.Add(rdoInteractiveMode);
        ovMapModeCell = new TableCell();
        ovMapModeRow.Cells.Add(ovMapModeCell);
        lbl = new Label();
        lbl.Text = Resources.ManagerResources.InteractiveModeDescription;
        ovMapModeCell.Controls.Add(lbl);
    }

    #endregion

    #region Provide callback result

    /// <summary>
    /// This method is called by a callback to get the result of the callback.
    /// This private method parses the argument for the callback and determines
    /// how to handle the callback.
    /// </summary>
    /// <returns>The result of the callback to the client</returns>
    public override string GetCallbackResult()
    {
        // Missing keys read back as null; a null EventArg matches no case, so the method just
        // returns the current CallbackResults.
        NameValueCollection parameters = CallbackUtility.ParseStringIntoNameValueCollection(base.CallbackEventArgument);
        string eventArg = parameters["EventArg"];
        switch (eventArg)
        {
            case "getOverviewMapResources":
                // Without a subscriber, nothing is added to CallbackResults and the client
                // receives no list update.
                if (onOverviewMapResourcesLoad != null)
                {
                    List<string> resourceNames;
                    string selectedResource;
                    bool usingResourceFromMap;
                    ImageFormat imgFormat;
                    // The handler supplies all four values through out parameters; with several
                    // subscribers, the last one to run decides what is sent.
                    onOverviewMapResourcesLoad(this, out resourceNames, out selectedResource,
                        out usingResourceFromMap, out imgFormat);

                    JavaScriptSerializer serializer = new JavaScriptSerializer();
                    string resourcesNameJson = serializer.Serialize(resourceNames);
                    // For names ["A","B"], selected "A" and a map resource in use, this produces
                    // $find('<ClientID>')._loadOverviewMapResourcesList(["A","B"],'A',true,'<format>').
                    // ToLower turns True into the JavaScript literal true.
                    CallbackResults.Add(CallbackResult.
                        CreateJavaScript(string.Format("$find('{0}')._loadOverviewMapResourcesList({1},'{2}',{3},'{4}')",
                        this.ClientID, resourcesNameJson, selectedResource, usingResourceFromMap.ToString().ToLower(),imgFormat.ToString())
                    ));
                }
                break;
            case "ovMapResourceChanged":
                {
                    string ovMapResourceName = parameters["ovMapResourceName"];
                    // Convert.ToBoolean returns false for a null string, so a missing flag counts
                    // as a separate resource; any text other than true or false throws
                    // FormatException.
                    bool useResourceFromMap = Convert.ToBoolean(parameters["useResourceFromMap"]);
                    if (onOverviewMapResourceChanged != null)
                        onOverviewMapResourceChanged(this, useResourceFromMap, ovMapResourceName);
                }
                break;
            case "ovMapModeChanged":
                {
                    // A missing useStaticMode also becomes false, meaning interactive mode.
                    bool useStaticMode = Convert.ToBoolean(parameters["useStaticMode"]);
                    if (onOverviewMapModeChanged != null)
                        onOverviewMapModeChanged(this, useStaticMode);
                }
                break;
            case "mapResourceImageTypeChanged":
                {
                    string imageFormat = parameters["imageFormat"];
                    string selectedOvMapResourceName = parameters["selectedOvMapResourceName"];
                    // An empty or missing format skips both the parse and the event, so no change
                    // is reported.
                    if (!string.IsNullOrEmpty(imageFormat))
                    {
                        // The name must match an ImageFormat member exactly; otherwise Enum.Parse
                        // throws an ArgumentException out of the callback.
                        ImageFormat format = (ImageFormat)Enum.Parse(typeof(ImageFormat), imageFormat);
                        if (onMapResourceImageTypeChanged != null)
                            onMapResourceImageTypeChanged(this, format, selectedOvMapResourceName);
                    }
                }
                break;
        }
        // Only the getOverviewMapResources branch adds results, so the other branches return the
        // serialized form of an empty collection.
        return CallbackResults.ToString();
    }

    #endregion

    #region Render

    /// <summary>
    /// The HTML tag that is used to render this control.
    /// </summary>
    protected override HtmlTextWriterTag TagKey
    {
        // Makes the control's outer element a div, which $get(ClientID) in the startup script
        // attaches the client component to.
        get { return HtmlTextWriterTag.Div; }
    }

    /// <summary>
    /// Add HTML attributes of this control to be rendered.
    /// </summary>
    /// <param name="writer">output stream that renders HTML to the client</param>
    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        // The panel renders hidden; it becomes visible only when something on the client changes
        // its display style.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }

    #endregion

    #region Handling pre-render event

    /// <summary>
    /// Registers the client component only once per full page load, after the base pre-render work
    /// is done.
    /// </summary>
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        // This needs a ScriptManager on the page, because GetCurrent returns null without one.
        // Skipping async postbacks stops a partial update from creating the client component a
        // second time.
        if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            RegisterScriptControl();            
        }
    }

    private void RegisterScriptControl()
    {
        StringBuilder sb = new StringBuilder();
        // Wrapping the call in Sys.Application.add_init delays $create until the client framework
        // initializes, so the script types and the target element exist.
        sb.AppendLine("Sys.Application.add_init(function() {");
        sb.AppendLine(GetExtenderScript());
        sb.AppendLine("});");
        // The key combines the control ID with _startup, so each configurator instance registers
        // its own script only once per type and key.
        ScriptManager.RegisterStartupScript(this, GetType(), this.ID + "_startup", sb.ToString(), true);
    }

    private string GetExtenderScript()
    {
        StringBuilder sb = new StringBuilder();
        // Doubled braces are literal braces in AppendFormat. {0} is the element passed to $get,
        // {1} sits inside a JSON string, and {2} to {4} are inserted raw, so they must already be
        // valid JSON.
        sb.AppendFormat(
            "$create(ESRI.ADF.UI.OverviewMapConfigurator," +
            "{{\"callbackFunctionString\":\"{1}\",\"ids\":{2}," +
            "\"overviewMapInstance\":{3}," +
            "\"defaultOverviewMapRepresentation\":{4}" +
            "}}, null, null, $get('{0}'));",
            this.ClientID,
            CallbackFunctionString,
            ControlsToClientID_JSON(),
            OverviewMapToJSON(this.OverviewMap),
            OverviewMapToJSON(null)
            );
        return sb.ToString();
    }

    /// <summary>
    /// Gets the client IDs of the controls.
    /// </summary>
    /// <returns>Return a collection of controls' client IDs.</returns>
    private string ControlsToClientID_JSON()
    {
        // These are the controls whose client IDs the client component is given; one created in
        // CreateChildControls but left out here is not passed in the ids value.
        List<Control> controls = new List<Control>();
        controls.Add(ovMapResourcesList);
        controls.Add(rdoUseResourceFromMap);
        controls.Add(rdoUseSeperateResource);
        controls.Add(imgShowServicesBrowser);
        controls.Add(txtSeperateResourceName);
        controls.Add(imageFormats);
        controls.Add(rdoStaticMode);
        controls.Add(rdoInteractiveMode);
        // Relies on CreateChildControls having run, since every field in the list is null until
        // then.
        return Utility.GetWebControlsClientIDs_JSON(controls);
    }

    /// <summary>
    /// Serializes the specified overview map to a JSON object literal.
    /// </summary>
    /// <param name="ovMap">The overview map.</param>
    /// <returns>Returns a JSON literal representing the specified overview map.</returns>
    private string OverviewMapToJSON(OverviewMap ovMap)
    {
        // Replacing null with a fresh OverviewMap makes both the unset property and the explicit
        // default request produce the same JSON shape.
        if (ovMap == null)
            ovMap = new OverviewMap();
        StringBuilder sb = new StringBuilder();
        JavaScriptSerializer jsonSerializer = new JavaScriptSerializer();
        sb.Append("{");
        // The serializer writes the resource as a JSON value, which is null if no resource is set,
        // so the client always sees an OverviewMapResource key.
        string resourceJson = jsonSerializer.Serialize(ovMap.OverviewMapResource);
        sb.AppendFormat("\"OverviewMapResource\":{0}", resourceJson);
        // mode
        sb.AppendFormat(",\"StaticMode\":{0}", ovMap.StaticMode.ToString().ToLower());
        sb.Append("}");
        return sb.ToString();
    }

    #endregion

    #region Handling events

    // define events
    public delegate void OnOverviewMapResourceChanged(object sender, bool useResourceFromMap, string mapResourceName);
    /// <summary>
    /// Explicit add and remove keep handlers in a private field, which GetCallbackResult invokes
    /// after a null check when ovMapResourceChanged arrives.
    /// </summary>
    public event OnOverviewMapResourceChanged OverviewMapResourceChanged
    {
        add { onOverviewMapResourceChanged += value; }
        remove { onOverviewMapResourceChanged -= value; }
    }
    private OnOverviewMapResourceChanged onOverviewMapResourceChanged;


    /// <summary>
    /// The out parameters let one handler return the resource list, the selected resource, the
    /// source flag and the image format in a single call, for the load callback.
    /// </summary>
    public delegate void OnOverviewMapResourcesLoad(CompositeControl sender,
        out List<string> overviewMapResourceNames, out string selectedOvMapResource,
        out bool usingResourceFromMap, out ImageFormat resourceImageFormat);
    public event OnOverviewMapResourcesLoad OverviewMapResourcesLoad
    {
        add { onOverviewMapResourcesLoad += value; }
        remove { onOverviewMapResourcesLoad -= value; }
    }
    private OnOverviewMapResourcesLoad onOverviewMapResourcesLoad;

    public delegate void OnMapResourceImageTypeChanged(CompositeControl sender, ImageFormat imageFormat,
        string selectedOvMapResourceName);
    /// <summary>
    /// Raised only when the callback carries a non-empty format that parses as an ImageFormat; the
    /// selected resource name may be null if it was not sent.
    /// </summary>
    public event OnMapResourceImageTypeChanged MapResourceImageTypeChanged
    {
        add { onMapResourceImageTypeChanged += value; }
        remove { onMapResourceImageTypeChanged -= value; }
    }
    private OnMapResourceImageTypeChanged onMapResourceImageTypeChanged;

    public delegate void OnOverviewMapModeChanged(CompositeControl sender, bool useStaticMode);
    /// <summary>
    /// Raised for the ovMapModeChanged callback, where true means static mode and a missing value
    /// arrives as false.
    /// </summary>
    public event OnOverviewMapModeChanged OverviewMapModeChanged
    {
        add { onOverviewMapModeChanged += value; }
        remove { onOverviewMapModeChanged -= value; }
    }
    private OnOverviewMapModeChanged onOverviewMapModeChanged;
    #endregion
}
