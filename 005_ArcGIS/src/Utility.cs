using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;

/// <summary>
/// Common helper functions used by the pages and controls of the application.
/// </summary>
public static class Utility
{
    // finds the version in a register directive or tag prefix entry, e.g. "ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.3.0.1770"
    private const string adfVersionPattern = @"ESRI\.ArcGIS\.ADF[\w\.]*\s*,\s*Version\s*=\s*(?<major>\d+)\.(?<minor>\d+)";

    // finds the language of the page directive, e.g. <%@ Page Language="C#" ... %>
    private const string pageLanguagePattern = @"<%@\s*Page\b[^>]*?\bLanguage\s*=\s*[""']?(?<language>[^""'\s%]+)";

    /// <summary>
    /// Gets the value of the attribute of a node, or null when the node has no such attribute.
    /// </summary>
    public static string GetXmlAttribute(XmlNode node, string attributeName)
    {
        XmlAttribute attribute = node.Attributes[attributeName];
        return (attribute != null) ? attribute.Value : null;
    }

    /// <summary>
    /// Gets the value of the attribute of a node as a boolean; false when the attribute is missing or not a boolean.
    /// </summary>
    public static bool GetXmlAttributeAsBool(XmlNode node, string attributeName)
    {
        bool value;
        return bool.TryParse(GetXmlAttribute(node, attributeName), out value) && value;
    }

    /// <summary>
    /// Escapes a string so that it can be placed inside a quoted javascript string literal.
    /// </summary>
    public static string MakeStringJavascriptSafe(string value)
    {
        return HttpUtility.JavaScriptStringEncode(value);
    }

    /// <summary>
    /// Serializes an exception (with its inner exceptions) as a JSON object literal.
    /// </summary>
    public static string GetExceptionAsJSON(Exception ex)
    {
        return new JavaScriptSerializer().Serialize(ExceptionToDictionary(ex));
    }

    private static Dictionary<string, object> ExceptionToDictionary(Exception ex)
    {
        if (ex == null) return null;

        Dictionary<string, object> exception = new Dictionary<string, object>();
        exception.Add("Message", ex.Message);
        exception.Add("ExceptionType", ex.GetType().FullName);
        exception.Add("StackTrace", ex.StackTrace);
        exception.Add("InnerException", ExceptionToDictionary(ex.InnerException));
        return exception;
    }

    /// <summary>
    /// Gets the version of the ADF web controls assembly in use (e.g. 9.3.0.1770), as written in register directives.
    /// </summary>
    public static string GetADFVersion()
    {
        return typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.Map).Assembly.GetName().Version.ToString();
    }

    /// <summary>
    /// Gets a JSON object literal that maps the ID of each control to its client ID.
    /// </summary>
    public static string GetWebControlsClientIDs_JSON(List<Control> controls)
    {
        Dictionary<string, string> clientIDs = new Dictionary<string, string>();
        foreach (Control control in controls)
        {
            // the client ID is read first: it gives an ID to a control that has none yet
            string clientID = control.ClientID;
            clientIDs[control.ID] = clientID;
        }
        return new JavaScriptSerializer().Serialize(clientIDs);
    }

    /// <summary>
    /// Selects the item of the list with the given text, if any.
    /// </summary>
    public static void SelectDropDownListItemByText(DropDownList list, string text)
    {
        SelectDropDownListItem(list, list.Items.FindByText(text));
    }

    /// <summary>
    /// Selects the item of the list with the given value, if any.
    /// </summary>
    public static void SelectDropDownListItemByValue(DropDownList list, string value)
    {
        SelectDropDownListItem(list, list.Items.FindByValue(value));
    }

    private static void SelectDropDownListItem(DropDownList list, ListItem item)
    {
        if (item == null) return;

        list.ClearSelection();
        item.Selected = true;
    }

    /// <summary>
    /// Gets the major and minor version (e.g. 9.2) of the ADF registered by a web application: from the register
    /// directives of its page, or else from the tag prefixes of its web.config. Empty when none is found.
    /// </summary>
    public static string GetVersionOfAdfInWebApplication(string websitePhysicalPath, string aspxFileName)
    {
        string[] files = { Path.Combine(websitePhysicalPath, aspxFileName), Path.Combine(websitePhysicalPath, "web.config") };
        foreach (string file in files)
        {
            Match match = File.Exists(file) ? Regex.Match(File.ReadAllText(file), adfVersionPattern, RegexOptions.IgnoreCase) : Match.Empty;
            if (match.Success)
            {
                return string.Format("{0}.{1}", match.Groups["major"].Value, match.Groups["minor"].Value);
            }
        }
        return string.Empty;
    }

    /// <summary>
    /// Gets the language (e.g. C# or VB) of the page directive of a web application's page. Empty when not found.
    /// </summary>
    public static string GetLanguageUsedInWebApplication(string websitePhysicalPath, string aspxFileName)
    {
        string aspxFilePath = Path.Combine(websitePhysicalPath, aspxFileName);
        if (!File.Exists(aspxFilePath)) return string.Empty;

        Match match = Regex.Match(File.ReadAllText(aspxFilePath), pageLanguagePattern, RegexOptions.IgnoreCase);
        return match.Groups["language"].Value;
    }

    /// <summary>
    /// Gets the name of the images folder of a web application as it is spelled on disk ("images" when there is none yet).
    /// </summary>
    public static string GetImagesSubFolder(string websitePhysicalPath)
    {
        const string imagesFolder = "images";
        if (Directory.Exists(websitePhysicalPath))
        {
            foreach (string directory in Directory.GetDirectories(websitePhysicalPath))
            {
                string name = Path.GetFileName(directory);
                if (string.Compare(name, imagesFolder, true) == 0) return name;
            }
        }
        return imagesFolder;
    }

    /// <summary>
    /// Gets the application relative location of the help file (e.g. /Help/index.htm) for the browser's language,
    /// falling back to the parent language and then to the default help folder; localized help folders are
    /// named like localized themes (Help.fr-fr, Help.fr).
    /// </summary>
    public static string GetHelpFileLocation()
    {
        const string helpFileFormat = "/Help{0}/index.htm";
        string locale = LocaleUtility.GetBrowserLocale();

        while (!locale.Equals(LocaleUtility.DefaultLocale))
        {
            string helpFile = string.Format(helpFileFormat, "." + locale);
            if (File.Exists(HttpContext.Current.Server.MapPath("~" + helpFile))) return helpFile;
            locale = LocaleUtility.GetParentLocale(locale);
        }
        return string.Format(helpFileFormat, string.Empty);
    }

    /// <summary>
    /// Brings a zero based page number back within the pages that hold the items (e.g. after the last item of
    /// the last page has been deleted).
    /// </summary>
    public static int EnsureCorrectPagination(int totalItems, int pageSize, int pageNumber)
    {
        int lastPage = Math.Max(0, (totalItems + pageSize - 1) / pageSize - 1);
        return Math.Max(0, Math.Min(pageNumber, lastPage));
    }
}
