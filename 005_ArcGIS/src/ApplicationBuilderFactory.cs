using System;
using System.Configuration;

/// <summary>
/// Hands out the objects that do the web server and file system work for the manager.
/// Everything except the web.config manager runs in the application builder service, reached
/// over the secure tcp remoting channel at the url of the appSetting "ApplicationBuilderServiceUrl"
/// (e.g. tcp://host:port/ApplicationBuilder).
/// </summary>
public static class ApplicationBuilderFactory
{
    private const string ServiceUrlKey = "ApplicationBuilderServiceUrl";

    public static IWebConfigManager GetWebConfigManager()
    {
        return WebConfigManager.Instance;
    }

    public static IWebSiteValidator GetWebSiteValidator()
    {
        return (IWebSiteValidator)GetRemoteApplicationBuilder();
    }

    public static IApplicationBuilder GetApplicationBuilder()
    {
        return (IApplicationBuilder)GetRemoteApplicationBuilder();
    }

    public static IWebServerManager GetWebServerManager()
    {
        return (IWebServerManager)GetRemoteApplicationBuilder();
    }

    /// <summary>
    /// Returns a proxy of the ApplicationBuilder object the service publishes.
    /// </summary>
    private static object GetRemoteApplicationBuilder()
    {
        RemotingChannelHelper.EnsureChannelIsSecure();
        string url = ConfigurationManager.AppSettings[ServiceUrlKey];
        return Activator.GetObject(typeof(ESRI.ArcGIS.ADF.ApplicationBuilder.ApplicationBuilder), url);
    }
}
