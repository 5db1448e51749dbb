using System;
using ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer;
using System.Web;

/// <summary>
/// This class manages the life cycle of an instance of SOMStatusProvider class.
/// However, the instance is Not Serializable.
/// To identify the current server state when the SOM is not available after a failure over,
/// the server log path and the SOM startup time are saved to the application state.
/// </summary>
public abstract class SOMStatusProviderFactory
{
    private static ISOMStatusProvider _provider = null;

    /// <summary>
    /// This is the only method that should be called publically.
    /// Returns an SOMServerStatus object which provides information about the operation status of the server.
    /// </summary>
    public static ISOMServerStatus GetSOMStatus()
    {
        ISOMServerStatus status = null;
        ISOMStatusProvider provider=GetSomStatusProvider();
        if (provider != null)
            status=provider.GetSOMStatusPollResponse();

        return status;
    }

    /// <summary>
    /// This method returns the value for ServerLevel
    /// </summary>
    public static ServerLevel GetSOMServerLevel()
    {
        ServerLevel level = ServerLevel.workgroup;
        ISOMStatusProvider provider = GetSomStatusProvider();
        if (provider != null)
            level = provider.GetSOMServerLevel();
        return level;
    }

    /// <summary>
    /// This method returns the value for ServerEdition
    /// </summary>
    public static ServerEdition GetSOMServerEdition()
    {
        ServerEdition edition = ServerEdition.basic;
        ISOMStatusProvider provider = GetSomStatusProvider();
        if (provider != null)
            edition = provider.GetSOMServerEdition();
        return edition;
    }

    /// <summary>
    /// This method stores two SOM properties (ServerLogPath and StartUpTime) to the server/app
    /// when the server is still available 
    /// so that the ServerLogPath and StartUpTime can be used by 
    /// LockManager to decide if the lock released/acquired is supposed to be for the same SOM
    /// </summary>
    public static void StoreServerInfoForDisconnectedSOM()
    {
        string somLogPath = string.Empty;
        string somStartUpTime = string.Empty;
        ISOMStatusProvider provider = GetSomStatusProvider();
        if (provider != null)
        {
            somLogPath = provider.GetServerLogPath();
            somStartUpTime = provider.GetSOMStartUpTime();
            HttpContext.Current.Application["DisconnectedSOMServerLogPath"] = somLogPath;
            HttpContext.Current.Application["DisconnectedSOMStartTime"] = somStartUpTime;
        }
    }

    /// <summary>
    /// This static method looks up the type named "SOMStatusProvider"
    /// and returns an instance of it, created once and kept for the web application.
    /// Under concurrent requests the lookup may be performed more than once,
    /// which is OK since we just need a single SOMStatusProvider per web application.
    /// </summary>
    private static ISOMStatusProvider GetSomStatusProvider()
    {
        if (_provider == null)
        {

            Type type = Type.GetType("SOMStatusProvider");
            if (type != null)
            {
                _provider = type.Assembly.CreateInstance(type.FullName) as ISOMStatusProvider;
            }
        }
        return _provider;
    }
}
