using System;
using System.Text.RegularExpressions;

/// <summary>
/// Case insensitive regular expression helpers for the text of pages and control tags.
/// </summary>
public static class RegexUtility
{
    /// <summary>
    /// Finds the first match of the pattern in the text (an unsuccessful match with an empty value when there is none).
    /// </summary>
    public static Match FindFirstSubstring(string text, string pattern)
    {
        return Regex.Match(text, pattern, RegexOptions.IgnoreCase | RegexOptions.Singleline);
    }

    /// <summary>
    /// Replaces every match of the pattern in the text with the replacement, taken literally.
    /// </summary>
    public static string Replace(string text, string pattern, string replacement)
    {
        return Replace(text, pattern, replacement, -1);
    }

    /// <summary>
    /// Replaces at most count matches (all when count is negative) of the pattern in the text with the
    /// replacement, taken literally.
    /// </summary>
    public static string Replace(string text, string pattern, string replacement, int count)
    {
        Regex regex = new Regex(pattern, RegexOptions.IgnoreCase | RegexOptions.Singleline);
        return regex.Replace(text, delegate(Match match) { return replacement; }, count);
    }
}
