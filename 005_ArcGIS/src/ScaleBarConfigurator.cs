using System;
using System.Collections.Generic;
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Collections.Specialized;
using System.Drawing;
using System.Web.Script.Serialization;

using ESRI.ArcGIS.ADF.Web.UI.WebControls;

public class ScaleBarConfigurator : ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl
{
	#region constructor
	/// <summary>
	/// Constructor
	/// </summary>
	public ScaleBarConfigurator()
	{
	}
	#endregion constructor

	#region events
	/// <summary>
	/// ScaleBarUnitConversionGroupChanged event
	/// </summary>
	public event OnScaleBarUnitConversionGroupChanged ScaleBarUnitConversionGroupChanged
	{
		add
		{
			onScaleBarUnitConversionGroupChanged += value;
		}
		remove
		{
			onScaleBarUnitConversionGroupChanged -= value;
		}
	}

	/// <summary>
	/// ScaleBarStyleChanged event
	/// </summary>
	public event OnScaleBarStyleChanged ScaleBarStyleChanged
	{
		add
		{
			onScaleBarStyleChanged += value;
		}
		remove
		{
			onScaleBarStyleChanged -= value;
		}
	}

	/// <summary>
	/// SignificantDigitsChanged event
	/// </summary>
	public event OnSignificantDigitsChanged SignificantDigitsChanged
	{
		add
		{
			onSignificantDigitsChanged += value;
		}
		remove
		{
			onSignificantDigitsChanged -= value;
		}
	}

	/// <summary>
	/// LabelTextChanged event
	/// </summary>
	public event OnLabelTextChanged LabelTextChanged
	{
		add
		{
			onLabelTextChanged += value;
		}
		remove
		{
			onLabelTextChanged -= value;
		}
	}

	/// <summary>
	/// BarColorChanged event
	/// </summary>
	public event OnBarColorChanged BarColorChanged
	{
		add
		{
			onBarColorChanged += value;
		}
		remove
		{
			onBarColorChanged -= value;
		}
	}

	/// <summary>
	/// ForeColorChanged event
	/// </summary>
	public event OnForeColorChanged ForeColorChanged
	{
		add
		{
			onForeColorChanged += value;
		}
		remove
		{
			onForeColorChanged -= value;
		}
	}
	#endregion events

	#region delegates
	/// <summary>
	/// Delegate for ScaleBarUnitConversionGroupChanged event. This event delegate is used to
	/// signal that a change was made to Unit for the scale bar.
	/// </summary>
	/// <param name="sender">sender must be a ScaleBarConfigurator</param>
	/// <param name="group">enum representing the new unit group</param>
	public delegate void OnScaleBarUnitConversionGroupChanged(object sender, ScaleBarUnitConversionGroup group);

	/// <summary>
	/// Delegate for ScaleBarStyleChanged event. This event delegate is used to signal that a 
	/// change was made to the scale bar's style.
	/// </summary>
	/// <param name="sender">sender must be a ScaleBarConfigurator</param>
	/// <param name="style">enum reprenting the new scale bar style</param>
	public delegate void OnScaleBarStyleChanged(object sender, ScaleBarStyle style);

	/// <summary>
	/// Delegate for SignificantDigitsChanged event. This event delegate is used to signal that a
	/// change was made to the significant digits property of the scale bar.
	/// </summary>
	/// <param name="sender">sender must be a ScaleBarConfigurator</param>
	/// <param name="significantDigits">the new significant digits value for the scale bar</param>
	public delegate void OnSignificantDigitsChanged(object sender, int significantDigits);

	/// <summary>
	/// Delegate for LabelTextChanged event. This event delegate is used to signal that a change
	/// was made to the scale bar's label text.
	/// </summary>
	/// <param name="sender">sender must be a ScaleBarConfigurator</param>
	/// <param name="labelText">the new label text value</param>
	public delegate void OnLabelTextChanged(object sender, string labelText);

	/// <summary>
	/// Delegate for BarColorChanged event. This event delegate is used to signal that a change
	/// was made to the scale bar's bar color.
	/// </summary>
	/// <param name="sender">sender must be a ScaleBarConfigurator</param>
	/// <param name="chosenColor">the new bar color value</param>
	public delegate void OnBarColorChanged(object sender, Color chosenColor);

	/// <summary>
	/// Delegate for ForeColorChanged event. This event delegate is used to signal that a change
	/// was made to the scale bar's fore color.
	/// </summary>
	/// <param name="sender">sender must be a ScaleBarConfigurator</param>
	/// <param name="chosenColor">the new fore color value</param>
	public delegate void OnForeColorChanged(object sender, Color chosenColor);
	#endregion delegates

	#region member variables
	private OnScaleBarUnitConversionGroupChanged onScaleBarUnitConversionGroupChanged;
	private OnScaleBarStyleChanged onScaleBarStyleChanged;
	private OnSignificantDigitsChanged onSignificantDigitsChanged;
	private OnLabelTextChanged onLabelTextChanged;
	private OnBarColorChanged onBarColorChanged;
	private OnForeColorChanged onForeColorChanged;
	private DropDownList stylesList = null;
	private ColorPicker barColor = null;
	private DropDownList unitConversionGroupsList = null;
	private TextBox labelTextLargeUnit = null;
	private TextBox labelTextSmallUnit = null;
	private ColorPicker foreColor = null;
	private TextBox significantDigits = null;
	#endregion

	#region overrides
	/// <summary>
	/// This controls creates its UI at runtime because no html exists for this control. 
	/// This creates child controls for the TabPanel item in the BarEditor.
	/// </summary>
	protected override void CreateChildControls()
	{
		this.Controls.Clear();

		// the main table that will serve as the main
		// layout table for this control
		Table tblMain = new Table();
		tblMain.ID = "ScaleBarConfiguratorPanel";
		this.Controls.Add(tblMain);
		#region description row
		// layout the description row
		TableRow trDescription = new TableRow();
		tblMain.Rows.Add(trDescription);

		TableCell tdDescription = new TableCell();
		trDescription.Cells.Add(tdDescription);
		tdDescription.Style[HtmlTextWriterStyle.PaddingBottom] = "6px";
		Label lblDescription = new Label();
		tdDescription.Controls.Add(lblDescription);
		tdDescription.ColumnSpan = 2;
		lblDescription.Text = Resources.ManagerResources.ScaleBarDescription;
		#endregion description row

		#region style row
		trDescription = new TableRow();
		tblMain.Rows.Add(trDescription);
		// set the top left cell - label cell
		tdDescription = new TableCell();
		tdDescription.Width = new Unit(138);
		trDescription.Cells.Add(tdDescription);
		lblDescription = new Label();
		tdDescription.Controls.Add(lblDescription);
		lblDescription.Text = Resources.ManagerResources.ScaleBarStylePrompt;

		// set the top right cell - list containing scale bar styles
		tdDescription = new TableCell();
		tdDescription.HorizontalAlign = HorizontalAlign.Left;
		tdDescription.Style[HtmlTextWriterStyle.PaddingLeft] = "16px";
		trDescription.Cells.Add(tdDescription);
		stylesList = new DropDownList();
		stylesList.ID = "stylesList";
		tdDescription.Controls.Add(stylesList);
        #endregion

        #region bar color row
        trDescription = new TableRow();
        tblMain.Rows.Add(trDescription);
        // set the top left cell - label cell
        tdDescription = new TableCell();
        trDescription.Cells.Add(tdDescription);
        lblDescription = new Label();
        tdDescription.Controls.Add(lblDescription);
        lblDescription.Text = Resources.ManagerResources.BarColorPrompt;

        // set the top right cell - bar color picker
        tdDescription = new TableCell();
        tdDescription.HorizontalAlign = HorizontalAlign.Left;
        tdDescription.Style[HtmlTextWriterStyle.PaddingTop] = "6px";
        trDescription.Cells.Add(tdDescription);
        barColor = new ColorPicker();
        barColor.ID = "barColor";
        barColor.ShowColorNames = false;
        barColor.DisplayText = string.Empty; 
        barColor.BackColor = System.Drawing.Color.White;
        tdDescription.Controls.Add(barColor);
        #endregion

        #region unit row
		trDescription = new TableRow();
		tblMain.Rows.Add(trDescription);
		// set the second left cell - label
		tdDescription = new TableCell();
		trDescription.Cells.Add(tdDescription);
		lblDescription = new Label();
		tdDescription.Controls.Add(lblDescription);
		lblDescription.Text = Resources.ManagerResources.UnitsPrompt;

		// set the second right cell - list containing unit groups
		tdDescription = new TableCell();
		tdDescription.HorizontalAlign = HorizontalAlign.Left;
		tdDescription.Style[HtmlTextWriterStyle.PaddingLeft] = "16px";
		trDescription.Cells.Add(tdDescription);
		unitConversionGroupsList = new DropDownList();
		unitConversionGroupsList.ID = "unitConversionGroupsList";
		tdDescription.Controls.Add(unitConversionGroupsList);
        #endregion

        #region label text row
		//set the label text area.
		trDescription = new TableRow();
		tblMain.Rows.Add(trDescription);
		// set the top left cell - label cell
		tdDescription = new TableCell();
		trDescription.Cells.Add(tdDescription);
		lblDescription = new Label();
		tdDescription.Controls.Add(lblDescription);
		lblDescription.Text = Resources.ManagerResources.LabelTextPrompt;

		// set the top right cell - label text boxes
		tdDescription = new TableCell();
		tdDescription.HorizontalAlign = HorizontalAlign.Left;
		tdDescription.Style[HtmlTextWriterStyle.PaddingLeft] = "16px";
		trDescription.Cells.Add(tdDescription);
		labelTextLargeUnit = new TextBox();
		labelTextLargeUnit.ID = "labelTextLargeUnit";
		labelTextLargeUnit.Width = new Unit(75);
		tdDescription.Controls.Add(labelTextLargeUnit);
		Label lblAnd = new Label();
		lblAnd.Style[HtmlTextWriterStyle.PaddingLeft] = lblAnd.Style[HtmlTextWriterStyle.PaddingRight] = "3px";
		lblAnd.Text = Resources.ManagerResources.And;
		tdDescription.Controls.Add(lblAnd);
		labelTextSmallUnit = new TextBox();
		labelTextSmallUnit.ID = "labelTextSmallUnit";
		labelTextSmallUnit.Width = new Unit(75);
		tdDescription.Controls.Add(labelTextSmallUnit);
        #endregion

        #region fore color row
        trDescription = new TableRow();
        tblMain.Rows.Add(trDescription);
        // set the top left cell - label cell
        tdDescription = new TableCell();
        trDescription.Cells.Add(tdDescription);
        lblDescription = new Label();
        tdDescription.Controls.Add(lblDescription);
        lblDescription.Text = Resources.ManagerResources.TextColorPrompt;

        // set the top right cell - fore color picker
        tdDescription = new TableCell();
        tdDescription.HorizontalAlign = HorizontalAlign.Left;
        tdDescription.Style[HtmlTextWriterStyle.PaddingTop] = "6px";
        trDescription.Cells.Add(tdDescription);
        foreColor = new ColorPicker();
        foreColor.ID = "foreColor";
        foreColor.ShowColorNames = false;
        foreColor.DisplayText = string.Empty;
        foreColor.BackColor = System.Drawing.Color.White;
        tdDescription.Controls.Add(foreColor);
        #endregion

        #region significant digits row
		//set the significant digits text area.
		trDescription = new TableRow();
		tblMain.Rows.Add(trDescription);
		// set the top left cell - label cell
		tdDescription = new TableCell();
		trDescription.Cells.Add(tdDescription);
		lblDescription = new Label();
		tdDescription.Controls.Add(lblDescription);
		lblDescription.Text = Resources.ManagerResources.SignificantDigitsPrompt;

		// set the top right cell - significant digits text box
		tdDescription = new TableCell();
		tdDescription.HorizontalAlign = HorizontalAlign.Left;
		tdDescription.Style[HtmlTextWriterStyle.PaddingLeft] = "16px";
		trDescription.Cells.Add(tdDescription);
		significantDigits = new TextBox();
		significantDigits.ID = "significantDigits";
		significantDigits.Width = new Unit(25);
		significantDigits.MaxLength = 2;
		tdDescription.Controls.Add(significantDigits);
		#endregion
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
	/// Overridden PreRender.
	/// </summary>
	/// <param name="e">EventArgs</param>
	protected override void OnPreRender(EventArgs e)
	{
		base.OnPreRender(e);

		// stop the registration of control scripts when in an async postback
		if (!this.IsAsync)
		{
			stylesList.Items.Add(new ListItem(Resources.ManagerResources.ScaleBarStyleAlternating, ScaleBarStyle.Alternating.ToString()));
			stylesList.Items.Add(new ListItem(Resources.ManagerResources.ScaleBarStyleDoubleAlternating, ScaleBarStyle.DoubleAlternating.ToString()));
			stylesList.Items.Add(new ListItem(Resources.ManagerResources.ScaleBarStyleSingleDivision, ScaleBarStyle.SingleDivisions.ToString()));
			stylesList.Items.Add(new ListItem(Resources.ManagerResources.ScaleBarStyleScaleline, ScaleBarStyle.Scaleline.ToString()));

			unitConversionGroupsList.Items.Add(new ListItem(Resources.ManagerResources.UnitGroupMilesFeet, ScaleBarUnitConversionGroup.MilesFeet.ToString()));
			unitConversionGroupsList.Items.Add(new ListItem(Resources.ManagerResources.UnitGroupKilometerMeter, ScaleBarUnitConversionGroup.KilometerMeter.ToString()));

			barColor.ChosenColor = ((Scalebar != null && Scalebar.BarColor != System.Drawing.Color.Empty) ? Scalebar.BarColor : System.Drawing.Color.Black); // set them to black
			foreColor.ChosenColor = ((Scalebar != null && Scalebar.ForeColor != System.Drawing.Color.Empty) ? Scalebar.ForeColor : System.Drawing.Color.Black);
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

        System.Web.UI.ScriptManager.RegisterStartupScript(this, typeof(ScaleBarConfigurator), this.ID + "_startup", sb.ToString(), true);

	}

	/// <summary>
	/// Gets the createing extender script code.
	/// </summary>
	/// <returns>The additions to the script needed to create the extender</returns>
	private string GetExtenderScript()
	{
		StringBuilder sb = new StringBuilder();
        sb.AppendFormat("$create(ESRI.ADF.UI.ScaleBarConfigurator,{{" +
            "\"callbackFunctionString\":\"{1}\"," +
            "\"stylesListID\":\"{2}\"," +
            "\"unitConversionGroupsListID\":\"{3}\"," +
            "\"labelTextLargeUnitID\":\"{4}\"," +
            "\"labelTextSmallUnitID\":\"{5}\"," +
            "\"significantDigitsID\":\"{6}\"," +
            "\"resMiles\":\"{7}\"," +
            "\"resFeet\":\"{8}\"," +
            "\"resKm\":\"{9}\"," +
            "\"resM\":\"{10}\"," +
            "\"scaleBarInstance\":{11}," +
            "\"defaultScaleBarRepresentation\":{12}" +
            "}}, null, {{\"barColor\":\"{13}\",\"foreColor\":\"{14}\"}}, $get('{0}'));", 
            this.ClientID, 
            this.CallbackFunctionString,
            stylesList.ClientID,
            unitConversionGroupsList.ClientID,
            labelTextLargeUnit.ClientID,
            labelTextSmallUnit.ClientID,
            significantDigits.ClientID,
            Resources.ManagerResources.Miles,
            Resources.ManagerResources.Feet,
            Resources.ManagerResources.Kilometers,
            Resources.ManagerResources.Meters,
            ScaleBarToJSON(Scalebar),
            ScaleBarToJSON(null /*default scalebar*/),
            barColor.ClientID,
            foreColor.ClientID
        );

		return sb.ToString();
	}

	private string ScaleBarToJSON(ScaleBar scaleBar)
    {
        if (scaleBar == null)
            scaleBar = new ScaleBar();

        Dictionary<string, object> scaleBarSerialized = new Dictionary<string, object>();
        scaleBarSerialized.Add("BarColor", colorToString(scaleBar.BarColor));
        scaleBarSerialized.Add("ForeColor", colorToString(scaleBar.ForeColor));
        scaleBarSerialized.Add("LabelText", scaleBar.LabelText);
        scaleBarSerialized.Add("ScaleBarStyle", scaleBar.ScaleBarStyle);
        scaleBarSerialized.Add("ScaleBarUnitConversionGroup", scaleBar.ScaleBarUnitConversionGroup);
        scaleBarSerialized.Add("SignificantDigits", scaleBar.SignificantDigits);
        JavaScriptSerializer jss = new JavaScriptSerializer();
        return jss.Serialize(scaleBarSerialized);
    }

    /// <summary>
    /// Converts a non-null color to string. Note that this is a special version of
    /// converting to string. In the regular color.ToString the form of the string is
    /// Color [red], and there is no ability to deserialize using the same ToString.
    /// This toString forces a deserializable string either in the form of the
    /// color named or in the form #aarrggbb (for html colors)
    /// </summary>
    /// <param name="color">The color.</param>
    /// <returns>A deserializable string for the color</returns>
    private string colorToString(Color color)
    {
        if (color == Color.Empty)
            color = Color.Black;
        return (color.IsNamedColor ? color.Name : string.Format("#{0:x}", color.ToArgb()));
    }
	#endregion overrides

	#region properties
	/// <summary>
	/// Scalebar to be used for configuration.
	/// </summary>
	public ScaleBar Scalebar
	{
		get { return _scaleBar; }
		set { _scaleBar = value; }
	}
	private ScaleBar _scaleBar = null;
	#endregion properties

	#region callback
	/// <summary>
	/// get the callback result, must be overridden
	/// to get callback functionality.
	/// </summary>
	public override string GetCallbackResult()
	{
		// parse the callback event argument into this event and its arguments
		NameValueCollection args = CallbackUtility.ParseStringIntoNameValueCollection(this.CallbackEventArgument);
		string eventArg = args["EventArg"];
		switch (eventArg)
		{
			case "scaleBarStyleChanged":
				//Get the selected state
				string scaleBarStyle = args["scaleBarStyle"];
				ScaleBarStyle scaleBarStyleVal = (ScaleBarStyle)Enum.Parse(typeof(ScaleBarStyle), scaleBarStyle);
				if (onScaleBarStyleChanged != null) onScaleBarStyleChanged(this, scaleBarStyleVal);
				break;

			case "barColorChanged":
				//Get the selected state
				string barColorString = args["barColor"];
				Color barColorVal = ColorTranslator.FromHtml(barColorString);
				if (onBarColorChanged != null) onBarColorChanged(this, barColorVal);
				break;

			case "scaleBarUnitConversionGroupChanged":
				//Get the selected state
				string scaleBarUnitConversionGroup = args["scaleBarUnitConversionGroup"];
				ScaleBarUnitConversionGroup unitGroupVal = (ScaleBarUnitConversionGroup)Enum.Parse(typeof(ScaleBarUnitConversionGroup), scaleBarUnitConversionGroup);
				if (onScaleBarUnitConversionGroupChanged != null) onScaleBarUnitConversionGroupChanged(this, unitGroupVal);
				break;

			case "labelTextChanged":
				//Get the new text string
				string newText = args["labelText"];
                newText = newText.Replace("__amp__", "&");
                if (onLabelTextChanged != null) onLabelTextChanged(this, newText);
				break;

			case "foreColorChanged":
				//Get the selected state
				string foreColorString = args["foreColor"];
				Color foreColorVal = ColorTranslator.FromHtml(foreColorString);
				if (onForeColorChanged != null) onForeColorChanged(this, foreColorVal);
				break;

			case "significantDigitsChanged":
				//Get the selected state
				string digits = args["significantDigits"];
				int sigDigits = 0;
				if (int.TryParse(digits, out sigDigits))
				{
					if (onSignificantDigitsChanged != null) onSignificantDigitsChanged(this, sigDigits);
				}
				break;
		}
		return base.GetCallbackResult();
	}
	#endregion callback
}
