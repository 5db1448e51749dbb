/*
 * Server-side half of the client component ESRI.ADF.UI.PropertyPanel, which shows a list of
 * Property objects. At runtime it renders a hidden, vertically scrollable div and registers a
 * startup script that creates the client component. That script passes the callback function
 * string and the properties as a JSON array. Client callbacks come back through GetCallbackResult,
 * which rebuilds the properties from JSON and, for a propertyChange event, raises PropertyChange.
 * In design mode only the client ID and a caption are drawn.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text;
using System.Web.Script.Serialization;
using System.Collections.Specialized;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;

public class PropertyPanel : ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl, IScriptControl
{
    /// <summary>
    /// A single serializer is shared by all panels and is used to read the callback JSON.
    /// </summary>
    protected static JavaScriptSerializer serializer = new JavaScriptSerializer();
    private List<Property> _Properties = new List<Property>();
    public List<Property> Properties
    {
        get { return _Properties; }
        set { _Properties = value; }
    }

    protected override void RenderContents(HtmlTextWriter writer)
    {
        base.RenderContents(writer);

        if (DesignMode)
        {
            RenderDesignTime(writer);
        }
        else
        {
            RenderRuntime(writer);
        }
    }

    private void RenderDesignTime(HtmlTextWriter writer)
    {
        System.Web.UI.WebControls.Label label = new System.Web.UI.WebControls.Label();
        label.Font.Size = 9;
        label.Font.Name = "Verdana";
        // The design surface shows the client ID on one line and the caption below it, both in 9pt
        // Verdana.
        label.Text = "&nbsp;" + ClientID + "<br>";

        System.Web.UI.WebControls.Label label2 = new System.Web.UI.WebControls.Label();
        label2.Font.Size = 9;
        label2.Font.Name = "Verdana";
        label2.Text = "&nbsp;Property Panel";

        label.RenderControl(writer);
        label2.RenderControl(writer);
    }

    private void RenderRuntime(HtmlTextWriter writer)
    {
        string propertiesJSON = GetPropertiesAsJSON();
        StringBuilder sb = new StringBuilder();
        sb.AppendLine("Sys.Application.add_init(function() {");
        // Doubled braces produce literal braces in the format string. The properties are inserted
        // unquoted because they are already a JSON array. For example, two properties give
        // "properties":[{...},{...}], attached to the element found by $get with the client ID.
        string createString =
         string.Format("$create(ESRI.ADF.UI.PropertyPanel, {{\"callbackFunctionString\":\"{0}\",\"properties\":{1}}}, null, null, $get('{2}'));", CallbackFunctionString, propertiesJSON, ClientID);
        sb.AppendLine(createString);
        sb.AppendLine("});");
        // The key includes the control ID so each panel registers its own script. The final true
        // makes ScriptManager add the script tags.
        ScriptManager.RegisterStartupScript(this, this.GetType(), this.ID + "_startup", sb.ToString(), true);
    }

    public string GetPropertiesAsJSON()
    {
        StringBuilder sb = new StringBuilder();
        sb.Append("[");
        int count = 0;
        if (Properties != null)
        {
            // A comma is added only between items. With 3 properties, counts 0 and 1 append a
            // comma and count 2 (total - 1) does not, giving "[a,b,c]". A null or empty list
            // yields "[]".
            int total = Properties.Count;
            foreach (Property property in Properties)
            {
                sb.Append(property.GetAsJSON());
                if (count != total - 1)
                {
                    sb.Append(",");
                }
                count++;
            }
        }
        sb.Append("]");
        return sb.ToString();
    }


    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        // Each property receives the panel's ClientID during PreRender, which runs before render
        // serializes the properties.
        foreach (Property property in Properties)
            property.ParentPropertyPanelClientID = ClientID;
    }

    protected override HtmlTextWriterTag TagKey
    {
        get { return HtmlTextWriterTag.Div; }
    }

    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        // The panel starts hidden with display:none, and vertical overflow scrolls.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.OverflowY, "auto");
    }

    #region IScriptControl Members

    public IEnumerable<ScriptDescriptor> GetScriptDescriptors()
    {
        // the same client component and properties RenderRuntime passes to $create
        ScriptControlDescriptor descriptor = new ScriptControlDescriptor("ESRI.ADF.UI.PropertyPanel", ClientID);
        descriptor.AddProperty("callbackFunctionString", CallbackFunctionString);
        // AddScriptProperty emits the JSON as script rather than a quoted string, matching the
        // unquoted array RenderRuntime writes.
        descriptor.AddScriptProperty("properties", GetPropertiesAsJSON());
        return new ScriptDescriptor[] { descriptor };
    }

    public IEnumerable<ScriptReference> GetScriptReferences()
    {
        return new ScriptReference[] { new ScriptReference("~/Modules/Applications/javascript/ESRI.ADF.UI.PropertyPanel.js") };
    }

    #endregion

    public override string GetCallbackResult()
    {
        // The callback argument is split into name/value pairs. "EventArg" names the event, and
        // "properties" carries the client's current property list as JSON.
        NameValueCollection sc = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);

        string eventArg = sc["EventArg"];

        string propertiesJSON = sc["properties"];

        // The properties are rebuilt on every callback. Only "propertyChange" raises an event; any
        // other or missing EventArg just returns the current results.
        List<Property> updatedProperties = GetPropertiesFromJSON(propertiesJSON);

        if (!string.IsNullOrEmpty(eventArg))
        {
            switch (eventArg)
            {
                case "propertyChange":
                    string oldValue = sc["oldValue"];
                    string newValue = sc["newValue"];
                    string propertyID = sc["propertyID"];
                    OnPropertyChange(new PropertyChangeEventArgs(propertyID, updatedProperties, oldValue, newValue));
                    break;
            }
        }
        // The returned string is whatever the handlers added to CallbackResults.
        return CallbackResults.ToString();
    }

    protected virtual void OnPropertyChange(PropertyChangeEventArgs args)
    {
        // Handlers live in this private delegate, which the custom accessors of the PropertyChange
        // event add to and remove from.
        if (onPropertyChange != null) onPropertyChange(this, args);
    }

    public delegate void PropertyChangeEventHandler(ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl sender, PropertyChangeEventArgs args);

    PropertyChangeEventHandler onPropertyChange;
    public event PropertyChangeEventHandler PropertyChange
    {
        add { onPropertyChange += value; }
        remove { onPropertyChange -= value; }
    }

    private List<Property> GetPropertiesFromJSON(string propertiesJSON)
    {
        List<Property> properties = new List<Property>();
        if (!string.IsNullOrEmpty(propertiesJSON))
        {
            // JSON arrays deserialize to object[] and JSON objects to Dictionary<string, object>;
            // any other top-level value yields an empty list.
            Object[] properArr = serializer.DeserializeObject(propertiesJSON) as Object[];
            if (properArr != null)
            {
                foreach (Object o in properArr)
                {
                    Dictionary<string, object> dictionaryProperty = o as Dictionary<string, object>;
                    if (dictionaryProperty != null && dictionaryProperty.ContainsKey("Type"))
                    {
                        string propertyType = dictionaryProperty["Type"] as string;
                        // Each item's "Type" string names its Property class. Items without Type,
                        // with an unresolvable type, or with a type that is not a Property are
                        // dropped silently. For example, three items where one has an unknown Type
                        // yield two properties.
                        Type t = Type.GetType(propertyType);
                        if (t != null && typeof(Property).IsAssignableFrom(t))
                        {
                            Property property = t.Assembly.CreateInstance(propertyType) as Property;
                            if (property != null)
                            {
                                // The new instance reads its own values from the same dictionary.
                                property.GetFromJSONDictionary(dictionaryProperty);
                                properties.Add(property);
                            }
                        }
                    }
                }
            }
        }
        return properties;
    }
}

/// <summary>
/// Carries the changed property's ID, its old and new values as strings, and the full property list
/// rebuilt from the client's JSON.
/// </summary>
public class PropertyChangeEventArgs : EventArgs
{
    private string _propertyID;
    private List<Property> _properties;
    private string _oldValue;
    private string _newValue;

    public string PropertyID
    {
        get { return _propertyID; }
        set { _propertyID = value; }
    }
    public List<Property> Properties
    {
        get { return _properties; }
        set { _properties = value; }
    }
    public string OldValue
    {
        get { return _oldValue; }
        set { _oldValue = value; }
    }
    public string NewValue
    {
        get { return _newValue; }
        set { _newValue = value; }
    }
    public PropertyChangeEventArgs(string propertyID, List<Property> properties, string oldVal, string newVal)
    {
        PropertyID = propertyID;
        Properties = properties;
        OldValue = oldVal;
        NewValue = newVal;
    }
}
