using System;
using System.Text.RegularExpressions;

/// <summary>
/// Helpers for the markup of a control tag, e.g. &lt;esri:SearchAttributesTask ID="Task1" runat="server" /&gt;.
/// </summary>
public static class ControlTagParsingUtility
{
    /// <summary>
    /// Sets an attribute of the opening tag of the control: replaces its value when the attribute is present,
    /// adds it after the tag name otherwise. Nested markup of the control is left untouched.
    /// </summary>
    /// <param name="tag">The markup of the control.</param>
    /// <param name="propertyName">The attribute name.</param>
    /// <param name="value">The attribute value, already encoded for markup.</param>
    /// <returns>The markup with the attribute set.</returns>
    public static string SetProperty(string tag, string propertyName, string value)
    {
        // the opening tag: '<', the tag name, then attributes (quoted values may hold '>') up to '>'
        Match openingTag = Regex.Match(tag, @"<[\w:\.\-]+(?:""[^""]*""|'[^']*'|[^""'>])*>");
        if (!openingTag.Success) return tag;

        string attribute = string.Format("{0}=\"{1}\"", propertyName, value);
        Regex existing = new Regex(string.Format(@"(?<=\s){0}\s*=\s*(?:""[^""]*""|'[^']*'|[^\s/>]+)", Regex.Escape(propertyName)), RegexOptions.IgnoreCase);

        string newOpeningTag = existing.IsMatch(openingTag.Value)
            ? existing.Replace(openingTag.Value, delegate(Match match) { return attribute; }, 1)
            : Regex.Replace(openingTag.Value, @"^<[\w:\.\-]+", delegate(Match match) { return match.Value + " " + attribute; });

        return tag.Substring(0, openingTag.Index) + newOpeningTag + tag.Substring(openingTag.Index + openingTag.Length);
    }
}
