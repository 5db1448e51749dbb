/*
 * Builds a hidden modal error dialog and wires it to client script. CreateChildControls puts a
 * panel with a header, a message area, a details toggle and OK/Cancel buttons directly into the
 * page form rather than inside this control. It then adds a ModalPopupExtender that opens the
 * panel when a hidden launch button is clicked and runs the client OnOk or OnCancel script when
 * the dialog closes. OnPreRender registers the client script file on every request and, only on
 * the first non-postback request, a startup script that passes it localized texts, the
 * detailed-message switch and the debug console URL.
 */
using System;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web;
using Resources;
using AjaxControlToolkit;

public class ClientSideMessageDisplay : WebControl
{

    protected override HtmlTextWriterTag TagKey
    {
        get
        {
            // The control itself renders as an xml tag; the visible dialog lives in the form, not
            // inside this element.
            return HtmlTextWriterTag.Xml;
        }
    }

    protected override void CreateChildControls()
    {
        base.CreateChildControls();
        Controls.Clear();
        // add the panel to the page's form
        Panel modalPanel = new Panel();
        // After the panel is added, its ID is set and must stay equal to the extender's
        // PopupControlID further down.
        Page.Form.Controls.Add(modalPanel);

        // Hidden from the start so that only the popup extender makes the dialog visible.
        modalPanel.Style[HtmlTextWriterStyle.Display] = "none";
        modalPanel.ID = "ClientSideMessageDisplayPanel";
        // Pressing Enter inside the panel triggers the OK button, whose ID is assigned further
        // down.
        modalPanel.DefaultButton = "btnMessageOk";
        modalPanel.BackColor = Color.White;

        // add the main table
        Table mainTable = new Table();
        modalPanel.Controls.Add(mainTable);
        mainTable.CellPadding = 10;
        mainTable.Style[HtmlTextWriterStyle.Width] = "300px";

        // add the header row
        TableRow row = new TableRow();
        mainTable.Rows.Add(row);
        row.CssClass = "modalDialogHeaderRow";
        row.Style[HtmlTextWriterStyle.Padding] = "5px";
        TableCell cell = new TableCell();
        row.Cells.Add(cell);
        Label label = new Label();
        cell.Controls.Add(label);
        label.Font.Bold = true;
        label.Text = ManagerResources.ErrorHeader;
        label.ID = "lblHeaderLabel";

        // add the message row
        row = new TableRow();
        mainTable.Rows.Add(row);
        cell = new TableCell();
        row.Cells.Add(cell);
 
        // The middle row holds the message label, the details link and the collapsible details
        // panel built by GenerateInnerTable.
        GenerateInnerTable(cell);

        // add the buttons (hidden show message button, ok and cancel)
        row = new TableRow();
        mainTable.Rows.Add(row);
        cell = new TableCell();
        row.Cells.Add(cell);
        cell.HorizontalAlign = HorizontalAlign.Right;
        Button btn = new Button();
        // This button is never displayed; it exists only as the extender's TargetControlID, so the
        // dialog opens only when this hidden button is triggered.
        btn.ID = "btnLaunchClientSideMessageDialog";
        btn.Style[HtmlTextWriterStyle.Display] = "none";
        cell.Controls.Add(btn);
        // ok
        btn = new Button();
        btn.ID = "btnMessageOk";
        btn.Text = ManagerResources.OKButton;
        cell.Controls.Add(btn);
        cell.Controls.Add(new LiteralControl("&nbsp;"));
        // cancel
        btn = new Button();
        btn.ID = "btnMessageCancel";
        btn.Text = ManagerResources.CancelBtn;
        cell.Controls.Add(btn);

        // add the model popup extender
        ModalPopupExtender extender = new ModalPopupExtender();
        extender.ID = "ClientSideMessageDisplayPanelExtender";
        // These are server IDs of the controls created above; renaming any of those controls
        // requires changing the matching property here.
        extender.TargetControlID = "btnLaunchClientSideMessageDialog";
        extender.PopupControlID = "ClientSideMessageDisplayPanel";
        extender.OkControlID = "btnMessageOk";
        extender.CancelControlID = "btnMessageCancel";
        extender.OnOkScript = "ClientSideMessageDisplay.OnOk();";
        extender.OnCancelScript = "ClientSideMessageDisplay.OnCancel();";
        extender.BackgroundCssClass = "modalBackClass";
        // The popup is offset 75 pixels across and 100 pixels down.
        extender.Y = 100;
        extender.X = 75;
        Page.Form.Controls.Add(extender);
    }

    /// <summary>
    /// Fills the message cell with three rows: a bold red label with the placeholder "Error
    /// Message", a link whose onclick calls ClientSideMessageDisplay.ToggleMessageDetails, and a
    /// collapsed, scrollable details panel 300 pixels wide.
    /// </summary>
    private void GenerateInnerTable(TableCell cell)
    {
        Table t = new Table();
        cell.Controls.Add(t);
        
        TableRow row = new TableRow();
        t.Rows.Add(row);
        TableCell innerCell = new TableCell();
        row.Cells.Add(innerCell);
        Label label = new Label();
        innerCell.Controls.Add(label);
        label.Font.Bold = true;
        label.ForeColor = Color.Red;
        label.ID = "lblMessageText";
        label.Text = "Error Message";
        
        row = new TableRow();
        row.ID = "ShowDetailedMessageRow";
        t.Controls.Add(row);
        innerCell = new TableCell();
        row.Cells.Add(innerCell);
        HyperLink link = new HyperLink();
        link.ID = "ToggleDetailsText";
        link.Text = ManagerResources.ShowErrorDetails;
        link.Attributes["onclick"] = "ClientSideMessageDisplay.ToggleMessageDetails();";
        innerCell.Controls.Add(link);


        row = new TableRow();
        row.ID = "DetailedMessageRow";
        t.Controls.Add(row);
        innerCell = new TableCell();
        row.Cells.Add(innerCell);
        Panel detailsPanel = new Panel();
        detailsPanel.ID = "MessageDetailsPanel";
        // Starts collapsed; ScrollBars.Auto shows scrollbars only when the detail text overflows
        // the 300 pixel width.
        detailsPanel.Style[HtmlTextWriterStyle.Display] = "none";
        detailsPanel.ScrollBars = ScrollBars.Auto;
        detailsPanel.Width = new Unit(300);
        innerCell.Controls.Add(detailsPanel);
    }

    protected override void OnPreRender(EventArgs e)
    {

        base.OnPreRender(e);
        // The include is registered on every request, including partial postbacks, under one fixed
        // key, so it is emitted only once per page.
        ScriptManager.RegisterClientScriptInclude(this, GetType(), "ClientSideMessageDisplay", Page.ResolveClientUrl("~/Framework/javascript/ClientSideMessageDisplay.js"));
        // During an asynchronous postback an empty JSON object is sent as this control's data
        // item; the true argument marks the string as already being JSON.
        if (ScriptManager != null && ScriptManager.IsInAsyncPostBack)
        {
            ScriptManager.RegisterDataItem(this, "{}", true);
        }

        else if (!Page.IsPostBack && ScriptManager != null && !ScriptManager.IsInAsyncPostBack)
        {
            // The lowercase literals drop into the script as a JavaScript boolean.
            string enableDetailedMessages = AppSettings.EnableDetailedMessagesOnClient ? "true" : "false";
            string debugUrl = System.Web.HttpContext.Current.Request.ApplicationPath + "/DebugConsole.aspx";
            
            // Braces are doubled because the text goes through String.Format, and placeholders {0}
            // to {5} take the arguments below in order. The script also sends Sys.Debug trace
            // output to ClientSideMessageDisplay.TraceMessage and hooks resetSize to the window
            // resize and load events.
            string jsControlVariables = @"ClientSideMessageDisplay.EnableDetailedMessages = {0};
                                                ClientSideMessageDisplay.ServerSideMessage = '{1}';
                                                ClientSideMessageDisplay.ClientSideMessage = '{2}';
                                                ClientSideMessageDisplay.ShowDetailsText = '{3}';
                                                ClientSideMessageDisplay.HideDetailsText = '{4}';
                                                Sys.Debug._appendTrace = ClientSideMessageDisplay.TraceMessage;
                                                ClientSideMessageDisplay.DebugWindowUrl = '{5}';
                                                Sys.Application.add_init(function(){{
                                                $addHandler(window, ""resize"", resetSize);
                                                $addHandler(window, ""load"", resetSize); }});
                                                ";
            String script = String.Format(jsControlVariables, enableDetailedMessages,
                                          ManagerResources.ServerSideException, ManagerResources.ClientSideException,
                                          ManagerResources.ShowErrorDetails, ManagerResources.HideErrorDetails, debugUrl);

            ScriptManager.RegisterStartupScript(this, GetType(), "controlStartupScript", script, true);
        }
    }

    /// <summary>
    /// Looks up the page's ScriptManager on each access and returns null when the page has none.
    /// </summary>
    private ScriptManager ScriptManager
    {
        get
        {
            return ScriptManager.GetCurrent(Page);
        }
    }
}
