using System;
using System.IO;
//---------------------------------------------------------------------------------------------------------------------------
//
//  DESIGN NOTES
//
//---------------------------------------------------------------------------------------------------------------------------
//  * This class provides the following web-centric low-level methods
//    a) Site specific prerequisite checks (i.e. is the site being edited an ADF website)
//    b) Web site and web page change detection (i.e. has the user manually changed something in the file system)
//    c) Web site creation, deletion, renaming, copying and restarting.
//    d) Physical path lookup for an ISite object (i.e. its location on disk - used by some of the prerequisite checks)
//    e) Convenience method to check the existence or web server on a remote machine.
//---------------------------------------------------------------------------------------------------------------------------

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    internal class ApplicationBuilder : MarshalByRefObject, global::IApplicationBuilder, global::IDiskOperationManager, global::IWebSiteValidator, global::IWebServerManager, IDisposable
    {
        /// <summary>
        /// Name of associated windows service.
        /// </summary>
        public static string ServiceName = "ArcGIS ApplicationBuilder Service";

        /// Members

        WebServerManager webServerManager = null;

        WebSiteValidator     webSiteValidator     = null;
        DiskOperationManager diskOperationManager = null;

        /// Constructors

        public ApplicationBuilder()
        {
            this.webServerManager      = new WebServerManager();

            this.webSiteValidator      = new WebSiteValidator(this.webServerManager);
            this.diskOperationManager  = new DiskOperationManager();
        }


        /// IApplicationBuilder specific methods

        /// <summary>
        /// Copies the required files for an ADF site from a physical location on the hard drive for an Internet Information Site.
        /// </summary>
        /// <param name="templatePhysDir">The source directory, that is, the location, which site contents are to be copied from.</param>
        /// <param name="newWebsitePhysPath">The destination directory, that is, the location, which site contents are to be copied to.</param>
        /// <param name="status">If the attempt to copy new web site files succeeded, then success will be indicated by an empty string; otherwise, 
        /// an error message will be returned.</param>
        /// <returns>True if the copy was successful; false otherwise.</returns>
        public bool CopyWebsiteContentFiles(string newWebsitePhysPath, string templatePhysDir, out string status)
        {
            status = string.Empty;
            try
            {
                string[] excludedFolders = {};
                string[] allFolders = System.IO.Directory.GetDirectories(templatePhysDir);


                // copy the files at the root of the template directory
                IOHelper.CopyDirectoryContents(templatePhysDir, newWebsitePhysPath + @"\", false /* recursive? */);


                foreach (string dir_i in allFolders)
                {
                    int lastBackslash = dir_i.LastIndexOfAny(new char[] { '\\', '/' });
                    string relativePath = @"\" + dir_i.Substring(lastBackslash + 1) + @"\";


                    System.IO.Directory.CreateDirectory(newWebsitePhysPath + relativePath); // <DIR> dirname
                    if (!StringArrayContainsElement(excludedFolders, relativePath))
                        IOHelper.CopyDirectoryContents(templatePhysDir + relativePath, newWebsitePhysPath + relativePath, true); // copy all the sub files
                }
            }
            catch (Exception e)
            {
                status = e.Message;
                return false;
            }
            return true; // if we are here, it was good
        }

        /// <summary>
        /// Copies a single web file to an ADF web site.
        /// </summary>
        /// <param name="newSitePhysicalPath">The destination directory, that is, the location of the site the file is copied to.</param>
        /// <param name="tempFileName">The path to the template file to copy.</param>
        /// <param name="newFileName">The new file name.</param>
        /// <param name="status">If the attempt to copy a file to a new web site succeeded, then success will be indicated by an empty string; otherwise, 
        /// an error message will be returned.</param>
        /// <returns>True if the copy was successful; false otherwise.</returns>
        public bool CopyWebsiteTemplateFile(string newSitePhysicalPath, string tempFileName, string newFileName, out string status)
        {
            status = string.Empty;
            try
            {
                if (!newSitePhysicalPath.EndsWith("\\"))  // be sure to have a final slash, should not be needed, but just making sure
                {
                    newSitePhysicalPath += @"\";
                }


                string aspxFileContents = File.ReadAllText(tempFileName);

                if (aspxFileContents != null && aspxFileContents.Length > 0)
                {
                    string tempFile = Path.Combine(newSitePhysicalPath, newFileName);

                    File.Copy(tempFileName, tempFile, true);
                }
            }
            catch (Exception e)
            {
                status = e.Message;
                return false; // yikes
            }
            return true; // if we are here, it was good
        }

        /// <summary>
        /// Writes content to a file on disk.
        /// </summary>
        /// <param name="filePath">The path and file name to the file to write.</param>
        /// <param name="fileContents">The content to write to disk file.</param>
        /// <param name="status">Any information regarding success/failure determination.</param>
        /// <returns>True if the write was successful, false otherwise.</returns>
        public bool WriteFileContentsToDiskFile(string filePath, string fileContents, out string status)
        {
            return diskOperationManager.WriteFileContentsToDiskFile(filePath, fileContents, out status);
        }

        /// <summary>
        /// Reads file content from a disk file.
        /// </summary>
        /// <param name="filePath">The path and file name to the file to read.</param>
        /// <param name="fileContents">The content read from the file.</param>
        /// <returns>True if the read was successful, false otherwise.</returns>
        public bool ReadFileContentsFromDiskFile(string filePath, out string fileContents)
        {
            return diskOperationManager.ReadFileContentsFromDiskFile(filePath, out fileContents);
        }


        /// IWebSiteValidator specific methods

        /// <summary>
        /// Checks a site for its validity and returns its disk location.
        /// </summary>
        /// <param name="site">The site to search for.</param>
        /// <param name="status">Reason for site not being valid.</param>
        /// <param name="websitePhyPath">The IIS disk location.</param>
        /// <returns>True if the site is valid, false otherwise.</returns>
        public bool CanSiteBeEdited(global::ISite site, out string status, out string websitePhyPath)
        {
            return webSiteValidator.CanSiteBeEdited(site, out status, out websitePhyPath);
        }

        /// <summary>
        /// Checks the site name for validity.
        /// </summary>
        /// <param name="site">Site to search for.</param>
        /// <param name="status">confirmation or error status</param>
        /// <returns>True if the site name is valid, false otherwise.</returns>
        public bool ValidateSiteName(global::ISite site, out string status)
        {
            return webSiteValidator.ValidateSiteName(site, out status);
        }


        /// <summary>
        /// Does check sum validation on file versus known hash. Good for determining manual changes to site or page.
        /// </summary>
        /// <param name="aspxFilePath">The .aspx file path</param>
        /// <param name="aspxCodeBehindFilePath">The .aspx.cs file path.</param>
        /// <param name="hashFilePath">the hash file path</param>
        /// <returns>True if the .aspx or .aspx.cs file has been modified, false otherwise.</returns>
        public bool HasSiteBeenModifiedExternally(string aspxFilePath, string aspxCodeBehindFilePath, string hashFilePath)
        {
            return webSiteValidator.HasSiteBeenModifiedExternally(aspxFilePath, aspxCodeBehindFilePath, hashFilePath);
        }

        /// <summary>
        /// Hashes the the local web site.
        /// </summary>
        /// <param name="aspxFilePath">The .aspx file path</param>
        /// <param name="aspxCodeBehindFilePath">The .aspx.cs file path.</param>
        /// <param name="newSitePhysicalPath">the site's location</param>
        public void HashWebPage(string aspxFilePath, string aspxCodeBehindFilePath, string newSitePhysicalPath)
        {
            webSiteValidator.HashWebPage(aspxFilePath, aspxCodeBehindFilePath, newSitePhysicalPath);
        }


        /// inherited interface methods

        /// <summary>
        /// Creates a new web site.
        /// </summary>
        /// <param name="site">The site to create.</param>
        /// <param name="status">Error status regarding site creation.</param>
        /// <returns></returns>
        public bool CreateNewSite(global::ISite site, out string status)
        {
            return this.webServerManager.CreateNewSite(site, out status);
        }

        /// <summary>
        /// Deletes an existing web site.
        /// </summary>
        /// <param name="site">The site to delete.</param>
        /// <param name="status">Error status regarding site removal.</param>
        /// <returns></returns>
        public bool DeleteSite(global::ISite site, out string status)
        {
            return this.webServerManager.DeleteSite(site, out status);
        }

        /// <summary>
        /// Starts and stops a site. Useful method for resetting the IIS server cache.
        /// </summary>
        /// <param name="site">The web site to restart.</param>
        /// <param name="status">Error staus regarding site restart.</param>
        /// <returns></returns>
        public bool RestartSite(global::ISite site, out string status)
        {
            return this.webServerManager.RestartSite(site, out status);
        }

        public bool CopySite(global::ISite site, string newSiteName, out string newSitePhysPath, out string status)
        {
            return this.webServerManager.CopySite(site, newSiteName, out newSitePhysPath, out status);
        }

        /// <summary>
        /// Renames a web site..
        /// </summary>
        /// <param name="site">The site to be renamed.</param>
        /// <param name="status">Error status regarding the site rename.</param>
        /// <returns></returns>
        public bool RenameSite(global::ISite site, string oldSiteName, string newSiteName, out string newSitePhysPath, out string status)
        {
            return this.webServerManager.RenameSite(site, oldSiteName, newSiteName, out newSitePhysPath, out status);
        }

        /// <summary>
        /// Checks the validity of a web server running on a specified host.
        /// </summary>
        /// <param name="hostname">The host to get web server information for.</param>
        /// <param name="port">The port to get web server information for.</param>
        /// <returns>True if a valid web server is found on the host, false otherwise.</returns>
        public bool ValidateWebServerOnHost(string hostname, int port)
        {
            return this.webServerManager.ValidateWebServerOnHost(hostname, port);
        }

        /// <summary>
        /// Gets the physical paths to the specified site.
        /// </summary>
        /// <param name="site">The site reference.</param>
        /// <param name="makeUNCPath">Indicates that host name is local machine name. False indicates that you want a local path.</param>
        /// <param name="status">Status of acquiring the physical path</param>
        /// <returns>The physical path</returns>
        public string GetPhysicalPathForSite(global::ISite site, bool makeUNCPath, out string status)
        {
            return this.webServerManager.GetPhysicalPathForSite(site, makeUNCPath, out status);
        }

        public void Dispose()
        {
        }


        // helper functions

        private static bool StringArrayContainsElement(string[] strings, string elementToSearch)
        {
            foreach (string s in strings)
                if (s.ToLower() == elementToSearch.ToLower()) return true;
            return false;
        }
    }
}
