/*
 * Checks, against the IIS metabase and the file system, whether a web site described by an ISite
 * can still be edited or whether its name is free for a new site. Both checks take the same path:
 * demand browse permission on the host's W3SVC path, get the site's metabase location from host
 * and port, and demand permission on its Root. They then test the virtual directory named after
 * the site and the physical path supplied by the injected WebServerManager. Each returns false
 * with a status message at the first step that fails, and an exception is logged and also turned
 * into false. The page hashing calls are passed straight to AspxFileVerification.
 */
using System;
using System.IO;
using System.Security.Permissions;
using System.DirectoryServices;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    class WebSiteValidator : IWebSiteValidator
    {
        /// <summary>
        /// Supplies physical paths for sites. It is set once by the constructor and used by both
        /// validation methods.
        /// </summary>
        WebServerManager _webServerManager = null;

        public WebSiteValidator(WebServerManager webserverManager)
        {
            _webServerManager = webserverManager;
        }

        #region IWebSiteValidator Members

        /// <summary>
        /// Succeeds only when the metabase location, the virtual directory named after the site,
        /// and its physical directory all exist. websitePhyPath is filled as soon as the path is
        /// retrieved.
        /// </summary>
        public bool CanSiteBeEdited(ISite site,  out string status,out string websitePhyPath)
        {
            status = string.Empty;
            websitePhyPath = string.Empty;
            try
            {
                string siteLoc = string.Format("IIS://{0}/W3SVC", site.Host);

                //check for code access permissions
                DirectoryServicesPermission dirPermissions = new DirectoryServicesPermission(DirectoryServicesPermissionAccess.Browse, siteLoc);
                dirPermissions.Demand();

                // The port is wrapped in colons, so port 8080 is passed as ":8080:". An empty
                // result ends the check with whatever status GetIISLocation set.
                string siteMetaBasePath = IISHelper.GetIISLocation(site.Host,
                    string.Format(":{0}:", site.Port),
                    out status);

                if (string.IsNullOrEmpty(siteMetaBasePath))
                    return false;

                siteLoc = siteMetaBasePath + "/Root";

                //check for code access permissions
                dirPermissions = new DirectoryServicesPermission(DirectoryServicesPermissionAccess.Browse, siteLoc);

                dirPermissions.Demand();

                if (!IISHelper.VirtualDirectoryExists(siteMetaBasePath + "/Root", site.Name,
                    out status))
                {
                    status = "Virtual Dir has been deleted";
                    return false;
                }
                websitePhyPath = _webServerManager.GetPhysicalPathForSite(site, true, out status);

                // Any non-empty status from GetPhysicalPathForSite counts as failure and is
                // replaced with a generic message.
                if (!string.IsNullOrEmpty(status))
                {
                    status = "Unable to retrieve physical path for site";
                    return false;
                }

                if (!Directory.Exists(websitePhyPath))
                {
                    status = "Physical Directory has been deleted";
                    return false;
                }

            }
            catch (Exception ex)
            {
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + "\r\n"
                                           + ex.StackTrace);
                status = ex.Message;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Succeeds when the name is free. It fails if a virtual directory with the site name
        /// already exists under Root, or if the site's physical directory already exists. When no
        /// metabase location is found for the host and port, no further checks run and the result
        /// is true, with status left as GetIISLocation set it.
        /// </summary>
        public bool ValidateSiteName(ISite site, out string status)
        {
            status = string.Empty;

            try
            {
                string siteLoc = string.Format("IIS://{0}/W3SVC", site.Host);

                //check for code access permissions
                DirectoryServicesPermission dirPermissions = new DirectoryServicesPermission(DirectoryServicesPermissionAccess.Browse, siteLoc);
                dirPermissions.Demand();

                string siteMetaBasePath = IISHelper.GetIISLocation(site.Host, string.Format(":{0}:", site.Port), out status);

                if (!string.IsNullOrEmpty(siteMetaBasePath))
                {
                    siteLoc = siteMetaBasePath + "/Root";

                    //check for code access permissions
                    dirPermissions = new DirectoryServicesPermission(DirectoryServicesPermissionAccess.Browse, siteLoc);

                    dirPermissions.Demand();

                    if (IISHelper.VirtualDirectoryExists(siteMetaBasePath + "/Root", site.Name, out status))
                    {
                        status = "Virtual Dir Exists";
                        return false;
                    }

                    string phyPath = _webServerManager.GetPhysicalPathForSite(site, true, out status);

                    if (!string.IsNullOrEmpty(status))
                    {
                        return false;
                    }

                    if (Directory.Exists(phyPath))
                    {
                        status = "Physical Dir Exists";
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + "\r\n"
                                           + ex.StackTrace);
                status = ex.Message;
                return false;
            }
            return true;
        }

        public bool HasSiteBeenModifiedExternally(string aspxFilePath, string aspxCodeBehindFilePath,
            string hashFilePath)
        {
            return AspxFileVerification.HasAspxFilesModified(aspxFilePath, aspxCodeBehindFilePath, hashFilePath);
        }

        public void HashWebPage(string aspxFilePath, string aspxCodeBehindFilePath, string newSitePhysicalPath)
        {
            AspxFileVerification.HashAspxFile(aspxFilePath, aspxCodeBehindFilePath, newSitePhysicalPath);
        }
        #endregion
    }
}
