using System;
using System.Web;

public class LocaleUtility
{
    public const string DefaultLocale = "default";

    /// <summary>
    /// The browser's preferred language (the first it sends, without its quality value) in lower case, or the
    /// default locale when it sends none or one that is not made of letters, digits and '-'.
    /// </summary>
    public static string GetBrowserLocale()
    {
        string[] userLanguages = HttpContext.Current.Request.UserLanguages;
        string locale = (userLanguages != null && userLanguages.Length > 0) ? userLanguages[0] : null;
        if (string.IsNullOrEmpty(locale)) return DefaultLocale;
        locale = locale.Split(';')[0].ToLower();
        foreach (char c in locale)
        {
            if (!char.IsLetterOrDigit(c) && c != '-') return DefaultLocale;
        }
        return locale;
    }

    /// <summary>
    /// Converts subculture to its corresponding parent culture by keeping the part before the first '-'
    /// For example, en-us converts to en
    /// </summary>
    /// <param name="locale">String representing subculture - ie. en-us</param>
    /// <returns>the parent locale</returns>
    public static string GetParentLocale(string locale)
    {
        // Throw exception if the locale is already the default
        if (locale.Equals(DefaultLocale))
        {
            throw new System.Exception("Cannot find resources for the default locale.");
        }

        // Search for the first '-'
        int pos = locale.IndexOf('-');

        // If found, return the substring preceding it
        if (pos > -1)
            return locale.Substring(0, pos);
        // Otherwise, return the system wide default
        else
            return DefaultLocale;
    }
}
