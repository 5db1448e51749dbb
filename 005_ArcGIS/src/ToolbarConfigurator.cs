using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Resources;
using System.Web.Script.Serialization;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using System.ComponentModel;
using AjaxControlToolkit;
using System.Text;
using ESRI.ArcGIS.ADF.Web.Geometry;

/// <summary>
/// Provides UI for configuring the ApplicationBuilder's Toolbar control.
/// </summary>
public class ToolbarConfigurator : System.Web.UI.WebControls.WebControl 
{
    protected override void CreateChildControls()
    {
        Controls.Clear();
        Table t = new Table();
        Controls.Add(t);


        #region Configurator Description
        TableRow row = new TableRow();
        t.Rows.Add(row);
        TableCell cell = new TableCell();
        row.Cells.Add(cell);
        cell.Style[HtmlTextWriterStyle.PaddingBottom] = "6px";
        Label description = new Label();
        cell.Controls.Add(description);
        description.Text = Resources.ManagerResources.ToolbarDescription;

        #endregion
    }

    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }

    protected override HtmlTextWriterTag TagKey
    {
        get
        {
            return HtmlTextWriterTag.Div;
        }
    }

    #region Extender Registration

    //When ToolbarConfigurator renders it must register its associated client side 
    //ExtenderControl and pass to it a reference to itself 
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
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

        ScriptManager.RegisterStartupScript(this, GetType(), this.ID + "_startup", sb.ToString(), true);
        
    }

    //get the client side script that will be executed at startup
    //to create and link the extender control.
    private string GetExtenderScript()
    {
        StringBuilder sb = new StringBuilder();
        sb.AppendFormat("$create(ESRI.ADF.UI.ToolbarConfigurator,{{}}, null, null, $get('{0}'));", ClientID);
        return sb.ToString();
    }
    #endregion

}
