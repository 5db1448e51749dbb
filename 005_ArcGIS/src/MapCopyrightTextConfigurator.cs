using System;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using System.Collections.Specialized;
using System.Text;
using System.Web.Script.Serialization;
using Resources;

public class MapCopyrightTextConfigurator : ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl
{
    // web controls

    TextBox txtLabelText = null;
    TextBox txtDescriptionText = null;

    /// <summary>
    /// May stay null; GetExtenderScript then sends the default representation as the current one.
    /// </summary>
    private MapCopyrightText _mapCopyrightText = null;

    public MapCopyrightText MapCopyrightText
    {
        get
        {
            return _mapCopyrightText;
        }
        set
        {
            _mapCopyrightText = value;
        }
    }



    protected override void CreateChildControls()
    {
        // Clearing first stops the controls from being duplicated if creation runs more than once.
        this.Controls.Clear();

        // create the table panel
        Table tableView = new Table();
        tableView.ID = "MapCopyrightTextConfiguratorPanel";
        Controls.Add(tableView);

        TableRow row = new TableRow();
        tableView.Rows.Add(row);

        // break
        TableCell col = new TableCell();
        row.Cells.Add(col);
        col.Style[HtmlTextWriterStyle.PaddingBottom] = "6px";
        col.ColumnSpan = 2;
        Label dummyLable = new Label();
        col.Controls.Add(dummyLable);
        dummyLable.Text = ManagerResources.MapCopyrightTextDescription;

        // next row begin
        row = new TableRow();
        tableView.Rows.Add(row);

        // label text
        col = new TableCell();
        row.Cells.Add(col);

        dummyLable = new Label();
        col.Controls.Add(dummyLable);
        dummyLable.Text = ManagerResources.LabelTextPrompt;

        // label text textbox
        col = new TableCell();
        row.Cells.Add(col);

        txtLabelText = new TextBox();
        // These IDs fix the ClientIDs that GetExtenderScript hands to the client component.
        txtLabelText.ID = "txtLabelText";
        col.Controls.Add(txtLabelText);
        txtLabelText.Width = Unit.Pixel(200);

        // next row begin
        row = new TableRow();
        tableView.Rows.Add(row);

        // description text
        col = new TableCell();
        row.Cells.Add(col);

        dummyLable = new Label();
        col.Controls.Add(dummyLable);
        dummyLable.Text = ManagerResources.DescriptionPrompt;

        // description text textbox
        col = new TableCell();
        row.Cells.Add(col);

        txtDescriptionText = new TextBox();
        txtDescriptionText.TextMode  = TextBoxMode.MultiLine;
        txtDescriptionText.Height    = Unit.Pixel(55);
        txtDescriptionText.ID = "txtDescription";
        col.Controls.Add(txtDescriptionText);
        txtDescriptionText.EnableViewState = false;
        txtDescriptionText.Width = Unit.Pixel(200);
    }

    /// <summary>
    /// The div renders with display:none, so it stays invisible until client code shows it. TagKey
    /// makes the outer element a div.
    /// </summary>
    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }


    protected override HtmlTextWriterTag TagKey
    {
        get { return HtmlTextWriterTag.Div; }
    }

    /// <summary>
    /// ScriptManager.GetCurrent gives null when the page has no ScriptManager, so one is required.
    /// During async postbacks no startup script is registered.
    /// </summary>
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);

        // getting access to the Scriptmanager
        if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            // creating startup script
            RegisterScriptControl();
        }


    }

    /// <summary>
    /// The registration key is the control ID plus "_startup", so each control registers its script
    /// once per page; the final true adds script tags.
    /// </summary>
    private void RegisterScriptControl()
    {
        // create startup script ($create.....)
        StringBuilder scriptText = new StringBuilder();

        // Wrapping the call in Sys.Application.add_init delays component creation until the client
        // application initializes.
        scriptText.AppendLine("Sys.Application.add_init(function() {");
        scriptText.AppendLine(GetExtenderScript());
        scriptText.AppendLine("});");


        // register the script
        ScriptManager.RegisterStartupScript(this, this.GetType(), this.ID + "_startup", scriptText.ToString(),true);
    }

    private string GetExtenderScript()
    {
        StringBuilder extenderScript = new StringBuilder();
        // Doubled braces emit literal JSON braces. {0} is the control's own client ID, passed to
        // $get as the component element, and {4} and {5} are inserted as raw JSON objects, not
        // quoted strings.
        extenderScript.AppendFormat("$create(ESRI.ADF.UI.MapCopyrightTextConfigurator,{{\"callbackFunctionString\":\"{1}\",\"txtLabelTextID\":\"{2}\",\"txtDescriptionTextID\":\"{3}\",\"mapCopyrightInstance\":{4},\"mapCopyrightDefaultRepresentation\":{5}}}, null, null, $get('{0}'));",
                                    this.ClientID,
                                    CallbackFunctionString,
                                    txtLabelText.ClientID,
                                    txtDescriptionText.ClientID,
                                    MapCopyrightToJSON(this.MapCopyrightText),
                                    MapCopyrightToJSON(null));

        return extenderScript.ToString();
    }

    #region ICallback Members

    public delegate void OnLabelTextChanged(object sender, string text);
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

    public delegate void OnDescriptionTextChanged(object sender, string text);
    public event OnDescriptionTextChanged DescriptionTextChanged
    {
        add
        {
            onDescriptionTextChanged += value;
        }
        remove
        {
            onDescriptionTextChanged -= value;
        }
    }

    public override string GetCallbackResult()
    {
        // Parses _callbackArg into name/value pairs. EventArg picks the handler, and unknown
        // values do nothing.
        NameValueCollection callbackParameters = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);

        string callBackArgType = callbackParameters["EventArg"];
        switch (callBackArgType)
        {
            case "labelTextChanged":
                {
                    // handle label text changed
                    string labelText = callbackParameters["text"];
                    // The callback text arrives with "&" encoded as "__amp__". If the text
                    // parameter is missing, Replace throws on null.
                    labelText = labelText.Replace("__amp__", "&");
                    if (onLabelTextChanged != null)
                        onLabelTextChanged(this, labelText);
                    break;
                }
            case "descriptionTextChanged":
                {
                    // handle description text changed
                    string descriptionText = callbackParameters["text"];
                    descriptionText = descriptionText.Replace("__amp__", "&");
                    if (onDescriptionTextChanged != null)
                        onDescriptionTextChanged(this, descriptionText);
                    break;
                }
            default:
                break;
        }
        // Returns the accumulated CallbackResults whether or not an event fired.
        return CallbackResults.ToString();
    }

    /// <summary>
    /// Backing delegates for the custom event accessors; null until a handler subscribes.
    /// </summary>
    private OnLabelTextChanged onLabelTextChanged;
    private OnDescriptionTextChanged onDescriptionTextChanged;

    #endregion

    private string MapCopyrightToJSON(MapCopyrightText mct)
    {
        // A null argument is replaced by a new MapCopyrightText, which produces the default
        // representation.
        if (mct == null)
            mct = new MapCopyrightText();

        StringBuilder sb = new StringBuilder();
        JavaScriptSerializer serializer = new JavaScriptSerializer();

        sb.Append("{");

        // text
        string text = string.IsNullOrEmpty(mct.Text ) ? ManagerResources.Copyright : mct.Text;
        string jsonText = serializer.Serialize(text);
        sb.AppendFormat("\"Text\":{0},", jsonText);

        // copyrighttext
        jsonText = serializer.Serialize(mct.CopyrightText);
        sb.AppendFormat("\"CopyrightText\":{0}", jsonText);

        sb.Append("}");

        return sb.ToString();
    }
}
