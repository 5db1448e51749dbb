using System;
using System.Configuration;

/// <summary>
/// The settings of the application, each read from the appSettings key of the .config file
/// that has the name of the property.
/// </summary>
public partial class AppSettings
{
    #region Configuration files (virtual paths, mapped with MapPath by the callers)

    /// <summary>Gets the virtual path of the file that lists the web applications.</summary>
    public static string SitesConfigFile
    {
        get { return GetSetting("SitesConfigFile"); }
    }

    /// <summary>Gets the virtual path of the file that lists the web application templates.</summary>
    public static string TemplatesConfigFile
    {
        get { return GetSetting("TemplatesConfigFile"); }
    }

    /// <summary>Gets the virtual path of the file that lists the task catalogue.</summary>
    public static string TasksConfigFile
    {
        get { return GetSetting("TasksConfigFile"); }
    }

    /// <summary>Gets the virtual path of the file of the server connections (data sources).</summary>
    public static string ConnectionsConfigFile
    {
        get { return GetSetting("ConnectionsConfigFile"); }
    }

    /// <summary>Gets the virtual path of the application builder settings file.</summary>
    public static string ApplicationBuilderConfigFile
    {
        get { return GetSetting("ApplicationBuilderConfigFile"); }
    }

    /// <summary>Gets the virtual path of the site builder settings file.</summary>
    public static string SiteBuilderConfigFile
    {
        get { return GetSetting("SiteBuilderConfigFile"); }
    }

    /// <summary>Gets the virtual path of the application settings file.</summary>
    public static string ApplicationSettingsConfigurationFile
    {
        get { return GetSetting("ApplicationSettingsConfigurationFile"); }
    }

    #endregion

    #region Paths

    /// <summary>Gets the virtual path (ending with /) of the folder of the preview images of the web applications.</summary>
    public static string AppImagesPath
    {
        get { return GetSetting("AppImagesPath"); }
    }

    /// <summary>Gets the physical path of the folder of the preview images of the web applications (AppImagesPath mapped).</summary>
    public static string AppImagesPhyPath
    {
        get { return MapPath(AppImagesPath).TrimEnd('\\', '/'); }
    }

    /// <summary>Gets the virtual path of the data folder of the application.</summary>
    public static string AppDataPath
    {
        get { return GetSetting("AppDataPath"); }
    }

    /// <summary>Gets the virtual path (ending with /) of the folder of the user control tasks.</summary>
    public static string UserControlTasksPath
    {
        get { return GetSetting("UserControlTasksPath"); }
    }

    /// <summary>Gets the virtual path (ending with /) of the folder of the user control task configurators.</summary>
    public static string UserControlTaskConfiguratorsPath
    {
        get { return GetSetting("UserControlTaskConfiguratorsPath"); }
    }

    /// <summary>Gets the application relative path (ending with /) where user control tasks are copied in a web application.</summary>
    public static string UserControlTasksDestinationPath
    {
        get { return GetSetting("UserControlTasksDestinationPath"); }
    }

    /// <summary>Gets the url of the folder of the default north arrow image.</summary>
    public static string DefaultNorthArrowImageFolderPath
    {
        get { return GetSetting("DefaultNorthArrowImageFolderPath"); }
    }

    /// <summary>Gets the file name of the default north arrow image.</summary>
    public static string DefaultNorthArrowFileName
    {
        get { return GetSetting("DefaultNorthArrowFileName"); }
    }

    #endregion

    #region Server folders

    /// <summary>Gets the name of the services folder of the server instance.</summary>
    public static string ServicesRoot
    {
        get { return GetSetting("ServicesRoot"); }
    }

    /// <summary>Gets the name of the rest folder of the server instance.</summary>
    public static string RestRoot
    {
        get { return GetSetting("RestRoot"); }
    }

    /// <summary>Gets the name of the tokens folder of the server instance.</summary>
    public static string TokensRoot
    {
        get { return GetSetting("TokensRoot"); }
    }

    /// <summary>Gets the name of the security folder of the server instance.</summary>
    public static string SecurityRoot
    {
        get { return GetSetting("SecurityRoot"); }
    }

    /// <summary>Gets the name of the KML folder of the server instance.</summary>
    public static string KMLRoot
    {
        get { return GetSetting("KMLRoot"); }
    }

    /// <summary>Gets the name of the explorer folder of the server instance.</summary>
    public static string ExplorerRoot
    {
        get { return GetSetting("ExplorerRoot"); }
    }

    /// <summary>Gets the name of the folder of this application in the server instance.</summary>
    public static string ManagerRoot
    {
        get { return GetSetting("ManagerRoot"); }
    }

    /// <summary>Gets the name of the mobile folder of the server instance.</summary>
    public static string MobileRoot
    {
        get { return GetSetting("MobileRoot"); }
    }

    /// <summary>Gets the port the server folders are deployed on.</summary>
    public static int DeployPort
    {
        get { return Convert.ToInt32(GetSetting("DeployPort")); }
    }

    #endregion

    #region Data sources

    /// <summary>Gets the first data source type name of OGC WMS services.</summary>
    public static string OGC_WMS_EndPoint1
    {
        get { return GetSetting("OGC_WMS_EndPoint1"); }
    }

    /// <summary>Gets the second data source type name of OGC WMS services.</summary>
    public static string OGC_WMS_EndPoint2
    {
        get { return GetSetting("OGC_WMS_EndPoint2"); }
    }

    /// <summary>Gets the data source definition (url) of the online services.</summary>
    public static string ArcGISOnline_EndPoint
    {
        get { return GetSetting("ArcGISOnline_EndPoint"); }
    }

    #endregion

    #region Application behaviour

    /// <summary>Gets whether this application is the web manager of the internet map server edition.</summary>
    public static bool IsArcIMSWebManager
    {
        get { return GetBoolSetting("IsArcIMSWebManager"); }
    }

    /// <summary>Gets the start page of the web applications (default.aspx when empty).</summary>
    public static string StartPageName
    {
        get { return GetSetting("StartPageName"); }
    }

    /// <summary>Gets whether error details are offered on the client.</summary>
    public static bool EnableDetailedMessagesOnClient
    {
        get { return GetBoolSetting("EnableDetailedMessagesOnClient"); }
    }

    /// <summary>Gets whether the user may choose among the templates.</summary>
    public static bool AllowCustomTemplates
    {
        get { return GetBoolSetting("AllowCustomTemplates"); }
    }

    /// <summary>Gets the key of the global resource holding the application title.</summary>
    public static string ApplicationTitleResourceID
    {
        get { return GetSetting("ApplicationTitleResourceID"); }
    }

    /// <summary>Gets whether the services browser closes itself when a service is double clicked.</summary>
    public static bool AutoCloseBrowserOnDoubleClick
    {
        get { return GetBoolSetting("AutoCloseBrowserOnDoubleClick"); }
    }

    /// <summary>Gets the url of the contact link of the about dialog.</summary>
    public static string ContactUsLink
    {
        get { return GetSetting("ContactUsLink"); }
    }

    /// <summary>Gets the url of the logo image.</summary>
    public static string LogoImageUrl
    {
        get { return GetSetting("LogoImageUrl"); }
    }

    /// <summary>Gets the url of the resource center link of the about dialog.</summary>
    public static string ResourceCenterUrl
    {
        get { return GetSetting("ResourceCenterUrl"); }
    }

    /// <summary>Gets the interval of the server status polling; a negative value disables the polling.</summary>
    public static int SOMStatusPollInterval
    {
        get { return Convert.ToInt32(GetSetting("SOMStatusPollInterval")); }
    }

    #endregion

    /// <summary>
    /// Gets the value of an appSettings key (null when the key is missing).
    /// </summary>
    private static string GetSetting(string key)
    {
        return ConfigurationManager.AppSettings[key];
    }

    /// <summary>
    /// Gets the value of an appSettings key as a boolean (false when the key is missing or not a boolean).
    /// </summary>
    private static bool GetBoolSetting(string key)
    {
        bool value;
        return bool.TryParse(GetSetting(key), out value) && value;
    }
}
