/*
 * Holds one labelled, editable text setting with help text, and moves it to and from JSON.
 * GetAsJSON writes a flat object with the runtime type name, the fixed fields, any extra entries
 * from GetAdditionalJSON, and a final "Value" entry. GetFromJSONDictionary reads the same keys
 * back, then calls the two virtual hooks in the same order, so derived classes can add fields or
 * change how the value is encoded.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Script.Serialization;
using System.Text;

public class Property
{
    private string _propertyID;
    public string PropertyID
    {
        get { return _propertyID; }
        set { _propertyID = value; }
    }

    private string _labelText;
    public string LabelText
    {
        get { return _labelText; }
        set { _labelText = value; }
    }

    private string _textBoxValue;
    public string TextBoxValue
    {
        get { return _textBoxValue; }
        set { _textBoxValue = value; }
    }

    private string _helpText;
    public string HelpText
    {
        get { return _helpText; }
        set { _helpText = value; }
    }

    private string _parentPropertyPanelClientID;
    public string ParentPropertyPanelClientID
    {
        get { return _parentPropertyPanelClientID; }
        set { _parentPropertyPanelClientID = value; }
    }

    protected JavaScriptSerializer serializer = new JavaScriptSerializer();

    public Property()
    {
    }

    public Property(string propertyID, string lblText, string tBoxValue, string helpText)
    {
        this.PropertyID = propertyID;
        this.LabelText = lblText;
        this.TextBoxValue = tBoxValue;
        this.HelpText = helpText;
    }

    public string GetAsJSON()
    {
        var sb = new StringBuilder();
        sb.Append("{");

        // Each value goes through JavaScriptSerializer, so strings are quoted and escaped and null
        // becomes null. The full type name lets a reader tell derived types apart.
        var typeVal = serializer.Serialize(this.GetType().FullName);
        sb.AppendFormat("\"Type\":{0},", typeVal);

        var propIDVal = serializer.Serialize(this.PropertyID);
        sb.AppendFormat("\"PropertyID\":{0},", propIDVal);

        var lblVal = serializer.Serialize(this.LabelText);
        sb.AppendFormat("\"LabelText\":{0},", lblVal);

        var tBoxVal = serializer.Serialize(this.TextBoxValue);
        sb.AppendFormat("\"TextBoxValue\":{0},", tBoxVal);

        var helpVal = serializer.Serialize(this.HelpText);
        sb.AppendFormat("\"HelpText\":{0},", helpVal);

        // Each fixed entry ends in a comma, so any override must return entries that each end in a
        // comma, because "Value" always follows.
        sb.Append(GetAdditionalJSON());

        // The value entry closes the object, so it must not end in a comma.
        sb.Append(GetValueAsJSON());

        sb.Append("}");

        return sb.ToString();
    }

    public void GetFromJSONDictionary(Dictionary<string, object> dict)
    {
        // Keys that are missing leave the current value untouched. A value that is present but not
        // a string becomes null through the "as" cast.
        if (dict.ContainsKey("PropertyID"))
            this.PropertyID = dict["PropertyID"] as string;
        if (dict.ContainsKey("HelpText"))
            this.HelpText = dict["HelpText"] as string;
        if (dict.ContainsKey("TextBoxValue"))
            this.TextBoxValue = dict["TextBoxValue"] as string;
        if (dict.ContainsKey("LabelText"))
            this.LabelText = dict["LabelText"] as string;

        GetAdditionalFromJSONDictionary(dict);

        // Runs last, so a "Value" key overwrites whatever the "TextBoxValue" key set just above.
        GetValueFromJSONDictionary(dict);
    }

    protected virtual void GetAdditionalFromJSONDictionary(Dictionary<string, object> dict)
    {
    }

    protected virtual void GetValueFromJSONDictionary(Dictionary<string, object> dict)
    {
        if (dict.ContainsKey("Value"))
            this.TextBoxValue = dict["Value"] as string;
    }

    //Meant to be overloaded by derived-classes to place other JSON Key-Values
    protected virtual string GetAdditionalJSON()
    {
        return string.Empty;
    }

    //Meant to be overloaded by derived-classes to provide for custom serialization of the value
    protected virtual string GetValueAsJSON()
    {
        // Writes the text box value a second time under "Value", matching the key that
        // GetValueFromJSONDictionary reads back.
        var valueVal = serializer.Serialize(this.TextBoxValue);
        return string.Format("\"Value\":{0}", valueVal);
    }
}
