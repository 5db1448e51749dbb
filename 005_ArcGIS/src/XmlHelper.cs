using System;
using System.Text;

/// <summary>
/// Encodes text for xml/html markup (&amp; &lt; &gt; &quot; &#39;) and decodes it back.
/// </summary>
public class XmlHelper
{
    /// <summary>
    /// Replaces the markup characters of the text with their entities.
    /// </summary>
    public string Encode(string text)
    {
        return new StringBuilder(text)
            .Replace("&", "&amp;")
            .Replace("<", "&lt;")
            .Replace(">", "&gt;")
            .Replace("\"", "&quot;")
            .Replace("'", "&#39;")
            .ToString();
    }

    /// <summary>
    /// Replaces the entities written by Encode with their characters.
    /// </summary>
    public string Decode(string text)
    {
        return new StringBuilder(text)
            .Replace("&lt;", "<")
            .Replace("&gt;", ">")
            .Replace("&quot;", "\"")
            .Replace("&#39;", "'")
            .Replace("&amp;", "&")
            .ToString();
    }
}
