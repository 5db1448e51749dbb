/*
 * Manages ASP.NET web applications as IIS virtual directories under the Root of the IIS site bound
 * to a host and port, together with the folders that hold their files. Each operation first
 * resolves the IIS location through IISHelper.GetIISLocation from the host and a binding string
 * such as ":80:", then reads the Root's physical path and joins it with the application path, with
 * "/" turned into "\". When the host is another machine, folder paths are rewritten to
 * administrative UNC shares so this process can create, copy or delete the folders itself. Each
 * operation returns a bool and a status message, and many failures are also written to the event
 * log.
 */
#region Using Directives

using System.IO;
using System.DirectoryServices;
using System;
using System.Diagnostics;
using System.Web;
using System.Security.Permissions;

#endregion

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    class WebServerManager : IWebServerManager
    {


        #region IWebServerManager Members

        /// <summary>
        /// Creates a new IIS site and a virtual directory off the root
        /// </summary>
        /// <param name="site">
        /// ISite object providing information on the host name
        /// </param>
		public bool CreateNewSite(ISite site, out string status)
		{
			status = string.Empty;
			// An empty Path or Host returns false with an empty status and changes nothing.
			if (!string.IsNullOrEmpty(site.Path) && !string.IsNullOrEmpty(site.Host))
			{
				string location = string.Empty;
				string iisMachineHostLocation = string.Format("IIS://{0}/W3SVC", site.Host);
				DirectoryServicesPermission permission = new DirectoryServicesPermission(DirectoryServicesPermissionAccess.Browse, iisMachineHostLocation);
				// Demand throws a SecurityException when the caller lacks Browse access to the
				// host's W3SVC node; nothing in this method catches it.
				permission.Demand();

				location = IISHelper.GetIISLocation(site.Host, string.Format(":{0}:", site.Port), out status);

				// Get the physical path
				//
				string siteVroot = GetPhysicalPathForSite(site, false, out status);
				// Only the status of the physical path lookup decides whether to go on. The local
				// form fetched here is what IIS stores, because the host sees its own drive
				// letters; the UNC form fetched next is used only to create the folder from this
				// machine.
				if (!string.IsNullOrEmpty(status))
				{
					return false;
				}

				// Get the correct UNC path from the physical path
				string siteInMachine = GetPhysicalPathForSite(site, true, out status);

				// Create the Site physical path
				//
				if (!Directory.Exists(siteInMachine)) { Directory.CreateDirectory(siteInMachine); }

				// Create site in IIS
				//
				if (IISHelper.CreateVirtualDirectory(location + "/Root", site.Path, siteVroot, out status))
				{
                    // At this point the folder exists and a virtual directory named site.Path
                    // under location/Root points at the host-local path.
                    return true;
				}
			}
        	// A failed CreateVirtualDirectory also ends here, keeping the status it set.
        	return false;
		}

        /// <summary>
        /// Deletes an IIS application
        /// </summary>
        /// <param name="site">
        /// The *Site* object representing the IIS Application.
        /// </param>
		public bool DeleteSite(ISite site, out string status)
        {
			// The virtual directory is removed first and the folder second, so a folder that
			// cannot be deleted belongs to an application that is already gone from IIS.
			string location=string.Empty;
			string iisStatus = string.Empty;
            try
            {

				string iisMachineName = site.Host;

                // Get IIS Location
                location = IISHelper.GetIISLocation(iisMachineName, string.Format(":{0}:", site.Port), out iisStatus);

                if (!string.IsNullOrEmpty(location))
                {
                    string siteName = site.Path;
                    if (IISHelper.DeleteVirtualDirectory(location + "/Root", siteName, out iisStatus))
                    {
                        // Delete physical directory from the site
                        //
                        string phyPath = "";
                        string siteFolderName = "";
                        
                        // Example: Path "maps/app" becomes "maps\app", which is then appended to
                        // the Root's physical path.
                        siteName = siteName.Replace("/", "\\");

                        // Get Physical path
                        if (IISHelper.GetPhysicalPath(location + "/Root", out phyPath, out iisStatus))
                        {
                            siteFolderName = phyPath + "\\" + siteName;
                            siteFolderName = ConvertToUNCPath(site.Host,siteFolderName);

                            try
                            {
                                if (System.IO.Directory.Exists(siteFolderName))
                                {
                                    System.IO.Directory.Delete(siteFolderName, true);
                                }
                            }
                            catch (IOException)
                            {
                                // A first IOException gets one immediate second attempt; if that
                                // also fails, the error is logged and status becomes the
                                // ApplicationInUse text from the ManagerResources global
                                // resources.
                                try
                                {
                                    if (System.IO.Directory.Exists(siteFolderName))
                                    {
                                        System.IO.Directory.Delete(siteFolderName, true);
                                    }
                                }
                                catch (IOException exception)
                                {
                                    System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", exception.Message + "\r\n" + exception.StackTrace);

                                    status = HttpContext.GetGlobalResourceObject("ManagerResources", "ApplicationInUse") as string;
                                    return false;
                                }
                            }
                        }
                    }
                    else
                    {
                        status = iisStatus;
                        return false;
                    }

                }
                else
                {
                    status = iisStatus;
                    return false;
                }
            }

            
            catch (Exception exception)
            {
                // Any other exception, including one from the IIS calls, is logged under the
                // "ArcGIS Server Manager" source and its message is returned as status.
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", exception.Message + "\r\n" + exception.StackTrace);
                status =  exception.Message;
				return false;
            }
            status = string.Empty;
            return true;
        }

        /// <summary>
        /// Restarts an IIS application
        /// </summary>
        /// <param name="site">
        ///	 The *Site* Object reprsenting the IIS Application.
        /// </param>
		public bool RestartSite(ISite site, out string status)
		{
			string location=string.Empty;
			string iisStatus = string.Empty;
            try
            {
                // Get the IIS Location object
				string iisMachineName = site.Host;
                location = IISHelper.GetIISLocation(iisMachineName, string.Format(":{0}:", site.Port), out iisStatus);

                if (!string.IsNullOrEmpty(location))
                {
                    string siteName = site.Path;
                    string phyPath = "";
                    string siteFolderName = "";

                    siteName = siteName.Replace("/", "\\");

                    // Get the physical path
                    if (IISHelper.GetPhysicalPath(location + "/Root", out phyPath,out iisStatus))
                    {
                        siteFolderName = phyPath + "\\" + siteName;
                        siteFolderName = ConvertToUNCPath(site.Host,siteFolderName);

                        FileInfo webConfigFile = new FileInfo(Path.Combine(siteFolderName, "web.config"));
                        // The restart works by touching web.config: ASP.NET recycles an
                        // application when its web.config changes, so updating the last write time
                        // is enough and the contents stay unchanged.
                        if (webConfigFile.Exists)
                        {
                            // update last write date;
                            webConfigFile.LastWriteTimeUtc = DateTime.Now.ToUniversalTime();
                        }
                        else
                        {
                            // A missing web.config returns false with an empty status.
                            status = string.Empty;
                            return false;
                        }

                    }
                }
                else
                {
                    status = iisStatus;
                    return false;
                }
            }
            catch (Exception exception)
            {
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", exception.Message + "\r\n" + exception.StackTrace);
                status = exception.Message;
                return false;
            }
            status = string.Empty;
            return true;
        }

        /// <summary>
        /// Copies an IIS Site
        /// </summary>
        /// <param name="site">
        /// The site to copy
        /// </param>
        /// <param name="newSiteName">
        /// Name of the new site
        /// </param>
		public bool CopySite(ISite site, string newSiteName, out string newSitePhysPath, out string status)
		{
            // Copying uses site.Name as the source folder and virtual directory name, while
            // RenameSite takes the source name from the caller; both go through
            // CopyWebApplication.
            return CopyWebApplication(site, site.Name, newSiteName, out newSitePhysPath, out status, false);
        }


        /// <summary>
        /// Renames an IIS Site
        /// </summary>
        /// <param name="oldSiteName">Current name of the site</param>
        /// <param name="newSiteName">New name of the site</param>
		public bool RenameSite(ISite site, string oldSiteName, string newSiteName, out string newSitePhysPath, out string status)
		{
            // With deleteOldSite set to true, the copy is followed by removal of the old virtual
            // directory and the old folder.
            return CopyWebApplication(site, oldSiteName, newSiteName, out newSitePhysPath, out status, true);
        }

        /// <summary>
        /// Creates Physical and Virtual Web Application
        /// </summary>
		private bool CopyWebApplication(ISite site, string oldSiteName, string newSiteName, out string newSitePhysPath, out string status, bool deleteOldSite)
		{
			newSitePhysPath = string.Empty;
			status = string.Empty;

			string iisLocation = string.Empty;
			
				iisLocation = IISHelper.GetIISLocation(site.Host, string.Format(":{0}:", site.Port), out status);
			// An empty location or an unreadable Root path ends the copy before any folder is
			// touched.
			if (string.IsNullOrEmpty(iisLocation))
				return false;

            string oldSitePhysPath = string.Empty;
			if (!IISHelper.GetPhysicalPath(iisLocation + "/Root", out oldSitePhysPath, out status))
				return false;

            // Copy Code
            //
			string oldFolderSite = "";
			string newFolderSite = "";
			
            oldFolderSite = oldSiteName.Replace("/", "\\");
            newFolderSite = newSiteName.Replace("/", "\\");


			// Example: Root C:\Inetpub\wwwroot with names "a/old" and "a/new" gives
			// C:\Inetpub\wwwroot\a\old and C:\Inetpub\wwwroot\a\new, which ConvertToUNCPath then
			// rewrites for a remote host.
			string oldSitePath = oldSitePhysPath+"\\"+oldFolderSite;
			newSitePhysPath = oldSitePhysPath + "\\" + newFolderSite;

			oldSitePath = ConvertToUNCPath(site.Host,oldSitePath);
			newSitePhysPath = ConvertToUNCPath(site.Host,newSitePhysPath);

			try
			{
				// The target folder is created before the nesting check; CreateDirectory also
				// succeeds when the folder already exists, so an existing target is reused.
				Directory.CreateDirectory(newSitePhysPath);
			}
		    catch (Exception ex)
			{ 
				status = ex.Message;
				return false;
			}

			// A target inside the source, or equal to it, would make the recursive copy copy into
			// itself. The non-recursive delete removes the folder only if it is still empty, and
			// any error from it is ignored.
			if (isTryingToNest(oldSitePath, newSitePhysPath))
			{
				try
				{
					Directory.Delete(newSitePhysPath);
				}
				catch {}

				status = "Trying to nest folders";
				return false;
			}

            // The new virtual directory is registered before the files are copied, so a failed
            // copy leaves it in IIS.
            if (!IISHelper.CreateVirtualDirectory(iisLocation + "/Root", newSiteName,out status))
				return false;

            // Both paths get a trailing backslash before IOHelper.CopyDirectoryContents is called,
            // and newSitePhysPath is returned to the caller in this form.
            if (!oldSitePath.EndsWith("\\"))
                oldSitePath += "\\";

            if (!newSitePhysPath.EndsWith("\\"))
                newSitePhysPath = newSitePhysPath + "\\";

            try
            {
                IOHelper.CopyDirectoryContents(oldSitePath, newSitePhysPath, true);
            }
            catch (Exception ex)
            {
                status = ex.Message;
                return false;
            }
            
			if (deleteOldSite)
			{
                // The old virtual directory is removed before its folder; if that removal fails,
                // the method returns false even though the copy is complete.
                if (!IISHelper.DeleteVirtualDirectory(iisLocation + "/Root", oldSiteName,out status))
					return false;
				// A failure to delete the old folder is only logged, and the rename still reports
				// success.
				try
				{
					Directory.Delete(oldSitePath,true);
				}
				catch (Exception ex)
				{
					System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message);
				}
			}
            return true;

		}		

        /// <summary>
        /// Gets a Physical Path for the Site
        /// </summary>
        /// <param name="site">The site</param>
        /// <param name="makeUNCPath">Whether a UNC path is returned for a remote server</param>
		public string GetPhysicalPathForSite(ISite site, bool makeUNCPath, out string status)
        {
			// Returns the folder for site.Path under the Root's physical path, or an empty string
			// when the IIS location is empty or any step throws.
			status = string.Empty;
            // Get the IIS Location object
            try 
			{ 
				string location = string.Empty;
				
					location = IISHelper.GetIISLocation(site.Host, string.Format(":{0}:", site.Port), out status);

				string physPath = string.Empty;

				if (!string.IsNullOrEmpty(location))
                {
					string virtualDirPath = string.Empty;
					string virtualDirDomain = location + "/Root";

					// The Browse demand here targets the Root node; a SecurityException from it is
					// caught below and turned into an empty result.
					DirectoryServicesPermission permission = new DirectoryServicesPermission(DirectoryServicesPermissionAccess.Browse , virtualDirDomain);
            		permission.Demand();

                    IISHelper.GetPhysicalPath(location + "/Root", out physPath,out status);

					// A trailing backslash lets the UNC branch append siteName by plain
					// concatenation.
					if (!physPath.EndsWith("\\"))
						physPath += "\\";

                    string siteName = site.Path;
                    siteName = siteName.Replace("/", "\\");
					// Example: Root C:\Inetpub\wwwroot, Path "maps/app" and host gis01 with
					// makeUNCPath give \\gis01\C$\Inetpub\wwwroot\maps\app; for localhost, for
					// this machine's name, or with makeUNCPath false the result is
					// C:\Inetpub\wwwroot\maps\app.
					if (isRemoteServer(site.Host) && makeUNCPath)
					{
						physPath = "\\\\" + site.Host + "\\" + physPath.Replace(':','$');
						virtualDirPath = physPath + siteName;
					}
					else
					{
						virtualDirPath = System.IO.Path.Combine(physPath, siteName);

                    }

                    return virtualDirPath;
                }
            }
            catch (Exception ex)
			{ 
				// The log entry includes the status left by the IIS calls, which helps locate the
				// failing step.
				EventLog.WriteEntry("ArcGIS Server Manager", ex.Message+"\r\n"+ex.StackTrace+"\r\n"+status);
				return string.Empty;
			}

            return string.Empty;
        }

		public bool ValidateWebServerOnHost(string hostname, int port)
        {
			try
			{
                // Any exception while probing counts as no web server on that host and port.
                string portStr = string.Format(":{0}:", port);
                return IISHelper.IsIISAvailable(hostname,portStr);
			}
			catch 
			{ 
				return false;
			}
		}

		private static bool isRemoteServer(string host)
		{
			// Only "localhost" and this machine's name, compared case-insensitively, count as
			// local; an IP address or fully qualified name of this same machine counts as remote.
			if (host.Equals("localhost",System.StringComparison.InvariantCultureIgnoreCase))
				return false;
			else if (host.Equals(Environment.MachineName,System.StringComparison.InvariantCultureIgnoreCase))
				return false;
			else
				return true;
		}

		private string ConvertToUNCPath(string hostName, string localPath)
		{
			// Turning localhost into the machine name first lets one comparison cover both. Any
			// other host gets the drive colon replaced by $: host gis01 and C:\Data\app give
			// \\gis01\C$\Data\app.
			hostName = ReplaceLocalhostWithMachineName(hostName);
			if (string.Compare(hostName, System.Environment.MachineName, true) == 0)
			{
				return localPath;
			}
			else
				return "\\\\" + hostName + "\\" + localPath.Replace(':', '$');
		}
		private string ReplaceLocalhostWithMachineName(string hostName)
		{
			if (string.Compare(hostName, "localhost", true) == 0)
			{
				return Environment.MachineName;
			}
			else
			{
				return hostName;
			}
		}

		private bool isTryingToNest(string oldPath, string newPath)
		{
			DirectoryInfo oldPathInfo = new DirectoryInfo(oldPath);
			DirectoryInfo newPathInfo = new DirectoryInfo(newPath);

			bool isTryingToNest = false;
			// Walks from the new path up through its parents to the drive root. A match with the
			// old path at any level, including the new path itself, means the new folder lies
			// inside the old one; for example, old ...\app and new ...\app\copy match at the first
			// parent.
			while (newPathInfo != null)
			{
				if (string.Compare(newPathInfo.FullName, oldPathInfo.FullName, true) == 0)
				{
					isTryingToNest = true;
					break;
				}
				newPathInfo = newPathInfo.Parent;
			}

			return isTryingToNest;
		}
        #endregion
    }
}
