using System;
using System.Text;
using ESRI.ArcGIS.ADF.Web.Migration;
using ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer;
using Resources;
using System.Xml;
using System.Web.UI.WebControls;

///  Summary: Special functions for upgrading ADF applications.



public abstract class ApplicationMigration {

    /// <summary>
    /// Holds migration messages from the start to the end of MigrateApplication and is null at all
    /// other times, so migrate_OnMessage and UpdateRegisterTagPrefixVersionInFile may only run
    /// inside that call.
    /// </summary>
    private static System.Text.StringBuilder MigrateStatusText = null;


    /// <summary>
    /// Runs the library migration first and the version rewrite second, and returns everything both
    /// of them logged through migrateText.
    /// </summary>
    public static void MigrateApplication(ISite webSite, string webSitePhysicalPath, out string migrateText) {

        // Created before the handler is attached, because every message is appended here,
        // including those from the later version rewrite.
        MigrateStatusText = new StringBuilder();
        Migrate migrate = new Migrate(webSitePhysicalPath);
        migrate.OnMessage += new Migrate.LogMessageEventHandler(migrate_OnMessage);
        migrate.Start();
        // Runs after migrate.Start() returns, so the version rewrite sees the files as the library
        // migration left them, and its messages follow the library's messages in the returned
        // text.
        MigrateWebApplicationToCurrentVersion(webSitePhysicalPath);

        migrateText = MigrateStatusText.ToString();
        // Cleared so the builder is not kept between calls; a message sent after this point would
        // reach a null field.
        MigrateStatusText = null;

    }

    /// <summary>
    /// migrateText ends up holding only the error text reported by the template copy. The page
    /// edits below are made in memory and reach the disk only through the final save.
    /// </summary>
    public static void UpgradeApplication(ISite webSite, string webSitePhysicalPath, string templatePhysicalPath, out string migrateText) {

        // The migration consists of the following steps:
        // 1 - Create a webpage object based on this application.
        // 2 - Make the Nav control background transparent if one is present.
        // 3 - Reset the Toolbar of the webpage.
        // 4 - Add the MapCopyrightText control to the webpage.
        // 5 - Replace the application links with those from the SiteMap file.
        // 6 - Move the files and folders to a backup folder
        //     and copy the newer versions of these files from the template directory.
        // 7 - Save the webpage.

        migrateText = string.Empty;
        // A new Site object, filled by CopyFromSite from webSite, is attached as the Website;
        // webSite itself is not assigned to the application.
        ADFWebApplication webApp = new ADFWebApplication(webSitePhysicalPath);
        Site s = new Site();
        s.CopyFromSite(webSite);
        webApp.Website = s;
        // Must run before any use of webApp.WebPage, because the page and its controls come from
        // this load.
        webApp.LoadWebApplicationFromPhysicalPath();

        #region Webpage Migration
        if (webApp.WebPage.Navigation != null) {
            //Make the Navigation control background transparent, so that the Navigation control's
            //background style attribute information can be seen.
            webApp.WebPage.Navigation.BackColor = System.Drawing.Color.Transparent;
        }
        // The toolbar is replaced only when the page already has one; see
        // UpdateWebApplicationToolbar.
        UpdateWebApplicationToolbar(webApp);
        AddNew93ControlsToWebApplication(webApp);
        
        //Previously the application had a dynamic menu, the new application has static menus
        //populated from the SiteMap file.
        Menu menu = webApp.WebPage.WebMapAppLinksMenu;
        // Pages without the links menu are left without one. When the menu exists, its data source
        // and items are cleared first so old and new links are not mixed; if web.sitemap is
        // missing, the menu ends up empty.
        if (menu != null) {
            menu.DataSource = null;
            menu.Items.Clear();
            MenuItemCollection mic = GetLinksFromSiteMapFile(webSitePhysicalPath);
            foreach (MenuItem item in mic)
                menu.Items.Add(item);
        }
        #endregion

        #region Folder replacement
        // Moves every top-level file and every subfolder except the backup folder out of the
        // application folder, so the template copy below lands in an emptied folder.
        BackupWebApplicationContents(webSitePhysicalPath);

        IApplicationBuilder appCodeImplementation = ApplicationBuilderFactory.GetApplicationBuilder();

        string errorText = string.Empty;

        #region 92 to 93
        // Any error text reported by the copy is passed back to the caller as migrateText.
        appCodeImplementation.CopyWebsiteContentFiles(webSitePhysicalPath, templatePhysicalPath, out errorText);
        migrateText = errorText;
        #endregion
        // The backup step removes App_Data along with all other subfolders, so it is recreated
        // here when the template copy did not supply one.
        if (!System.IO.Directory.Exists(webSitePhysicalPath + "\\App_Data"))
            System.IO.Directory.CreateDirectory(webSitePhysicalPath + "\\App_Data");

        // Saved last, after the folder has been emptied and refilled, so the in-memory page edits
        // are written once the template files are in place.
        webApp.SaveToPhysicalPath();

        #endregion
    }

    /// <summary>
    /// Private function to add new ADF controls to a web application.
    /// 
    /// Certain versions of the ADF add dependant controls through upgrades and the Toolbox.
    /// These dependant controls need to be added by default for every site to work.
    /// </summary>
    /// <param name="webApp"></param>
    private static void AddNew93ControlsToWebApplication(ADFWebApplication webApp) {


        #region MapCopyrightText
        ///
        ///This was added in version 9.3.  New applications that use the default CopyrightText control need to have a MapCopyrightText control loaded
        ///
        ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText mapCopyrightText = new ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText();
        // Each property set on the new control is paired with a call that records the property
        // name against the MapCopyrightText type at index 0, the first control of that type. A
        // property set here without such a call would not be recorded in SetProperties.
        mapCopyrightText.ID = "MapCopyrightText1";
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "ID");

        mapCopyrightText.Height = new Unit(15);
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Height");

        mapCopyrightText.Font.Name = "Verdana";
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Font-Name");

        mapCopyrightText.Font.Size = new FontUnit(8);
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Font-Size");

        mapCopyrightText.Font.Bold = true;
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Font-Bold");

        // RGB 51,51,51 is a dark grey, the hex value 333333.
        mapCopyrightText.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51);
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "ForeColor");

        mapCopyrightText.Map = webApp.WebPage.Map != null ?
            webApp.WebPage.Map.ID : "Map1";
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Map");

        mapCopyrightText.CalloutWindowTitleText = "Copyright";
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "CalloutWindowTitleText");

        mapCopyrightText.Text = "Copyright";
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "Text");

        mapCopyrightText.Attributes["style"] = "z-index: 1011; cursor: pointer;";
        webApp.WebPage.SetProperties.AddADFWebControlProperty(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText), 0, "style");

        // Attached to the page only after all its properties have been set and recorded.
        webApp.WebPage.MapCopyrightText = mapCopyrightText;

        #endregion

        #region DockExtender

        #region DockExtender4

        // Docks the overview map, or OverviewMap1 when the page has none, to the top-right corner
        // of the map.
        ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender dock4 = new ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender();


        dock4.ID = "DockExtender4";
        dock4.Alignment = System.Drawing.ContentAlignment.TopRight;
        dock4.DockControlId = webApp.WebPage.Map != null ?
            webApp.WebPage.Map.ID : "Map1";
        dock4.TargetControlID = webApp.WebPage.OverviewMap != null ?
            webApp.WebPage.OverviewMap.ID : "OverviewMap1";

        webApp.WebPage.DockExtenders.Add(dock4);

        #endregion

        #region DockExtender3

        ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender dock3 = new ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender();

        dock3.ID = "DockExtender3";
        dock3.Alignment = System.Drawing.ContentAlignment.BottomLeft;
        dock3.DockControlId = webApp.WebPage.Map != null ?
            webApp.WebPage.Map.ID : "Map1";
        dock3.TargetControlID = "Copyright_Panel";

        webApp.WebPage.DockExtenders.Add(dock3);

        #endregion

        #endregion

        #region MapResourceManager General

        // Adds a second resource manager with only its ID set.
        ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager generalResourceManager = new ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager();
        generalResourceManager.ID = "MapResourceManager2";

        webApp.WebPage.MapResourceManagers.Add(generalResourceManager);

        #endregion

    }

    /// <summary>
    /// Private function to update a web application to use 93 toolbar defaults
    /// 
    /// New sites will get an updated toolbar by default.  This function updates 
    /// a toolbar to look and act like a new site's toolbar.
    /// </summary>
    /// <param name="webApp"></param>
    private static void UpdateWebApplicationToolbar(ADFWebApplication webApp) {


        #region toolbar Reset
        // Applications without a toolbar are left untouched. Otherwise the existing toolbar is
        // discarded and a new one with ten items is built and assigned in its place.
        if (webApp.WebPage.Toolbar != null) {
            ESRI.ArcGIS.ADF.Web.UI.WebControls.Toolbar toolbar = new ESRI.ArcGIS.ADF.Web.UI.WebControls.Toolbar();
            // i is each item's position in the new toolbar, from 0 for zoom-in to 9 for the
            // overview toggle. It is passed to CreateToolbarTool so each item's recorded
            // properties are tied to that position, and it must be incremented after each item so
            // the indexes match the order of ToolbarItems.
            int i = 0;

            #region zoomIn
            // The first three items are Tools with the client actions DragRectangle or DragImage
            // and built-in server action classes; each uses one image for its default, hover and
            // selected states.
            ESRI.ArcGIS.ADF.Web.UI.WebControls.InteractiveImageToolbarItem toolControl = CreateToolbarTool(
                true, i, "MapZoomIn", "DragRectangle", "esriZoomIn.png", "esriZoomIn.png", "esriZoomIn.png",
                "ESRI.ArcGIS.ADF.Web.UI.WebControls", "ESRI.ArcGIS.ADF.Web.UI.WebControls.Tools.MapZoomIn",
                ManagerResources.ToolbarZoomInTooltip, ManagerResources.ToolbarZoomInTooltip,
                string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region zoomOut
            toolControl = CreateToolbarTool(
                true, i, "MapZoomOut", "DragRectangle", "esriZoomOut.png", "esriZoomOut.png", "esriZoomOut.png",
                "ESRI.ArcGIS.ADF.Web.UI.WebControls", "ESRI.ArcGIS.ADF.Web.UI.WebControls.Tools.MapZoomOut",
                ManagerResources.ToolbarZoomOutTooltip, ManagerResources.ToolbarZoomOutTooltip,
                string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region pan
            toolControl = CreateToolbarTool(
                true, i, "MapPan", "DragImage", "esriPan.png", "esriPan.png", "esriPan.png",
                "ESRI.ArcGIS.ADF.Web.UI.WebControls", "ESRI.ArcGIS.ADF.Web.UI.WebControls.Tools.MapPan",
                ManagerResources.ToolbarPanTooltip, ManagerResources.ToolbarPanTooltip,
                string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region fullExtent
            // Full extent is a Command rather than a Tool. It has only a default image and no
            // client action, and runs the built-in MapFullExtent server action.
            toolControl = CreateToolbarTool(
                false, i, "MapFullExtent", string.Empty, "esriZoomFullExtent.png", string.Empty, string.Empty,
                "ESRI.ArcGIS.ADF.Web.UI.WebControls", "ESRI.ArcGIS.ADF.Web.UI.WebControls.Tools.MapFullExtent",
                ManagerResources.ToolbarFullExtentTooltip, ManagerResources.ToolbarFullExtentTooltip,
                string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region back
            // Back and forward are Commands that name each other as BuddyItem and start disabled,
            // showing their _disabled images. They carry text and a tooltip but no server action.
            toolControl = CreateToolbarTool(
                false, i, "MapBack", "ToolbarMapBack", "~/images/backward.png", "~/images/backward.png",
                "~/images/backward.png", string.Empty, string.Empty,
                ManagerResources.ToolbarBackText, ManagerResources.ToolbarBackTooltip,
                "MapForward", true, "~/images/backward_disabled.png", webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region forward
            toolControl =  CreateToolbarTool(
                false, i, "MapForward", "ToolbarMapForward", "~/images/forward.png", "~/images/forward.png",
                "~/images/forward.png", string.Empty, string.Empty, ManagerResources.ToolbarForwardText,
                ManagerResources.ToolbarForwardTooltip, "MapBack", true, "~/images/forward_disabled.png", webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region magnify
            // Magnifier, identify, measure and the overview toggle pass an empty server-action
            // assembly and class, carrying only the named client script call.
            toolControl = CreateToolbarTool(
                false, i, "Magnifier", "toggleMagnifier();", "~/images/show-magnify.png", "~/images/show-magnify.png",
                "~/images/show-magnify.png", string.Empty, string.Empty,
                ManagerResources.ToolbarMagnifierTooltip, ManagerResources.ToolbarMagnifierTooltip,
                string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region identify
            toolControl = CreateToolbarTool(
                true, i, "MapIdentify", "MapIdentifyTool()", "~/images/identify.png", "~/images/identify.png",
                "~/images/identify.png", string.Empty, string.Empty, ManagerResources.ToolbarIdentifyTooltip,
                ManagerResources.ToolbarIdentifyTooltip, string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            ((ESRI.ArcGIS.ADF.Web.UI.WebControls.Tool)toolControl).Cursor = "pointer";
            // Identify also sets Cursor, which is recorded under the same type and index i as its
            // other properties before i is incremented.
            webApp.WebPage.SetProperties.AddADFWebControlProperty(toolControl.GetType(), i, "Cursor");
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region measure
            // Measure passes an empty Text, so only its tooltip comes from the resources.
            toolControl = CreateToolbarTool(
                true, i, "Measure", "startMeasure()", "~/images/measure.png", "~/images/measure.png", "~/images/measure.png",
                string.Empty, string.Empty, string.Empty, ManagerResources.ToolbarMeasureTooltip,
                string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            toolbar.ToolbarItems.Add(toolControl);
            i++;
            #endregion

            #region overviewMapToggle
            toolControl = CreateToolbarTool(
                false, i, "OverviewMapToggle", "toggleOverviewMap()", "~/images/show-overview-map.png",
                "~/images/show-overview-map.png", "~/images/show-overview-map.png", string.Empty, string.Empty, string.Empty,
                ManagerResources.ToolbarOverviewMapTooltip, string.Empty, false, string.Empty, webApp.WebPage.SetProperties);
            // This is the last item, so i is not incremented after it.
            toolbar.ToolbarItems.Add(toolControl);
            #endregion

            webApp.WebPage.Toolbar = toolbar;
        }
        #endregion

    }

    /// <summary>
    /// Private convience function to create toolbar tools
    /// </summary>
    /// <param name="isTool">if FALSE, the tool will be created as a Command</param>
    /// <param name="cnt">the control's position in the das file</param>
    /// <param name="name"></param>
    /// <param name="clientAction"></param>
    /// <param name="defaultImage"></param>
    /// <param name="hoverImage"></param>
    /// <param name="selectedImage"></param>
    /// <param name="serverActionAssembly"></param>
    /// <param name="serverActionClass"></param>
    /// <param name="text"></param>
    /// <param name="tooltip"></param>
    /// <param name="buddyItem"></param>
    /// <param name="disabled"></param>
    /// <param name="disabledImage"></param>
    /// <param name="setProperties"></param>
    /// <returns></returns>
    private static ESRI.ArcGIS.ADF.Web.UI.WebControls.InteractiveImageToolbarItem CreateToolbarTool(
            bool isTool, int cnt, string name, string clientAction, string defaultImage, string hoverImage,
            string selectedImage, string serverActionAssembly, string serverActionClass,
            string text, string tooltip, string buddyItem, bool disabled, string disabledImage,
            ControlPropertiesCollection setProperties) {


        // The concrete type chosen here is passed to every AddADFWebControlProperty call below:
        // Tool when isTool is true, otherwise Command. Tool and Command entries are therefore
        // recorded separately, under the shared position cnt.
        ESRI.ArcGIS.ADF.Web.UI.WebControls.InteractiveImageToolbarItem tool = null;
        if (isTool)
            tool = new ESRI.ArcGIS.ADF.Web.UI.WebControls.Tool();
        else
            tool = new ESRI.ArcGIS.ADF.Web.UI.WebControls.Command();
        // Each of the twelve properties is assigned and then recorded under its type, cnt and
        // property name, even when the value is an empty string or false.
        tool.ClientAction = clientAction;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "ClientAction");
        tool.DefaultImage = defaultImage;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "DefaultImage");
        tool.HoverImage = hoverImage;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "HoverImage");
        tool.Name = name;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "Name");
        tool.SelectedImage = selectedImage;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "SelectedImage");
        tool.ServerActionAssembly = serverActionAssembly;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "ServerActionAssembly");
        tool.ServerActionClass = serverActionClass;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "ServerActionClass");
        tool.Text = text;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "Text");
        tool.ToolTip = tooltip;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "ToolTip");
        tool.BuddyItem = buddyItem;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "BuddyItem");
        tool.Disabled = disabled;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "Disabled");
        tool.DisabledImage = disabledImage;
        setProperties.AddADFWebControlProperty(tool.GetType(), cnt, "DisabledImage");

        return tool;
    }

    /// <summary>
    /// Helper function to backup an application
    /// </summary>
    /// <param name="directoryPath"></param>
    private static void BackupWebApplicationContents(string directoryPath) {
        // This is the name of the backup subfolder inside the application folder. Any subfolder
        // whose name contains this text is skipped below, so a repeated upgrade does not move the
        // backup into itself.
        const string backupFolder = "92ManagerBackupUpgrade";
        string backupPath = string.Format("{0}\\{1}", directoryPath, backupFolder);
        // Nothing happens when the application folder does not exist.
        if (System.IO.Directory.Exists(directoryPath)) {
            if (!System.IO.Directory.Exists(backupPath))
                System.IO.Directory.CreateDirectory(backupPath);
            // Moves only the files directly in the application folder into the backup folder, each
            // renamed with a .bak suffix; subfolders are handled by the loop below.
            CopyDirectoryContents(directoryPath, backupPath + "\\", false);
            // Migrate All files and directories in this directory except (specifically) for those in the present design
            string[] dirs = System.IO.Directory.GetDirectories(directoryPath);
            foreach (string dir in dirs) {
                // Takes the last path segment and wraps it in separators so it can be appended to
                // both base paths; for example, C:\site\images gives \images\.
                int index = dir.LastIndexOfAny(new char[] { '\\', '/' });
                string dirName = "\\" + dir.Substring(index + 1) + "\\";
                if (dirName.IndexOf(backupFolder) > -1) {
                    //do nothing
                }
                else {
                    System.IO.Directory.CreateDirectory(backupPath + dirName);
                    // Moves the subfolder's files into the matching backup subfolder, recursively,
                    // and then deletes the original tree.
                    CopyDirectoryContents(directoryPath + dirName, backupPath + dirName, true);
                    try {
                        System.IO.Directory.Delete(directoryPath + dirName, true);
                    }
                    catch (Exception deleteError) {
                        // A failed delete is written to the Windows event log and the loop goes on
                        // with the next folder.
                        System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", deleteError.Message + "\r\n" + deleteError.StackTrace);
                    }
                }
            }
        }
    }

    /// <summary>
    /// Helper function to copy directories
    /// </summary>
    /// <param name="sourceDir"></param>
    /// <param name="destDir"></param>
    private static void CopyDirectoryContents(string sourceDir, string destDir, bool recursiveCopy) {
        // Files are moved, not copied: each file in sourceDir goes to destDir with .bak appended,
        // so default.aspx becomes destDir + default.aspx.bak. destDir must therefore end with a
        // separator, and File.Move throws if the target file already exists.
        string[] files = System.IO.Directory.GetFiles(sourceDir);
        foreach (string oldFile in files) {
            int index = oldFile.LastIndexOfAny(new char[] { '\\', '/' });
            string fileName = oldFile.Substring(index + 1);
            string destFile = destDir + fileName + ".bak";

            System.IO.File.Move(oldFile, destFile);
        }
        // With recursiveCopy, each subfolder gets a folder of the same name under destDir and its
        // files are moved the same way, depth first. The source folders themselves are not removed
        // here.
        if (recursiveCopy) {
            string[] dirs = System.IO.Directory.GetDirectories(sourceDir);
            if (dirs.Length > 0) {
                foreach (string dir in dirs) {
                    int index = dir.LastIndexOfAny(new char[] { '\\', '/' });
                    string dirName = dir.Substring(index + 1) + "\\";
                    System.IO.Directory.CreateDirectory(destDir + dirName);
                    CopyDirectoryContents(dir, destDir + dirName, true);
                }
            }
        }
    }

    /// <summary>
    /// Serves as the handler for Migrate.OnMessage and as the logger for the version rewrite. No
    /// separator is added, so callers supply their own line breaks.
    /// </summary>
    private static void migrate_OnMessage(string message) {
        MigrateStatusText.Append( message );
    }

    /// <summary>
    /// Returns an empty collection when web.sitemap is absent.
    /// </summary>
    private static MenuItemCollection GetLinksFromSiteMapFile(string webSitePhysicalPath) {
        MenuItemCollection mic = new MenuItemCollection();
        string siteMapPath = string.Format("{0}\\web.sitemap", webSitePhysicalPath);
        if (System.IO.File.Exists(siteMapPath)) {
            XmlDocument doc = new XmlDocument();
            // With a null resolver, no external resources such as DTDs are fetched while loading.
            doc.XmlResolver = null;
            doc.Load(siteMapPath);
            // Reads the children of the root element's first child node, one level below the top
            // site map node; non-element nodes are skipped by the cast below. Each element must
            // carry title and url attributes, otherwise reading .Value on the missing attribute
            // throws.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes[0].ChildNodes) {
                XmlElement nodeElement = node as XmlElement;
                if (nodeElement != null) {
                    string title = nodeElement.Attributes["title"].Value;
                    string url = nodeElement.Attributes["url"].Value;
                    MenuItem mi = new MenuItem(title);
                    mi.NavigateUrl = url;
                    mic.Add(mi);
                }
            }
        }
        return mic;
    }

    /// <summary>
    /// Rewrites the version in the ADF Register directives of one page or skin file, in place and
    /// as UTF-8. Must run while MigrateStatusText is set.
    /// </summary>
    private static void UpdateRegisterTagPrefixVersionInFile(string filePath, string adfVersion) {
        migrate_OnMessage(string.Format("Updating register tag prefixes in '{0}' to '{1}'.\r\n", filePath, adfVersion));

        //Read the original web page contents
        string pageText = string.Empty;
        using (System.IO.TextReader tr = new System.IO.StreamReader(filePath, Encoding.UTF8)) {
            pageText = tr.ReadToEnd();
            tr.Close();
        }

        //Update the register tag prefix version
        int iStart = -1;
        string pText = pageText;
        bool modified = false;
        while (true) {
            // Searches from just after the previous directive's start. A splice leaves the text
            // before iStart unchanged, so this position stays valid.
            iStart = pText.IndexOf("<%@", iStart + 1);
            if (iStart == -1)
                break;
            // The directive is taken to end at the first '>' after its start, which is normally
            // the one in '%>'.
            int iEnd = pText.IndexOf(">", iStart + 1);
            if (iEnd == -1)
                break;

            string subText = pText.Substring(iStart, iEnd - iStart + 1);
            // Only directives that mention Register and esri.arcgis.adf and contain version= are
            // changed; all three matches ignore case.
            int iv = subText.IndexOf("version=", System.StringComparison.InvariantCultureIgnoreCase);
            if ((subText.IndexOf("Register", System.StringComparison.InvariantCultureIgnoreCase) > -1) &&
                    (subText.IndexOf("esri.arcgis.adf", System.StringComparison.InvariantCultureIgnoreCase) > -1) && iv > -1) {
                // Moves from the start of "version=" to its '=' and then reads up to the next
                // comma. For Assembly="ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=A,
                // Culture=neutral", the current version is A. If no comma follows, the directive
                // is left unchanged.
                iv = subText.IndexOf("=", iv + 1); //Look for "="
                if (iv > -1) {
                    int iv2 = subText.IndexOf(",", iv + 1); //After "=", look for ","
                    if (iv2 > -1) {
                        string currentVersion = subText.Substring(iv + 1, iv2 - (iv + 1));
                        // Replaces every occurrence of the current version string within this
                        // directive only, not in the rest of the file.
                        subText = subText.Replace(currentVersion, adfVersion);

                        migrate_OnMessage(string.Format("Updating register tag prefixes from '{0}' to '{1}'.\r\n", currentVersion, adfVersion));

                        string s1 = pText.Substring(0, iStart);
                        string s2 = pText.Substring(iEnd + 1);
                        // Splices the edited directive back in between the text before and after
                        // it.
                        pText = string.Format("{0}{1}{2}", s1, subText, s2);
                        modified = true;
                    }
                }
            }
        }

        //Save the web page contents if modified
        if (modified) {
            // The file is rewritten only when at least one directive changed.
            using (System.IO.TextWriter tw = new System.IO.StreamWriter(filePath, false, Encoding.UTF8)) {
                tw.Write(pText);
                tw.Flush();
                tw.Close();
            }
        }
    }

    private static void MigrateWebApplicationToCurrentVersion(string webApplicationPath) {
        string manifestADFVersion = Utility.GetADFVersion();

        //Update the ADF version used on the webpage
        string webPageFullpath = string.Format("{0}\\default.aspx", webApplicationPath);
        // The page is updated and then hashed by the site validator only when default.aspx exists.
        // The hash is taken after the rewrite, so it covers the new content.
        if ( System.IO.File.Exists( webPageFullpath ) ) {
            UpdateRegisterTagPrefixVersionInFile(webPageFullpath, manifestADFVersion);
            IWebSiteValidator siteValidator = ApplicationBuilderFactory.GetWebSiteValidator();
            siteValidator.HashWebPage(webPageFullpath, string.Empty, webApplicationPath);
        }

        //Update the ADF version used in the Skin files
        UpgradeAssemblyVersionInSkinFiles(webApplicationPath, manifestADFVersion);

    }

    /// <summary>
    /// Looks only for a file named Default.skin directly inside each folder under App_Themes; other
    /// skin files and deeper folders are not touched.
    /// </summary>
    private static void UpgradeAssemblyVersionInSkinFiles(string m_WebPath, string adfVersion) {
        string themesPath = m_WebPath + "\\App_Themes";
        if (System.IO.Directory.Exists(themesPath)) {
            string[] dirs = System.IO.Directory.GetDirectories(themesPath);
            foreach (string dir in dirs) {
                string file = dir + "\\Default.skin";
                if (System.IO.File.Exists(file)) {
                    UpdateRegisterTagPrefixVersionInFile(file, adfVersion);
                }
            }
        }
    }
}
