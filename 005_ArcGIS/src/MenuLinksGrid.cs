/*
 * Server control that lays out an editor for a list of menu links. On the left is a bordered table
 * with name and URL headers, an empty div for the grid and an add-link hyperlink; on the right are
 * up and down arrow images. The control renders as a div. On full requests, OnPreRender registers
 * a startup script that creates an ESRI.ADF.UI.MenuLinksGrid client object on that div during
 * client init. The script passes MenuItems as JSON, a map from the child controls' server IDs to
 * their client IDs, and localized labels and tooltips, which lets the client object find the
 * controls built in CreateChildControls.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Text;
using Resources;
using AjaxControlToolkit;

public class MenuLinksGrid : WebControl
{
    #region Private Members   
    // web controls
    private HtmlGenericControl gridDiv = null;
    private HyperLink addNewLink = null;
    private Image upImage = null;
    private Image downImage = null;
    /// <summary>
    /// Set from outside through MenuItems and read only when the startup script is built; a null
    /// collection reaches the client as {}.
    /// </summary>
    private MenuItemCollection _MenuItems = null;
    /// <summary>
    /// Backing field for the overridden Width, defaulting to 440 pixels; it is a plain field, not
    /// view state, and is applied to the layout table when child controls are created.
    /// </summary>
    private Unit _width = new Unit(440);
    #endregion

    #region Public Members
    public MenuItemCollection MenuItems { get { return _MenuItems; } set { _MenuItems = value; } }

    public override Unit Width { get { return _width; } set { _width = value; } }
    #endregion
    
    #region Protected Methods
    protected override void CreateChildControls()
    {
        base.CreateChildControls();

        HtmlGenericControl mainPanel = new HtmlGenericControl("div");
        mainPanel.ID = "MenuLinksMainPanel";
        Controls.Add(mainPanel);

        // The outer table has a single row: its first cell holds the header and grid table, and
        // its second holds the move buttons.
        Table mainTable = new Table();
        mainTable.ID = "MenuLinksMainLayout";
        mainTable.Width = Width;
        mainPanel.Controls.Add(mainTable);
        
        TableRow mainRow = new TableRow();
        mainTable.Rows.Add(mainRow);
        TableCell cell1 = new TableCell();
        mainRow.Cells.Add(cell1);

        Table headerTable = new Table();
        headerTable.ID = "MenuLinksHeader";
        cell1.Controls.Add(headerTable);
        headerTable.CellPadding = 0;
        headerTable.BorderWidth = new Unit(0);
        headerTable.Style[HtmlTextWriterStyle.BackgroundColor] = "white";
        headerTable.Style[HtmlTextWriterStyle.BorderColor] = "#507CD1";
        headerTable.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
        headerTable.Style[HtmlTextWriterStyle.BorderStyle] = "solid";
        headerTable.Style["border-collapse"] = "collapse";

        TableHeaderRow headerRow = new TableHeaderRow();
        headerTable.Rows.Add(headerRow);
        headerRow.CssClass = "gridheader";

        TableHeaderCell headerCell = new TableHeaderCell();
        headerCell.Text = ManagerResources.LinkNameText;
        headerCell.Width = new Unit(210);
        headerRow.Cells.Add(headerCell);

        headerCell = new TableHeaderCell();
        headerCell.Text = ManagerResources.LinkUrlText;
        headerCell.Width = new Unit(210);
        headerRow.Cells.Add(headerCell);
        
        headerCell = new TableHeaderCell();
        // set ' ' char into the text property so the table will display correctly.
        headerCell.Text = "&nbsp;";
        headerRow.Cells.Add(headerCell);

        //add a row for the grid
        TableRow gridRow = new TableRow();
        headerTable.Rows.Add(gridRow);
        TableCell gridCell = new TableCell();
        gridRow.Cells.Add(gridCell);
        gridCell.ColumnSpan = 3;

        // Left empty on the server; its client ID reaches the client object through the ids map.
        this.gridDiv = new HtmlGenericControl("div");
        this.gridDiv.ID = "gridDiv";
        gridCell.Controls.Add(this.gridDiv);
        
        //add a footer row so we can use the column width defined in a body.
        TableFooterRow footerRow = new TableFooterRow();
        headerTable.Rows.Add(footerRow);
        TableCell footerCell = new TableCell();
        footerCell.ColumnSpan = 3;
        footerRow.Cells.Add(footerCell);

        this.addNewLink = new HyperLink();
        this.addNewLink.Text = ManagerResources.AddNewLinkText;
        this.addNewLink.ID = "addNewLink";
        footerCell.Controls.Add(this.addNewLink);

        cell1 = new TableCell();
        mainRow.Cells.Add(cell1);
        cell1.VerticalAlign = VerticalAlign.Middle;

        Table buttonsTable = new Table();
        buttonsTable.ID = "MenuLinksUpDownButtons";
        cell1.Controls.Add(buttonsTable);

        TableRow buttonRow = new TableRow();
        buttonsTable.Rows.Add(buttonRow);
        TableCell buttonCell = new TableCell();
        buttonRow.Cells.Add(buttonCell);

        // The ID set here becomes a key in the ids map, so it has to match the property name the
        // client class reads; the same holds for the other three ids.
        this.upImage = new Image();
        buttonCell.Controls.Add(this.upImage);
        this.upImage.ID = "upImage";
        this.upImage.ImageUrl = this.Page.ResolveClientUrl("~/Modules/Applications/images/up-arrow_16x16.gif");
        this.upImage.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        this.upImage.ToolTip = ManagerResources.MoveUp;

        buttonCell.Controls.Add(new HtmlGenericControl("br"));

        this.downImage = new Image();
        buttonCell.Controls.Add(this.downImage);
        this.downImage.ID = "downImage";
        this.downImage.ImageUrl = this.Page.ResolveClientUrl("~/Modules/Applications/images/down-arrow_16x16.gif");
        this.downImage.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        this.downImage.ToolTip = ManagerResources.MoveDown;
    }

    protected override HtmlTextWriterTag TagKey
    {
        get
        {
            // Makes the outer element a div, which is the element the startup script passes to
            // $create.
            return HtmlTextWriterTag.Div;
        }
    }

    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        // Skipped on partial postbacks, so the client object is created on full page loads only;
        // GetCurrent returns null when the page has no ScriptManager, so one is required here.
        if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            this.RegisterScriptControl();
        }
    }

    private void RegisterScriptControl()
    {
        StringBuilder script = new StringBuilder();
        script.AppendLine("Sys.Application.add_init(function() {");
        script.AppendLine(GetExtenderScript());
        script.AppendLine("});");
        // The key is the control ID plus _startup, so two grids need different IDs for both
        // scripts to register.
        ScriptManager.RegisterStartupScript(this, this.GetType(), this.ID + "_startup", script.ToString(), true);
    }

    /// <summary>
    /// Get the javascript to initialize the composite control.
    /// </summary>
    private string GetExtenderScript()
    {
        StringBuilder extenderScript = new StringBuilder();
        // Doubled braces escape the object literal for AppendFormat. {0} is the client ID used by
        // $get, {1} the menu item array, {2} the ids object, and {3} through {8} the localized
        // link texts and tooltips.
        extenderScript.AppendFormat(
@"$create(ESRI.ADF.UI.MenuLinksGrid,{{""MenuItems"":{1},""ids"":{2},""newLinkText"":""{3}"",""newUrlText"":""{4}"",""editTooltip"":""{5}"",""deleteTooltip"":""{6}"",""saveTooltip"":""{7}"",""cancelTooltip"":""{8}""}}, null, null, $get('{0}'));",
this.ClientID, SerializeMenuLinksToJSON(this.MenuItems), this.ControlsToClientID_JSON(),
Resources.ManagerResources.NewLink, Resources.ManagerResources.NewURL,
Resources.ManagerResources.Edit,Resources.ManagerResources.Delete,
Resources.ManagerResources.Save,Resources.ManagerResources.Cancel);

        return extenderScript.ToString();
    }

    /// <summary>
    /// Builds a JSON array of objects with Text and NavigateUrl, both escaped with
    /// JavaScriptStringEncode; two items give
    /// [{"Text":"A","NavigateUrl":"a.htm"},{"Text":"B","NavigateUrl":"b.htm"}], an empty collection
    /// gives [], and null gives {}.
    /// </summary>
    private static string SerializeMenuLinksToJSON(MenuItemCollection coll)
    {
        StringBuilder sb = new StringBuilder();
        if (coll != null)
        {
            sb.Append("[");
            int count = coll.Count;
            for (int i = 0; i < count; i++)
            {
                MenuItem mi = coll[i];
                sb.Append("{");
                sb.AppendFormat("\"Text\":\"{0}\",", HttpUtility.JavaScriptStringEncode(mi.Text));
                sb.AppendFormat("\"NavigateUrl\":\"{0}\"", HttpUtility.JavaScriptStringEncode(mi.NavigateUrl));
                sb.Append("}");
                // A comma follows every item except the last, so with count 3 only items 0 and 1
                // get one.
                if (i != count - 1)
                    sb.Append(",");
            }
            sb.Append("]");
            return sb.ToString();
        }
        else
        {
            return "{}";
        }
    }

    private string ControlsToClientID_JSON()
    {
        // Insertion order sets the key order in the JSON; the keys are the ID values assigned in
        // CreateChildControls.
        List<Control> _ctrls = new List<Control>();

        //key name corresponds to the property name in the ESRI.ADF.UI.MenuLinksGrid javascript class definition
        _ctrls.Add(this.gridDiv);
        _ctrls.Add(this.addNewLink);
        _ctrls.Add(this.upImage);
        _ctrls.Add(this.downImage);

        return GetWebControlsClientIDs_JSON(_ctrls);
    }

    public static string GetWebControlsClientIDs_JSON(List<Control> ctrls)
    {
        StringBuilder sb = new StringBuilder();
        sb.Append("{");
        int total_count = ctrls.Count;
        int count = 0;

        foreach (Control ctrl in ctrls)
        {
            // The separator flag is false only for the last control: with four controls, indices 0
            // to 2 get a comma and index 3 does not.
            AddWebControlID(sb, ctrl, (count == total_count - 1) ? false : true);
            count++;
        }

        sb.Append("}");
        return sb.ToString();
    }

    private static void AddWebControlID(StringBuilder sb, Control ctrl, bool addSeperator)
    {
        // Image and HyperLink take this branch, and the HtmlGenericControl div takes the
        // HtmlControl check below; a control that matches no branch adds nothing.
        WebControl wctrl = ctrl as WebControl;
        if (wctrl != null)
        {
            sb.AppendFormat("\"{0}\":\"{1}\"", wctrl.ID, wctrl.ClientID);
            if (addSeperator)
                sb.Append(",");
        }
        else
        {
            CompositeControl ckCtrl = ctrl as CompositeControl;
            if (ckCtrl != null)
            {
                sb.AppendFormat("\"{0}\":\"{1}\"", ckCtrl.ID, ckCtrl.ClientID);
                if (addSeperator)
                    sb.Append(",");
            }
            HtmlControl hctrl = ctrl as HtmlControl;
            if (hctrl != null)
            {
                sb.AppendFormat("\"{0}\":\"{1}\"", hctrl.ID, hctrl.ClientID);
                if (addSeperator)
                    sb.Append(",");
            }
        }
    }
    #endregion
}
