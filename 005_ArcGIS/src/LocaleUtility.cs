using System;

public class LocaleUtility
{
    public const string DefaultLocale = "default";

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
