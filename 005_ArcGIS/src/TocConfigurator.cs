/*
 * Server control that renders a hidden div of TOC settings: a layer-toggling checkbox and a yes/no
 * pair of radio buttons for layer symbology, with a preview image under each choice. On full page
 * loads, OnPreRender registers a startup script that creates the client
 * ESRI.ADF.UI.TocConfigurator. That script passes the callback function string, the client IDs of
 * those inputs, and JSON snapshots of the bound Toc and of a default Toc. The client reports
 * changes through callbacks, and GetCallbackResult turns them into TocTypeChanged or
 * ShowLayerCheckboxesChanged events for the host to apply.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Resources;
using System.Web.Script.Serialization;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using AjaxControlToolkit;
using System.Text;
using ESRI.ArcGIS.ADF.Web.Geometry;

public class TocConfigurator : ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl
{
    /// <summary>
    /// Signature for handlers that receive the TOC type parsed from a callback.
    /// </summary>
    public delegate void OnTocTypeChanged(object sender, TocType tocType);

    /// <summary>
    /// Raised from GetCallbackResult when the callback's EventArg is "tocTypeChanged".
    /// </summary>
    public event OnTocTypeChanged TocTypeChanged;

    /// <summary>
    /// Signature for handlers that receive the checkbox setting parsed from a callback.
    /// </summary>
    public delegate void OnShowLayerCheckboxesChanged(object sender, bool showLayerCheckboxes);

    /// <summary>
    /// Raised from GetCallbackResult when the callback's EventArg is "allowLayersToggling".
    /// </summary>
    public event OnShowLayerCheckboxesChanged ShowLayerCheckboxesChanged;

    /// <summary>
    /// These controls are kept in fields because GetExtenderScript needs their ClientIDs after
    /// CreateChildControls has run.
    /// </summary>
    private CheckBox useLayerSymbology;
    private RadioButton rdoYesLayerSymbology;
    private RadioButton rdoNoLayerSymbology;
    private Toc _toc = null;
    /// <summary>
    /// Supplies the settings that seed the client object; when it is null, TocToJSON substitutes a
    /// new Toc, so the client receives default values.
    /// </summary>
    public ESRI.ArcGIS.ADF.Web.UI.WebControls.Toc Toc
    {
        get { return _toc; }
        set { _toc = value; }
    }

    

    protected override void CreateChildControls()
    {
        Controls.Clear();
        Table setupTable = new Table();
        setupTable.ID = "TocConfiguratorMainPanel";
        Controls.Add(setupTable);

        #region Configurator Information Text
        TableRow row = new TableRow();
        setupTable.Rows.Add(row);
        TableCell cell = new TableCell();
        cell.ColumnSpan = 2;
        row.Cells.Add(cell);
        Label informationLabel = new Label();
        cell.Controls.Add(informationLabel);
        informationLabel.Text = ManagerResources.TocSettingsDescription;
        #endregion

        #region Configurator Toggle List Layers
        row = new TableRow();
        setupTable.Rows.Add(row);
        cell = new TableCell();
        cell.ColumnSpan = 2;
        // The chained assignment sets both the top and bottom padding to 6px.
        cell.Style[HtmlTextWriterStyle.PaddingTop] = cell.Style[HtmlTextWriterStyle.PaddingBottom] = "6px";
        row.Cells.Add(cell);
        useLayerSymbology = new CheckBox();
        useLayerSymbology.ID = "chkToggleLayers";
        useLayerSymbology.Text = ManagerResources.TocToggleLayersCheckBox;
        cell.Controls.Add(useLayerSymbology);
        #endregion

        #region Configurator Layer Symbology Markup
        row = new TableRow();
        setupTable.Rows.Add(row);
        cell = new TableCell();
        cell.ColumnSpan = 2;
        row.Cells.Add(cell);
        Label layerSymbology = new Label();
        cell.Controls.Add(layerSymbology);
        layerSymbology.Text = ManagerResources.TocSwatches;

        row = new TableRow();
        setupTable.Rows.Add(row);

        cell = new TableCell();
        row.Cells.Add(cell);

        rdoYesLayerSymbology = new RadioButton();
        cell.Controls.Add(rdoYesLayerSymbology);
        // Both radio buttons share this group name, so the browser lets only one of them be
        // checked.
        rdoYesLayerSymbology.GroupName = "LayerSymbology";
        rdoYesLayerSymbology.ID = "rdoYesLayerSymbology";

        layerSymbology = new Label();
        cell.Controls.Add(layerSymbology);
        layerSymbology.Text = ManagerResources.Yes;

        cell = new TableCell();
        row.Cells.Add(cell);

        rdoNoLayerSymbology = new RadioButton();
        cell.Controls.Add(rdoNoLayerSymbology);
        rdoNoLayerSymbology.ID = "rdoNoLayerSymbology";
        rdoNoLayerSymbology.GroupName = "LayerSymbology";

        layerSymbology = new Label();
        
        cell.Controls.Add(layerSymbology);
        layerSymbology.Text = ManagerResources.No;

        row = new TableRow();
        setupTable.Rows.Add(row);

        cell = new TableCell();
        row.Cells.Add(cell);

        // Each preview image sits in the same column as its radio button, Yes on the left and No
        // on the right, and both are 120 pixels wide with a silver border.
        Image layerSymbologyImage = new Image();                
        layerSymbologyImage.ImageUrl = "~/Modules/Applications/images/legend.gif";
        layerSymbologyImage.BorderColor = System.Drawing.Color.Silver;
        layerSymbologyImage.BorderWidth = new Unit(1);
        layerSymbologyImage.Width = new Unit(120);
        cell.Controls.Add(layerSymbologyImage);

        cell = new TableCell();
        row.Cells.Add(cell);

        layerSymbologyImage = new Image();
        layerSymbologyImage.ImageUrl = "~/Modules/Applications/images/legendNoSwatch.gif";
        layerSymbologyImage.BorderColor = System.Drawing.Color.Silver;
        layerSymbologyImage.BorderWidth = new Unit(1);
        layerSymbologyImage.Width = new Unit(120);
        cell.Controls.Add(layerSymbologyImage);

        #endregion
    }

    public override string GetCallbackResult()
    {
        // The callback argument is parsed into name/value pairs; EventArg selects the branch and
        // the other keys carry its value.
        System.Collections.Specialized.NameValueCollection nvc = CallbackUtility.ParseStringIntoNameValueCollection(this.CallbackEventArgument);

        string eventString = nvc["EventArg"];

        // An unknown or missing EventArg matches no case, so no event is raised.
        switch (eventString)
        {
            case "allowLayersToggling":
                // Convert.ToBoolean accepts "true" or "false" in any case, returns false for null,
                // and throws FormatException for other text.
                bool showLayerCheckboxes = Convert.ToBoolean(nvc["ShowLayerCheckBoxes"]);
                // With no handler attached, the parsed value is simply dropped.
                if (ShowLayerCheckboxesChanged != null) ShowLayerCheckboxesChanged(this, showLayerCheckboxes);
                break;
            case "tocTypeChanged":
                // Enum.Parse here is case-sensitive and throws if TocType is missing or is not a
                // member name or number.
                TocType tocType = (TocType)System.Enum.Parse(typeof(TocType),nvc["TocType"]);
                if (TocTypeChanged != null) TocTypeChanged(this, tocType);
                break;
        }
        // The base result is returned whichever branch ran.
        return base.GetCallbackResult();
    }


    #region Rendering and Extender Registration

    protected override HtmlTextWriterTag TagKey
    {
        get
        {
            return HtmlTextWriterTag.Div;
        }
    }

    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        // The div is rendered with display:none, so it stays invisible until a client-side style
        // change shows it.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }

    //When TocConfigurator renders it must register its associated client side 
    //ExtenderControl and pass to it a reference to itself 
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        // Skipped during asynchronous postbacks, so the client object is created only when the
        // whole page renders.
        if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            RegisterScriptControl();
        }
    }

    //provide the startup script to create the client side extender control and link
    //it to this instance
    private void RegisterScriptControl()
    {
        StringBuilder sb = new StringBuilder();
        sb.AppendLine("Sys.Application.add_init(function() {");
        sb.AppendLine(GetExtenderScript());
        sb.AppendLine("});");

        // The key is the ID plus "_startup", so configurators with different IDs each register
        // their own script, and a repeated key registers only once.
        ScriptManager.RegisterStartupScript(this, GetType(), this.ID + "_startup", sb.ToString(), true);
    }

    //get the client side script that will be executed at startup
    //to create and link the extender control.
    private string GetExtenderScript()
   {
        StringBuilder sb = new StringBuilder();
        // {0} is the ClientID that $get uses to find the element the client control attaches to,
        // and {1} to {6} fill the properties object. Doubled braces produce literal braces. The
        // two TOC snapshots are inserted unquoted as raw JSON objects.
        sb.AppendFormat("$create(ESRI.ADF.UI.TocConfigurator,{{\"callbackFunctionString\":\"{1}\"," +
                                "\"useLayerSymbologyID\":\"{2}\"," +
                                "\"rdoYesLayerSymbologyID\":\"{3}\"," +
                                "\"rdoNoLayerSymbologyID\":\"{4}\"," +
                                "\"tocInstance\":{5}," +
                                "\"defaultTocRepresentation\":{6}}}, null, null, $get('{0}'));",
                                ClientID,
                                CallbackFunctionString,
                                useLayerSymbology.ClientID,
                                rdoYesLayerSymbology.ClientID,
                                rdoNoLayerSymbology.ClientID,
                                TocToJSON(Toc),
                                TocToJSON(null)
                                );
        return sb.ToString();
   }

    private string TocToJSON(Toc toc)
    {
        // Substituting a new Toc for null is how TocToJSON(null) produces the default
        // representation.
        if (toc == null) toc = new Toc();
        
        StringBuilder sb = new StringBuilder();
        JavaScriptSerializer js = new JavaScriptSerializer();
        sb.Append("{");
        // JavaScriptSerializer writes booleans in lowercase and enums as their numeric value, so
        // the output looks like {"ShowLayerCheckBoxes":true,"TocType":1}.
        string output = js.Serialize(toc.ShowLayerCheckBoxes);
        sb.AppendFormat("\"ShowLayerCheckBoxes\":{0},", output);
        output = js.Serialize(toc.TocType);
        sb.AppendFormat("\"TocType\":{0}", output);

        sb.Append("}");

        return sb.ToString();
    }
    #endregion
}
