using System;
using System.Web;
using System.IO;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.DataSources;

/// <summary>
/// This class provides utility funtions to get the virtual paths, physical paths etc of the arcgis server instance
/// </summary>
public class AGSInstanceUtil
{

    /// <summary>
    /// Gets the virtual path of the explorer directory
    /// </summary>
    public static string GetExplorerVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceUrlPath();
        if (String.IsNullOrEmpty(arcgisPath))
        {
            return String.Empty;
        }

        return String.Format("{0}{1}/", arcgisPath, AppSettings.ExplorerRoot);
    }

    /// <summary>
    /// Gets the virtual path of the KML directory
    /// </summary>
    public static string GetKMLVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceUrlPath();
        if (String.IsNullOrEmpty(arcgisPath))
        {
            return String.Empty;
        }

        return String.Format("{0}{1}/",arcgisPath,AppSettings.KMLRoot);
    }


    /// <summary>
    /// Gets the virtual path of the security directory
    /// </summary>
    public static string GetSecurityVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceName();
        return String.Format("/{0}/{1}/", arcgisPath, AppSettings.SecurityRoot);
    }

    public static string GetRestVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceName();
        return String.Format("/{0}/{1}/", arcgisPath, AppSettings.RestRoot);
    }

    /// <summary>
    /// Gets the virtual path of the services directory
    /// </summary>
    public static string GetServicesRoot()
    {
        string arcgisPath = GetArcGISInstanceUrlPath();
        if (String.IsNullOrEmpty(arcgisPath))
        {
            return String.Empty;
        }

        return String.Format("{0}{1}/", arcgisPath, AppSettings.ServicesRoot);
    }

    /// <summary>
    /// Gets the virtual path of the services directory
    /// </summary>
    public static string GetServicesVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceName();
        return String.Format("/{0}/{1}/", arcgisPath, AppSettings.ServicesRoot);
    }
    /// <summary>
    /// Gets the virtual path of the mobile directory
    /// </summary>
    public static string GetMobileRoot()
    {
        string arcgisPath = GetArcGISInstanceUrlPath();
        if (String.IsNullOrEmpty(arcgisPath))
        {
            return String.Empty;
        }

        return String.Format("{0}{1}/", arcgisPath, AppSettings.MobileRoot);
    }

    /// <summary>
    /// Gets the virtual path of the mobile directory
    /// </summary>
    public static string GetMobileVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceName();
        return String.Format("/{0}/{1}/", arcgisPath, AppSettings.MobileRoot);
    }

    /// <summary>
    /// Gets the virtual path of the tokens directory
    /// </summary>
    public static string GetTokensVirtualPath()
    {
        string arcgisPath = GetArcGISInstanceName();
        return String.Format("/{0}/{1}/", arcgisPath, AppSettings.TokensRoot);
    }

    /// <summary>
    /// Gets the physical path of the services directory
    /// </summary>
    public static string GetServicesPhysicalPath()
    {
        string arcgisPath = GetAGSInstancePhysicalPath();
        return String.Format("{0}{1}\\", arcgisPath, AppSettings.ServicesRoot);
    }

    /// <summary>
    /// Gets the physical path of the KML directory
    /// </summary>
    public static string GetKMLPhysicalPath()
    {
        string arcgisPath = GetAGSInstancePhysicalPath();
        return String.Format("{0}{1}\\", arcgisPath, AppSettings.KMLRoot);
    }

    /// <summary>
    /// Gets the physical path of the explorer directory
    /// </summary>
    public static string GetExplorerPhysicalPath()
    {
        string arcgisPath = GetAGSInstancePhysicalPath();
        return String.Format("{0}{1}\\", arcgisPath, AppSettings.ExplorerRoot);
    }

    /// <summary>
    /// Gets the physical path of the security directory
    /// </summary>
    public static string GetSecurityPhysicalPath()
    {
        string arcgisPath = GetAGSInstancePhysicalPath();
        return String.Format("{0}{1}\\", arcgisPath, AppSettings.SecurityRoot);
    }

    public static string GetRestPhysicalPath()
    {
        string arcgisPath = GetAGSInstancePhysicalPath();
        return String.Format("{0}{1}\\", arcgisPath, AppSettings.RestRoot);
    }
    private static ISite _servicesWebApp = null;
    private static object lockObj = new object();

    /// <summary>
    /// Gets the DataSourceService.WebApplication for the services directory
    /// This will return the cached DataSourceService.WebApplication object if exists, else
    /// builds a new object
    /// </summary>
    public static ISite GetWebApplicationForServicesDirectory()
    {
        if (_servicesWebApp == null)
        {
            lock (lockObj)
            {
                if (_servicesWebApp == null)
                {
                    string vPath = AGSInstanceUtil.GetServicesVirtualPath();
                    _servicesWebApp = GenerateSite(vPath, AppSettings.ServicesRoot);
                }
            }
        }

        return _servicesWebApp;
    }

    private static ISite _tokensWebApp = null;

    /// <summary>
    /// Gets the DataSourceService.WebApplication for the tokens directory
    /// This will return the cached DataSourceService.WebApplication object if exists, else
    /// builds a new object
    /// </summary>
    public static ISite GetWebApplicationForTokensDirectory()
    {
        if (_tokensWebApp == null)
        {
            lock (lockObj)
            {
                if (_tokensWebApp == null)
                {
                    string vPath = AGSInstanceUtil.GetTokensVirtualPath();
                    _tokensWebApp = GenerateTokenSite(vPath, AppSettings.TokensRoot);
                }
            }
        }

        return _tokensWebApp;
    }

    private static ISite _restWebApp = null;

    /// <summary>
    /// Gets the DataSourceService.WebApplication for the rest directory
    /// This will return the cached DataSourceService.WebApplication object if exists, else
    /// builds a new object
    /// </summary>
    public static ISite GetWebApplicationForRestDirectory()
    {
        if (_restWebApp == null)
        {
            lock (lockObj)
            {
                if (_restWebApp == null)
                {
                    string vPath = AGSInstanceUtil.GetRestVirtualPath();
                    _restWebApp = GenerateRestSite(vPath, AppSettings.RestRoot);
                }
            }
        }

        return _restWebApp;
    }


    /// <summary>
    /// Gets a writable copy of the DataSourceService.WebApplication for the services directory
    /// </summary>
    public static ISite GetClonedWritableSiteObjectForServicesDirectory()
    {
        ISite siteToClone = AGSInstanceUtil.GetWebApplicationForServicesDirectory();
        Site clonedSite = new Site();
        clonedSite.Host = siteToClone.Host;
        clonedSite.HttpScheme = siteToClone.HttpScheme;
        clonedSite.Name = siteToClone.Name;
        clonedSite.Path = siteToClone.Path;
        clonedSite.Port = siteToClone.Port;
        return clonedSite;
    }


    private static ISite _securityWebApp = null;
    private static object lockObj2 = new object();

    /// <summary>
    /// Gets the DataSourceService.WebApplication for the security directory
    /// This will return the cached DataSourceService.WebApplication object if exists, else
    /// builds a new object
    /// </summary>
    public static ISite GetWebApplicationForSecurityDirectory()
    {
        if (_securityWebApp == null)
        {
            lock (lockObj2)
            {
                if (_securityWebApp == null)
                {
                    string vPath = AGSInstanceUtil.GetSecurityVirtualPath();
                    _securityWebApp = GenerateSite(vPath, AppSettings.SecurityRoot);
                }
            }
        }

        return _securityWebApp;
    }

    /// <summary>
    /// Does ArcMap Server Security Manager has security enabled for the current arcgsi ArcMap Server Instance
    /// </summary>
    public static bool IsSecurityEnabled()
    {
        return SecurityHelper.IsSecurityEnabled();
    }

    /// <summary>
    /// Does ArcMap Server Security Manager has security enabled for the current arcgsi ArcMap Server Instance
    /// </summary>
    public static bool IsSecurityEnabled(ISite site)
    {
        return SecurityHelper.IsSecurityEnabled(site);
    }
    /// <summary>
    /// Gets the name of the arcgis server instance from the request url
    /// </summary>
    private static string GetArcGISInstanceName()
    {

        Uri uri = HttpContext.Current.Request.Url;
        string absoluteUri = uri.AbsoluteUri;

        int serverDirIndex = absoluteUri.IndexOf(AppSettings.ManagerRoot, StringComparison.InvariantCultureIgnoreCase);

        if (serverDirIndex > -1)
        {
            string sub = absoluteUri.Substring(0, serverDirIndex - 1);
            int indx = sub.LastIndexOf("/");
            if (indx > -1)
            {
                string retStr = sub.Substring(indx + 1);
                return retStr;
            }
        }
        return string.Empty;
    }

    /// <summary>
    /// Gets the physical path of the arcmap instance
    /// Eg: C:\arcgisserver\directories\arcgissvr\
    /// </summary>
    private static string GetAGSInstancePhysicalPath()
    {
        string physicalPath = HttpContext.Current.Request.PhysicalApplicationPath;
        DirectoryInfo directoryInfo = new DirectoryInfo(physicalPath);
        string agsInstancephysicalPath = directoryInfo.Parent.FullName;
        if (!(agsInstancephysicalPath.EndsWith("\\")))
            agsInstancephysicalPath = agsInstancephysicalPath + "\\";

        return agsInstancephysicalPath;
    }
    /**
     * Gets the virtual path of the agsInstance's directory
     * Eg: http://agsInstance/arcgissvr
     */
    private static string GetArcGISInstanceUrlPath()
    {

        Uri uri = HttpContext.Current.Request.Url;
        string absoluteUri = uri.AbsoluteUri;

        int serverDirIndex = absoluteUri.IndexOf(AppSettings.ManagerRoot, StringComparison.InvariantCultureIgnoreCase);

        if (serverDirIndex > -1)
        {
            string sub = absoluteUri.Substring(0, serverDirIndex);
            if ( !(sub.EndsWith("/") ))
              sub = sub + "/";
            if (uri.IsLoopback)
            {
                sub = ReplaceLocalhostInUrl(sub);
            }
            return sub;
        }
        else
            return string.Empty;
    }

    /// <summary>
    /// Given an url, it attempts to replace the localhost part of the url with 
    /// machine name
    /// </summary>
    private static string ReplaceLocalhostInUrl(string url)
    {
        int srcIndx = url.IndexOf("localhost", StringComparison.InvariantCultureIgnoreCase);
        if (srcIndx < 0)
            return url;
        string part1 = url.Substring(0, srcIndx);
        string part2 = url.Substring(srcIndx + 9);

        return string.Format("{0}{1}{2}", part1, Environment.MachineName.ToLower(), part2);
    }

    /// <summary>
    /// Generates the web application objects to be cached
    /// </summary>
    private static ISite GenerateSite(string vPath, string name)
    {
        Site site = new Site();
        site.Host = Environment.MachineName;
        site.Port = AppSettings.DeployPort;
        site.Path = vPath;
        site.PhysicalPath = HttpContext.Current.Server.MapPath(site.Path);
        site.Name = String.Format("{0}/{1}", GetArcGISInstanceName(), AppSettings.ServicesRoot);
        site.HttpScheme = FindHttpScheme(HttpContext.Current.Request);
        site.ID = System.Guid.NewGuid().ToString();

        return site;
    }

    /// <summary>
    /// Generates the web application objects to be cached
    /// </summary>
    private static ISite GenerateTokenSite(string vPath, string name)
    {
        Site site = new Site();
        site.Host = Environment.MachineName;
        site.Port = AppSettings.DeployPort;
        site.Path = vPath;
        site.PhysicalPath = HttpContext.Current.Server.MapPath(site.Path);
        site.Name = String.Format("{0}/{1}", GetArcGISInstanceName(), AppSettings.TokensRoot);
        site.HttpScheme = FindHttpScheme(HttpContext.Current.Request);
        site.ID = new System.Guid().ToString();

        return site;
    }

    /// <summary>
    /// Generates the web application objects to be cached
    /// </summary>
    private static ISite GenerateRestSite(string vPath, string name)
    {
        Site site = new Site();
        site.Host = Environment.MachineName;
        site.Port = AppSettings.DeployPort;
        site.Path = vPath;
        site.PhysicalPath = HttpContext.Current.Server.MapPath(site.Path);
        site.Name = String.Format("{0}/{1}", GetArcGISInstanceName(), AppSettings.RestRoot);
        site.HttpScheme = FindHttpScheme(HttpContext.Current.Request);
        site.ID = new System.Guid().ToString();

        return site;
    }

    //findScheme from the request url object
    private static string FindHttpScheme(HttpRequest request)
    {
        Uri uri = request.Url;
        string scheme = uri.Scheme;
        string returnScheme = "http://";
        if (scheme.ToLower() != "http")
        {
            returnScheme = "https://";
        }
        return returnScheme;
    }

}
