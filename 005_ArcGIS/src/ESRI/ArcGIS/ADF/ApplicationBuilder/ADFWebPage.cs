/*
 * Holds the set of web controls that make up one generated map page and works out page-wide facts
 * from them. The map, the resource managers, the task manager, the task results, the extender
 * lists, the task list and SetProperties are created on first read. The other controls stay null
 * until assigned. GetADFControlsCollection puts everything into one ControlCollection,
 * initializing the resource managers on the way, and AreTaskConfigurationsValid hands that
 * collection to each task's configurator. IsCacheTimeOutEnabled keeps one cache flag on all
 * resource managers and records each write in SetProperties. ClearStateFromSession removes session
 * state from every control that is present.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI.WebControls;

using ESRI.ArcGIS.ADF.Web; 
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using AjaxControlToolkit;
using System.Text;
using System.IO;
namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    [Serializable]
    public class ADFWebPage
    {
        public ADFWebPage() { }

        #region Properties
        private ESRI.ArcGIS.ADF.Web.UI.WebControls.Map _map;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.Map Map
        {
            // Created on first read, and recreated on the next read if null is assigned, so this
            // getter never returns null.
            get { if (_map == null) _map = new ESRI.ArcGIS.ADF.Web.UI.WebControls.Map(); return _map; }
            set { _map = value; }
        }

        private List<ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager> _mapResourceManagers ;
        public List<ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager> MapResourceManagers
        {
            // Lazily created like Map; callers can add to the returned list without a null check.
            get { if (_mapResourceManagers == null) _mapResourceManagers = new List<MapResourceManager>(); return _mapResourceManagers; }
            set { _mapResourceManagers = value; }
        }

        /// <summary>
        /// Yields the items of every map resource manager in list order, then the geocode manager's
        /// items, then the geoprocessing manager's items. It reads the backing fields rather than
        /// the properties, so it never creates an empty manager, and a manager that was never
        /// touched contributes nothing. As an iterator it runs only while being enumerated, so
        /// changing the manager list during a foreach makes List throw InvalidOperationException.
        /// </summary>
        public IEnumerable<GISResourceItem> GetResourceItemsEnumerator()
        {
            if (_mapResourceManagers != null)
            {
                foreach (var mapResourceManager in _mapResourceManagers)
                {
                    if (mapResourceManager.ResourceItems != null)
                    {
                        foreach (var resourceItem in mapResourceManager.ResourceItems)
                        {
                            yield return resourceItem;
                        }
                    }
                }
            }
            // The field is checked instead of the lazy property so that enumerating does not
            // create a GeocodeResourceManager as a side effect.
            if (_geocodeResourceManager != null)
            {
                foreach (var resourceItem in _geocodeResourceManager.ResourceItems)
                {
                    yield return resourceItem;
                }
            }
            if (_geoprocessingResourceManager != null)
            {
                foreach (var resourceItem in _geoprocessingResourceManager.ResourceItems)
                {
                    yield return resourceItem;
                }
            }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager _geocodeResourceManager;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager GeocodeResourceManager
        {
            get { if (_geocodeResourceManager == null) _geocodeResourceManager = new ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager(); return _geocodeResourceManager; }
            set { _geocodeResourceManager = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager _geoprocessingResourceManager;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager GeoprocessingResourceManager
        {
            get { if (_geoprocessingResourceManager == null) _geoprocessingResourceManager = new ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager(); return _geoprocessingResourceManager; }
            set { _geoprocessingResourceManager = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.OverviewMap _overviewMap;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.OverviewMap OverviewMap
        {
            // Unlike Map, this and the following control properties are not lazily created and
            // stay null until assigned, which is why GetADFControlsCollection and
            // ClearStateFromSession test each one for null.
            get { return _overviewMap; }
            set { _overviewMap = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.Toc _toc;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.Toc Toc
        {
            get { return _toc; }
            set { _toc = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.Toolbar _toolbar;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.Toolbar Toolbar
        {
            get { return _toolbar; }
            set { _toolbar = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation _navigation;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation Navigation
        {
            get { return _navigation; }
            set { _navigation = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.Magnifier _magnfier;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.Magnifier Magnifier
        {
            get { return _magnfier; }
            set { _magnfier = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.MapTips _mapTips;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.MapTips MapTips
        {
            get { return _mapTips; }
            set { _mapTips = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.ScaleBar _scaleBar;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.ScaleBar ScaleBar
        {
            get { return _scaleBar; }
            set { _scaleBar = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.ZoomLevel _zoomLevel;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.ZoomLevel ZoomLevel
        {
            get { return _zoomLevel; }
            set { _zoomLevel = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText _mapCopyrightText;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.MapCopyrightText MapCopyrightText
        {
            get { return _mapCopyrightText; }
            set { _mapCopyrightText = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.TaskManager _taskManager;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.TaskManager TaskManager
        {
            // Lazily created, so TaskManager is never null when read.
            get { if (_taskManager == null) _taskManager = new ESRI.ArcGIS.ADF.Web.UI.WebControls.TaskManager(); return _taskManager; }
            set { _taskManager = value; }
        }

        private ESRI.ArcGIS.ADF.Web.UI.WebControls.TaskResults _taskResults;
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.TaskResults TaskResults
        {
            get { if (_taskResults == null) _taskResults = new ESRI.ArcGIS.ADF.Web.UI.WebControls.TaskResults(); return _taskResults; }
            set { _taskResults = value; }
        }

        private Menu _WebMapAppLinksMenu;
        public Menu WebMapAppLinksMenu
        {
            get { return _WebMapAppLinksMenu; }
            set { _WebMapAppLinksMenu = value; }
        }

        private List<ESRI.ArcGIS.ADF.Web.UI.WebControls.HoverExpandExtender> _hoverExpandExtenders;
        public List<ESRI.ArcGIS.ADF.Web.UI.WebControls.HoverExpandExtender> HoverExpandExtenders
        {
            get { if (_hoverExpandExtenders == null) _hoverExpandExtenders = new List<ESRI.ArcGIS.ADF.Web.UI.WebControls.HoverExpandExtender>(); return _hoverExpandExtenders; }
            set { _hoverExpandExtenders = value; }
        }

        private List<ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender> _dockExtenders;
        public List<ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender> DockExtenders
        {
            get { if (_dockExtenders == null) _dockExtenders = new List<ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender>(); return _dockExtenders; }
            set { _dockExtenders = value; }
        }


        /// <summary>
        /// Returns the first dock extender whose TargetControlID equals controlID ignoring case, or
        /// null if none does. For example, "Map1" matches an extender targeting "map1". Reading
        /// DockExtenders creates an empty list if needed, so the loop never meets a null list.
        /// </summary>
        public ESRI.ArcGIS.ADF.Web.UI.WebControls.DockExtender FindDockExtenderByControlID(String controlID)
        {
            DockExtender dockExtender = null;
            foreach (var e in DockExtenders)
            {
                if (System.String.Compare(e.TargetControlID, controlID, true) == 0)
                {
                    dockExtender = e;
                    break;
                }
            }
            return dockExtender;
        }

        public ESRI.ArcGIS.ADF.Web.UI.WebControls.HoverExpandExtender FindHoverExtenderByControlID(String controlID)
        {
            HoverExpandExtender hoverExtender = null;
            foreach (var e in HoverExpandExtenders)
            {
                if (System.String.Compare(e.TargetControlID, controlID, true) == 0)
                {
                    hoverExtender = e;
                    break;
                }
            }
            return hoverExtender;
        }

        /// <summary>
        /// Collects every matching dock extender first and then every matching hover extender,
        /// using the same case-insensitive test as the Find methods above. When nothing matches,
        /// the result is an empty list, never null.
        /// </summary>
        public List<ExtenderControlBase> FindExtendersForControl(String controlID)
        {
            List<ExtenderControlBase> extendersForControl = new List<ExtenderControlBase>();
            foreach (var e in DockExtenders)
            {
                if (System.String.Compare(e.TargetControlID, controlID, true) == 0)
                    extendersForControl.Add(e);
            }
            foreach (var e in HoverExpandExtenders)
            {
                if (System.String.Compare(e.TargetControlID, controlID, true) == 0)
                    extendersForControl.Add(e);
            }
            return extendersForControl;
        }

        private List<TaskInfo> _taskInfos;
        public List<TaskInfo> TaskInfos
        {
            get { if (_taskInfos == null) _taskInfos = new List<TaskInfo>(); return _taskInfos; }
            set { _taskInfos = value; }
        }

        private Label _pageTitle;
        public Label PageTitle
        {
            get
            {
                return _pageTitle;
            }
            set
            {
                _pageTitle = value;
            }
        }

        /// <summary>
        /// A single flag that stands for the CacheInApplicationState setting of all resource
        /// managers; the setter writes it to each of them.
        /// </summary>
        public bool IsCacheTimeOutEnabled
        {
            get
            {
                try
                {
                    // The getter reads the first map resource manager if one exists, otherwise the
                    // geoprocessing manager, then the geocode manager. It uses fields, so it
                    // creates nothing, and it returns false when none are present or when the read
                    // throws.
                    if (_mapResourceManagers != null && _mapResourceManagers.Count > 0)
                        return _mapResourceManagers[0].CacheInApplicationState;
                    else if (_geoprocessingResourceManager != null)
                        return _geoprocessingResourceManager.CacheInApplicationState;
                    else if (_geocodeResourceManager != null)
                        return _geocodeResourceManager.CacheInApplicationState;
                }
                catch
                { }

                return false;
            }
            // Writes the value to every map resource manager, then to the geoprocessing and
            // geocode managers through their properties, which creates them if they are missing.
            // Each write is recorded in SetProperties. Exceptions are swallowed, so a failure
            // partway leaves the earlier managers changed and the later ones untouched.
            set
            {
                try
                {
                    // i is the position among the map resource managers, so each gets its own
                    // SetProperties entry; for example, three managers are recorded under indexes
                    // 0, 1 and 2 of their type.
                    int i = 0;
                    foreach (var mrm in MapResourceManagers)
                    {
                        mrm.CacheInApplicationState = value;
                        // Recording only when no entry exists keeps repeated sets of this flag
                        // from adding duplicate entries.
                        if (!SetProperties.HasADFWebControlPropertyBeenSet(mrm.GetType(), i, "CacheInApplicationState"))
                            SetProperties.AddADFWebControlProperty(mrm.GetType(), i, "CacheInApplicationState");
                        i++;
                    }
                    GeoprocessingResourceManager.CacheInApplicationState = value;
                    // The geoprocessing and geocode managers are single instances, so they are
                    // always recorded under index 0.
                    if (!SetProperties.HasADFWebControlPropertyBeenSet(GeoprocessingResourceManager.GetType(), 0, "CacheInApplicationState"))
                        SetProperties.AddADFWebControlProperty(GeoprocessingResourceManager.GetType(), 0, "CacheInApplicationState");
                    GeocodeResourceManager.CacheInApplicationState = value;
                    if (!SetProperties.HasADFWebControlPropertyBeenSet(GeocodeResourceManager.GetType(), 0, "CacheInApplicationState"))
                        SetProperties.AddADFWebControlProperty(GeocodeResourceManager.GetType(), 0, "CacheInApplicationState");
                }
                catch
                { }
            }
        }

        /// <summary>
        /// Defaults to the empty string rather than null.
        /// </summary>
        private String _primaryMapResource = String.Empty;
        public String PrimaryMapResource
        {
            get
            {
                return _primaryMapResource;
            }
            set
            {
                _primaryMapResource = value;
            }
        }
        private ESRI.ArcGIS.ADF.Web.Geometry.Envelope _mapInitialExtent = null;
        public ESRI.ArcGIS.ADF.Web.Geometry.Envelope MapInitialExtent
        {
            get
            {
                return _mapInitialExtent;
            }
            set
            {
                _mapInitialExtent = value;
            }
        }
        
        /// <summary>
        /// Lazily created; the IsCacheTimeOutEnabled setter records the properties it changes here
        /// as type, index and property name.
        /// </summary>
        private ControlPropertiesCollection _setProperties;
        public ControlPropertiesCollection SetProperties
        {
            get { if (_setProperties == null) _setProperties = new ControlPropertiesCollection(); return _setProperties; }
            set { _setProperties = value; }
        }
        #endregion

        /// <summary>
        /// Builds the shared control collection once, then creates a fresh control for each
        /// TaskInfo. Controls that are not ITask, and ITask controls that implement
        /// IDefaultWebConfiguration, are skipped. A task counts as invalid only when its
        /// configurator implements IWebConfiguratorValidation and reports failure, so tasks without
        /// a configurator or validator pass. The method returns false if any task failed, and
        /// errorMessagesHtml then holds one line per failure; otherwise it returns true with an
        /// empty string.
        /// </summary>
        public bool AreTaskConfigurationsValid(out String errorMessagesHtml)
        {
            StringBuilder errorMessages = new StringBuilder();
            // Building the collection initializes any uninitialized resource managers before any
            // configurator sees them.
            var theControlCollection = GetADFControlsCollection();

            bool configsValid = true;
            foreach (var taskInfo in TaskInfos)
            {
                System.Web.UI.Control theControl = (System.Web.UI.Control)taskInfo.CreateTaskControl();
                ITask theTaskControl = theControl as ITask;

                if (theTaskControl != null)
                {
                    IDefaultWebConfiguration iDefault = theControl as IDefaultWebConfiguration;
                    if (iDefault != null)
                        continue;
                    IWebConfigurator configurator = taskInfo.CreateConfigurator() as IWebConfigurator;
                    if (configurator != null)
                    {
                        // Gives the configurator the page's other controls and copies the
                        // navigation path and title from the TaskInfo onto the new control before
                        // assigning it as ControlToConfigure.
                        configurator.AdditionalControls = theControlCollection;
                        theTaskControl.NavigationPath = taskInfo.Path;
                        theTaskControl.Title = taskInfo.Title;
                        configurator.ControlToConfigure = theControl;
                        IWebConfiguratorValidation webConfigValidation = configurator as IWebConfiguratorValidation;
                        if (webConfigValidation != null)
                        {
                            string errorMessage = String.Empty; 
                            bool validConfiguration = webConfigValidation.IsConfigurationValid(out errorMessage);
                            if (!validConfiguration)
                            {
                                configsValid = false;
                                // A task titled "Search" whose validator reports "No layer" adds
                                // the line "-Search: No layer<br />".
                                errorMessages.AppendFormat(@"-{0}: {1}<br />", taskInfo.Title, errorMessage);
                            }
                        }
                    }
                }
            }
            errorMessagesHtml = errorMessages.ToString();
            return configsValid;
        }

        /// <summary>
        /// Returns true as soon as any task's control path, generated relative to
        /// AppSettings.UserControlTasksDestinationPath, equals TaskControl ignoring case. Tasks
        /// whose TaskControl is null or empty are skipped, and an empty task list gives false.
        /// </summary>
        public bool IsTaskControlInUse(String TaskControl)
        {
            foreach (var taskInfo in TaskInfos)
            {
                if (!String.IsNullOrEmpty(taskInfo.TaskControl) && String.Compare(taskInfo.GenerateTaskControlRelativePath(AppSettings.UserControlTasksDestinationPath), TaskControl, true) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        public System.Web.UI.ControlCollection GetADFControlsCollection()
        {
            // The collection is owned by a new, otherwise unused Page, which exists only to serve
            // as the owner the ControlCollection constructor requires.
            var theControlCollection = new System.Web.UI.ControlCollection(new System.Web.UI.Page());
            foreach (var mapResourceManager in MapResourceManagers)
            {
                // Each map resource manager is initialized only if it has not been initialized
                // yet, so repeated calls do not initialize it again.
                if (!mapResourceManager.Initialized)
                    mapResourceManager.Initialize();
                theControlCollection.Add(mapResourceManager);
            }

            // Only the first map resource manager is stored in the per-request Items, under
            // "esriWebControl" followed by its UniqueID. This is skipped outside a request, where
            // HttpContext.Current is null.
            if (MapResourceManagers != null && MapResourceManagers.Count > 0 && HttpContext.Current != null)
            {
                HttpContext.Current.Items[string.Format("esriWebControl{0}", MapResourceManagers[0].UniqueID)] = MapResourceManagers[0];
            }
            // The geocode and geoprocessing managers are read through their lazy properties, so
            // they are created here if they were never assigned, and then initialized the same way
            // as the map managers.
            if (!GeocodeResourceManager.Initialized)
                GeocodeResourceManager.Initialize();
            theControlCollection.Add(GeocodeResourceManager);
            
            if (!GeoprocessingResourceManager.Initialized)
                GeoprocessingResourceManager.Initialize();
            theControlCollection.Add(GeoprocessingResourceManager);
            theControlCollection.Add(TaskManager);
            theControlCollection.Add(Map);
            if (HttpContext.Current != null)
            {
                // The Map is registered in the per-request Items under the same key pattern as the
                // first map resource manager.
                HttpContext.Current.Items[string.Format("esriWebControl{0}", Map.UniqueID)] = Map;
            }
            // The optional controls are added only when assigned, and the collection keeps this
            // order.
            if (Magnifier != null)
                theControlCollection.Add(Magnifier);
            if (MapTips != null)
                theControlCollection.Add(MapTips);
            if (Navigation != null)
                theControlCollection.Add(Navigation);
            if (OverviewMap != null)
                theControlCollection.Add(OverviewMap);
            if (ScaleBar != null)
                theControlCollection.Add(ScaleBar);
            if (Toc != null)
                theControlCollection.Add(Toc);
            if (MapCopyrightText != null)
                theControlCollection.Add(MapCopyrightText);
            if (Toolbar != null)
                theControlCollection.Add(Toolbar);
            if (TaskManager != null)
                theControlCollection.Add(TaskManager);
            if (TaskResults != null)
                theControlCollection.Add(TaskResults);
            if (ZoomLevel != null)
                theControlCollection.Add(ZoomLevel);
            if (WebMapAppLinksMenu != null)
                theControlCollection.Add(WebMapAppLinksMenu);
            // The extenders are added after all other controls, dock extenders first and then
            // hover extenders.
            if (DockExtenders != null)
            {
                foreach (var de in DockExtenders)
                    theControlCollection.Add(de);
            }
            if (HoverExpandExtenders != null)
            {
                foreach (var hee in HoverExpandExtenders)
                    theControlCollection.Add(hee);
            }
            return theControlCollection;
        }

        /// <summary>
        /// Resource managers are cleared with RemoveAllSessionState(true) and the other controls
        /// with RemoveAllSessionState(false). The geocode and geoprocessing managers, TaskResults
        /// and TaskManager are read through lazy properties, so they are created before being
        /// cleared if they did not exist. The optional controls are skipped when null.
        /// </summary>
        public void ClearStateFromSession()
        {
            if (MapResourceManagers != null)
            {
                foreach (var mapresource in MapResourceManagers)
                    mapresource.StateManager.RemoveAllSessionState(true);
            }
            if (GeocodeResourceManager != null)
                GeocodeResourceManager.StateManager.RemoveAllSessionState(true);
            if (GeoprocessingResourceManager != null)
                GeoprocessingResourceManager.StateManager.RemoveAllSessionState(true);
            if (OverviewMap != null)
                OverviewMap.StateManager.RemoveAllSessionState(false);
            if (Toc != null)
                Toc.StateManager.RemoveAllSessionState(false);
            if (Toolbar != null)
                Toolbar.StateManager.RemoveAllSessionState(false);
            if (Navigation != null)
                Navigation.StateManager.RemoveAllSessionState(false);
            if (Magnifier != null)
                Magnifier.StateManager.RemoveAllSessionState(false);
            if (MapTips != null)
                MapTips.StateManager.RemoveAllSessionState(false);
            if (ScaleBar != null)
                ScaleBar.StateManager.RemoveAllSessionState(false);
            if (ZoomLevel != null)
                ZoomLevel.StateManager.RemoveAllSessionState(false);
            if (MapCopyrightText != null)
                MapCopyrightText.StateManager.RemoveAllSessionState(false);
            if (TaskResults != null)
                TaskResults.StateManager.RemoveAllSessionState(false);
            if (TaskManager != null)
                TaskManager.StateManager.RemoveAllSessionState(false);
        }
    }
}
