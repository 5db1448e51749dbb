using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Web;

/// <summary>
/// A utility class to determine the preferred Theme for a include file
/// </summary>
public class ThemeLocalizer
{
    /// <summary>
    /// The default Theme defined in web.config by the appSetting key "DefaultTheme"
    /// </summary>
    public static string DefaultTheme
    {
        get
        {
            if (string.IsNullOrEmpty(_theme)) _theme = ConfigurationManager.AppSettings["DefaultTheme"];
            return _theme;
        }
    }

    private static string _theme;

    // Maintain a collection of existing theme folders
    private static Dictionary<string, string> _locales = new Dictionary<string, string>();

    /// <summary>
    /// Returns the preferred Theme
    /// </summary>
    /// <returns>the preferred Theme</returns>
    public static string GetTheme()
    {
        // Get the preferred language from the browser
        string locale = LocaleUtility.GetBrowserLocale();

        string theme = null;
        while (theme == null)
        {
            // Thread safe check for the existence of a Theme for the specified browser language
            lock (typeof(ThemeLocalizer))
            {
                if (!_locales.ContainsKey(locale)) loadTheme(locale);
                theme = _locales[locale];
                if (theme == null) _locales.Remove(locale);
            }
            if (theme == null) locale = LocaleUtility.GetParentLocale(locale);
        }

        return theme;
    }

    // Look up the specified locale's theme folder and add to the in-memory collection
    private static void loadTheme(string locale)
    {
        string theme = DefaultTheme;
        if (!locale.Equals(LocaleUtility.DefaultLocale))
        {
            theme = theme + "." + locale;
        }
        string path = HttpContext.Current.Request.MapPath(string.Format("~/App_Themes/{0}", theme));
        if (Directory.Exists(path))
            _locales.Add(locale, theme);
        else
            _locales.Add(locale, null);
    }
}
