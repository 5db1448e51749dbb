/*
 * Extends Property with the name of a client-side JavaScript click function and carries it through
 * the JSON exchanged with the browser: one override writes it and the other reads it back after
 * the base reads its own keys.
 */
using System.Web;
using System.Collections.Generic;
using System.Web.UI;

/// <summary>
/// Summary description for ComplexProperty
/// </summary>
public class ComplexProperty : Property
{
	private string _onClickJavascriptFunction;

	public string OnClickJavascriptFunction
	{
		get { return _onClickJavascriptFunction; }
		set { _onClickJavascriptFunction = value; }
	}

	public ComplexProperty()
	{
	}

	public ComplexProperty(string propertyID, string labelText, string nonEditableValue, string onClickJavascriptFunction, string helpText)
			:base(propertyID, labelText, nonEditableValue, helpText)
	{
		OnClickJavascriptFunction = onClickJavascriptFunction;
	}

	#region JSON (Client serialization)

	protected override string GetAdditionalJSON()
	{
		string jsFuncJSON = serializer.Serialize(OnClickJavascriptFunction);
		// The pair ends in a comma, so more members can follow it.
		return string.Format("\"OnClickJavascriptFunction\":{0},", jsFuncJSON);
	}

	protected override void GetAdditionalFromJSONDictionary(Dictionary<string, object> dict)
	{
		base.GetAdditionalFromJSONDictionary(dict);
		// A missing key keeps the current value; a non-string value becomes null.
		if (dict.ContainsKey("OnClickJavascriptFunction"))
			OnClickJavascriptFunction = dict["OnClickJavascriptFunction"] as string;
	}

	#endregion
}
