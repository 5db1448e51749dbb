using System;
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;

public class ZoomLevelConfigurator : WebControl
{
	#region constructor
	/// <summary>
	/// Constructor
	/// </summary>
	public ZoomLevelConfigurator()
	{
	}
	#endregion constructor

	#region overrides
	/// <summary>
	/// Creates the description table of the zoom level panel.
	/// </summary>
	protected override void CreateChildControls()
	{
		this.Controls.Clear();

		Table tblMain = new Table();
		this.Controls.Add(tblMain);

		TableRow trDescription = new TableRow();
		tblMain.Rows.Add(trDescription);

		TableCell tdDescription = new TableCell();
		trDescription.Cells.Add(tdDescription);
		tdDescription.Style[HtmlTextWriterStyle.PaddingBottom] = "6px";
		Label lblDescription = new Label();
		tdDescription.Controls.Add(lblDescription);
		lblDescription.Text = Resources.ManagerResources.ZoomLevelDescription;
	}

	/// <summary>
	/// Add control style to the main div,
	/// </summary>
	/// <param name="writer">HtmlTextWriter</param>
	protected override void AddAttributesToRender(HtmlTextWriter writer)
	{
		base.AddAttributesToRender(writer);
		writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
		writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
	}

	/// <summary>
	/// TagKey overridden for the control. This makes the control default to a div instead of a span.
	/// </summary>
	protected override HtmlTextWriterTag TagKey
	{
		get
		{
			return HtmlTextWriterTag.Div;
		}
	}

	/// <summary>
	/// Overridden PreRender.
	/// </summary>
	/// <param name="e">EventArgs</param>
	protected override void OnPreRender(EventArgs e)
	{
		base.OnPreRender(e);

		// stop the registration of control scripts when in an async postback
		if (!ScriptManager.GetCurrent(this.Page).IsInAsyncPostBack)
		{
			RegisterScriptControl();
		}
	}

	/// <summary>
	/// Register the client script code used to set up any client side specific functionality.
	/// </summary>
	private void RegisterScriptControl()
	{
		StringBuilder sb = new StringBuilder();
		sb.AppendLine("Sys.Application.add_init(function() {");
		sb.AppendLine(GetExtenderScript());
		sb.AppendLine("});");

		ScriptManager.RegisterStartupScript(this, this.GetType(), this.ID + "_startup", sb.ToString(), true);
	}

	/// <summary>
	/// Gets the script code creating the client side component.
	/// </summary>
	/// <returns>The script needed to create the client side component</returns>
	private string GetExtenderScript()
	{
		StringBuilder sb = new StringBuilder();
		sb.AppendFormat("$create(ESRI.ADF.UI.ZoomLevelConfigurator,{{}}, null, null, $get('{0}'));", this.ClientID);
		return sb.ToString();
	}
	#endregion overrides
}
