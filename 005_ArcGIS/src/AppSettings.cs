using System;
using System.Configuration;
using System.IO;
using System.Web;
using System.Reflection;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
using ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration;

/// <summary>
/// This class is a helper around the Configuration class that actually controls the
/// applications .config file.
/// </summary>
public partial class AppSettings
{
    /// <summary>
    /// A store of action types that are mutually exclusive.
    /// </summary>
    private enum ActionType
    {
        /// <summary>None</summary>
        None = 0,

        /// <summary>Settings</summary>
        Settings = 1,

        /// <summary>DataSources</summary>
        DataSources = 2,

        /// <summary>Identity</summary>
        Identity = 3
    }

    /// <summary>
    /// A private readonly constant of the error message that is output when a 
    /// key is not found.
    /// </summary>
    private const string responseStringFormat = "The following '{0}' key could not be found in the Application's web.config file.";

    /// <summary>
    /// Gets the config file physical file path.
    /// </summary>
    /// <param name="action">Type of change that we are being allowed to make.</param>
    /// <returns></returns>
    private static string GetConfigFilePhysicalFilePath(ActionType action)
    {
        string configFilePath;

        switch (action)
        {
            case ActionType.Settings:
                configFilePath = MapPath(AppSettings.ApplicationSettingsConfigurationFile);
                break;
            case ActionType.DataSources:
                configFilePath = MapPath(AppSettings.ConnectionsConfigFile);
                break;
            default:
                return string.Empty;
        }

        if (File.Exists(configFilePath))
            return configFilePath;
        else
            return string.Empty;
    }

    /// <summary>
    /// Gets the config file physical file path.
    /// </summary>
    /// <param name="virtualFilePath">The virtual file path.</param>
    /// <returns></returns>
    public static string MapPath(string virtualFilePath)
    {
        if (HttpContext.Current != null)
            return HttpContext.Current.Server.MapPath(virtualFilePath);
        else
        {
            // This is needed when not running in ASP.Net - when we will probably be running
            // standalone, so the Assembly Path will be relative to the bin directory
            // e.g. /bin/..$configFilePath
            FileInfo location = new FileInfo((Assembly.GetExecutingAssembly().Location));
            return location.DirectoryName + Path.DirectorySeparatorChar + ".." + Path.DirectorySeparatorChar + virtualFilePath;
        }
    }

    /// <summary>
    /// Checks the appSetting.
    /// </summary>
    /// <param name="appSettings"> The App settings.</param>
    /// <param name="key">The key.</param>
    /// <param name="responseString">The response string.</param>
    private static void CheckAppSetting(KeyValueConfigurationElement appSettings, string key, ref string responseString)
    {
        if (appSettings == null)
        {
            // if we don't find the app setting and really want it, we'll 
            // generate the response string
            if (responseString.Length == 0)
                responseString = string.Format(responseStringFormat, key);
            else
                responseString = responseString + "<br />" + string.Format(responseStringFormat, key);
        }
    }
}
