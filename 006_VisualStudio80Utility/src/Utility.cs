using System;
using System.Diagnostics;                       //Process.Start(url)
using System.Runtime.InteropServices;           //DllImport, Marshal, COMException, UCOM*
using EnvDTE;                                   //DTE, _DTE
using System.IO;
using VSLangProj;
using ESRI.ArcGIS.ADF;

namespace VisualStudio80Utility
{
    /// <summary>
    /// Provides access to some general Visual Studio functionality not provided in the DTE.
    /// </summary>
    public class Utility
    {
        #region Rot Methods

        /// <summary>
        /// Provides access to the Visual Studio DTE that created the current add-in instance.
        /// </summary>
        /// <param name="left">String that begins the DTE </param>
        /// <param name="right">String that ends the DTE</param>
        /// <returns></returns>
        static DTE getDTE(string left, string right)
        {
            // left is "!VisualStudio.DTE.", right is the Process Id
            // Get the running object table (ROT)
            try
            {
                int numFetched;

                UCOMIRunningObjectTable runningObjectTable;
                GetRunningObjectTable(0, out runningObjectTable);

                // Get an enumerator for the ROT entries
                UCOMIEnumMoniker monikerEnumerator;
                runningObjectTable.EnumRunning(out monikerEnumerator);
                monikerEnumerator.Reset();

                UCOMIMoniker[] monikers = new UCOMIMoniker[1];
                while (monikerEnumerator.Next(1, monikers, out numFetched) == 0)
                {
                    UCOMIBindCtx ctx;
                    CreateBindCtx(0, out ctx);

                    string runningObjectName;
                    monikers[0].GetDisplayName(ctx, null, out runningObjectName);

                    if (runningObjectName.StartsWith(left) && runningObjectName.EndsWith(right))
                    {
                        object runningObjectVal;
                        runningObjectTable.GetObject(monikers[0], out runningObjectVal);
                        return (DTE)runningObjectVal;
                    }

                }
            }
            catch (System.Exception)
            {
                throw;
            }
            // Did not find the object
            return null;
        }

        [DllImport("ole32.dll", EntryPoint = "GetRunningObjectTable")]
        extern private static int GetRunningObjectTable(int reserved, out UCOMIRunningObjectTable prot);
        [DllImport("ole32.dll", EntryPoint = "CreateBindCtx")]
        extern private static int CreateBindCtx(int reserved, out UCOMIBindCtx ppbc);

        #endregion

        #region Utility Methods
        /// <summary>
        /// Gets the current open Project Interface object in the Visual Studio Environment.
        /// </summary>
        /// <returns>Project Interface object</returns>
        static Project getProjectContainingCurrentItem()
        {
            DTE dte = getDTE("!VisualStudio.DTE.", Process.GetCurrentProcess().Id.ToString());
            if (dte == null)
                return null;

            Document activeDocument = dte.ActiveDocument;
            if (activeDocument == null || activeDocument.ProjectItem == null)
                return null;

            Project project = activeDocument.ProjectItem.ContainingProject;

            return project;
        }



        #region DisplayHelp

        /// <summary>
        /// Displays the same collection that you will find in the Help and Index pane in the current DTE's Visual Studio.
        /// </summary>
        /// <param name="helpNamespace">The Help Project Namespaces (see below)</param>
        /// <param name="url">Location of the topic to open</param>
        /// <returns>True if no error encountered, False otherwise. </returns>
        public static bool DisplayMSHelp2(string helpNamespace, string url)
        {
            bool wasValid = false;
            // There could be different Help Project namespaces
            // Desktop Doc Project - might be “ms-help://ESRI.EDNv9.3” (not implemented)
            // Desktop ClassReference VB.Net Project - “ms-help://ESRI.EDNv9.3” (this is the default)
            // Mixed Languages VB.Net - “ms-help://ESRI.EDNv9.3” (Desktop Help 2.0 project)
            if (string.IsNullOrEmpty(helpNamespace))
                helpNamespace = "ms-help://ESRI.EDNv9.3";

            String Name = "VisualStudio.DTE.8.0";
            try
            {
                // The VSObject can be used to get an interface to a running Instance of Visual Studio    
                DTE vsObject = (DTE)Marshal.GetActiveObject(Name);
                // Get Help Object
                Microsoft.VisualStudio.VSHelp80.Help2 helpObject = (Microsoft.VisualStudio.VSHelp80.Help2)vsObject.GetObject("Help2");

                // Set the Help Project's Collection Namespace
                helpObject.SetCollection(helpNamespace, "");

                // Display the doc for the current topic
                helpObject.DisplayTopicFromURL(url);

                // Have the contents tab update itself to reflect the above topic
                helpObject.SyncContents(url);

                wasValid = true;
            }
            catch (System.Exception)
            {
                // Should not get here, but if it does, just show the doc in a web browser!!
                Process.Start(url);

            }
            return wasValid;
        }

        #endregion DisplayHelp
        #endregion Utility Methods

        #region GetPhysicalLocation
        /// <summary>
        /// Looks up the IIS settings for the current project in the IDE to provide the
        /// physical location of a given URL.
        /// </summary>
        /// <param name="urlFromWebRoot">URL from the web root of the current web application.  If the current application has a virtual directory, the virtual directory alias should be included.</param>
        /// <returns>Physical location of the given URL</returns>
        public static string GetPhysicalLocation(string urlFromWebRoot)
        {
            Project CurrProject = getProjectContainingCurrentItem();
            if (CurrProject == null)
                return null;

            Properties currProperties = CurrProject.Properties;

            string webUrl = null;
            foreach (Property property in currProperties)
            {
                if (property != null)
                {
                    if (property.Name == "BrowseURL")
                    {
                        webUrl = property.Value.ToString();
                        break;
                    }
                }
            }
            // we didn't find the browse URL
            if (webUrl == null)
            {
                return null;
            }

            UriBuilder uri = new UriBuilder(webUrl);

            string errorMessage;
            string metabasePath = IISHelper.GetIISLocation(uri.Host, String.Format(":{0}:", uri.Port), out errorMessage);

            if (errorMessage != null && errorMessage != String.Empty)
            {
                return null;
            }

            // Project is in IIS so we'll start at the root
            metabasePath = String.Format("{0}/Root", metabasePath);
            string physicalPath;
            IISHelper.GetPhysicalPath(metabasePath, out physicalPath, out errorMessage);

            if (errorMessage != null && errorMessage != String.Empty)
            {
                return null;
            }

            if (urlFromWebRoot != null && urlFromWebRoot.Length > 0)
            {
                return physicalPath + urlFromWebRoot;
            }
            else
            {
                return physicalPath;
            }
        }
        #endregion GetPhysicalLocation

        #region WebSite
        /// <summary>
        /// Returns the location on disk of the current website in the active instance of Visual Studio.
        /// </summary>
        /// <returns>Location to file path or null if an error occurs</returns>
        public static string GetWebsitePhysicalLocation()
        {
            Project CurrProject = getProjectContainingCurrentItem();
            if (CurrProject == null)
                return null;

            Properties properties = CurrProject.Properties;

            // possible locations that a website can be opened as:
            // - File location - no IIS involved, this will be the root path
            // - ftp - no IIS involved, this will be the root path        
            // - http://<URL>, or
            // - http://<URL>/<virtual directory/

            string webUrl = null;

            foreach (Property property in properties)
            {
                if (property != null)
                {
                    if (property.Name == "FullPath")
                    {
                        webUrl = property.Value.ToString();
                        break;
                    }
                }
            }
            return webUrl;
        }

        /// <summary>
        /// Returns the location by which the current website in the active instance of Visual Studio is browsed to.
        /// </summary>
        /// <returns>URL of a website or local path of a filesystem-based web site or null if an error occurs</returns>
        public static string GetWebsiteLocation()
        {
            Project CurrProject = getProjectContainingCurrentItem();
            if (CurrProject == null)
                return null;

            Properties currProperties = CurrProject.Properties;

            // possible locations that a website can be browsed as:
            // - File location - no IIS involved
            // - ftp - no IIS involved        
            // - http://<URL>, or
            // - http://<URL>/<virtual directory/

            string webUrl = CurrProject.FullName;

            foreach (Property property in currProperties)
            {
                if (property != null)
                {
                    if (property.Name == "BrowseURL")
                    {
                        webUrl = property.Value.ToString();
                        break;
                    }
                }
            }
            if (webUrl == null || webUrl.Length <= 0)
                return null;

            return webUrl;
        }
        #endregion WebSite

        #region File
        /// <summary>
        /// Adds file to the current project location.  The file will not be added if it
        /// is already in the current project.
        /// </summary>
        /// <param name="file">Location to a file on disk</param>
        /// <param name="folder">Name of a folder in the current project location to put the file, null if it should be the project root folder</param>
        /// <returns></returns>
        public static bool AddFileToProject(string file, string folder)
        {
            Project CurrProject = getProjectContainingCurrentItem();
            if (null == CurrProject)
                return false;

            ProjectItems currProjItems = CurrProject.ProjectItems;

            // process folder if there is one
            if (folder != null && folder.Length > 0)
            {
                bool hasFolder = false;
                foreach (ProjectItem item in currProjItems)
                {
                    if (item != null)
                    {
                        if (item.Name == folder)
                        {
                            currProjItems = item.ProjectItems;
                            hasFolder = true;
                            break;
                        }
                    }
                }
                if (!hasFolder)
                {
                    currProjItems = currProjItems.AddFolder(folder, EnvDTE.Constants.vsProjectItemKindPhysicalFolder).ProjectItems;
                }
            }

            // process file
            bool hasFile = false;
            string fileName = System.IO.Path.GetFileName(@file);

            foreach (ProjectItem item in currProjItems)
            {
                if (item != null)
                {
                    if (item.Name == fileName)
                    {
                        hasFile = true;
                        break;
                    }
                }
            }

            if (!hasFile)
            {
                currProjItems.AddFromFileCopy(@file);
            }
            return true;
        }
        #endregion File

        #region VLangProj
        /// <summary>
        /// Programmatically adds assemblies to the "references" collection of the current project object.
        /// </summary>
        /// <param name="assemblies">An array of assemblies</param>
        /// <returns> True if assemblies successfullly added, false otherwise</returns>
        public static bool AddReferences(string[] assemblies)
        {
            Project prj = getProjectContainingCurrentItem();
            if (prj == null)
                return false;

            VSProject vsProject = prj.Object as VSProject;
            if (vsProject == null)
                return false;

            for (int i = 0; i < assemblies.Length; i++)
                vsProject.References.Add(assemblies[i]);

            return true;
            
        }
        #endregion VLangProj

        #region IS_FileSystem

        /// <summary>
        /// Determines if the currently open project is a file system website
        /// </summary> 
        /// <returns>True if project is a file system website, false otherwise.</returns>
        public static bool IsFileSystemWebSite()
        {            
            Project CurrProject = getProjectContainingCurrentItem();
            if (null == CurrProject)
                return true;

            Properties properties = CurrProject.Properties;
            
            // Check properties to see which website model is in use
            // possible locations that a website can be opened as:
            // - File location - no IIS involved, this will be the root path
            // - ftp - no IIS involved, this will be the root path        
            // - http://<URL>, or
            // - http://<URL>/<virtual directory/

            foreach (Property property in properties)
            {
                if (property != null)
                {
                    if (property.Name == "WebSiteType")
                    {
                        // If found, the value is the Enum (wsFileSystem(0), wsHTTP(1)).
                        Int32 val;
                        Int32.TryParse(property.Value.ToString(), out val);
                        if (val == 0)
                            return true;
                        else
                            return false;
                    }
                }
            }

            return false;            
        }

        #endregion IS_FileSystem

        #region Version
        /// <summary>
        /// Returns the current version in the DTE instance
        /// </summary>
        /// <returns>Visual Studio Version</returns>
        public static string GetVisualStudioVersion()
        {
            // Need to specify you current DTE Object. For some reason _DTE does not have Version Property on it, but you 
            // need to use "_DTE" in the DTE object instance you perform the cast on.
            DTE dte = getDTE("!VisualStudio.DTE.", Process.GetCurrentProcess().Id.ToString());
            if (dte == null)
                return null;

            return dte.Version;
        }

        #endregion Version
    }
}
