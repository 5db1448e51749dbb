using System;
using System.Collections.Generic;
using System.Web;
using System.Collections;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    /// <summary>
    /// Holds the state of the wizard; it is stored in Session state,
    /// maintaining state across page roundtrips and the steps of the wizard.
    /// </summary>
    [Serializable]
    public class WizardState : IDisposable
    {
        private WizardState() { }

        private const string wizardStateKey = "SiteBuilder_WizardState";

        /// <summary>
        /// Signals what is present in the metadata property.
        /// </summary>
        private WizardMode _wizardMode;
        public WizardMode WizardMode { get { return _wizardMode; } set { _wizardMode = value; } }

        private string _configPath;
        /// <summary>
        /// Represents the filename part in the web app metadata path if the metadata source is filesystem
        /// </summary>
        public string ConfigPath
        {
            get { return _configPath; }
            set { _configPath = value; }
        }

        private global::ADFWebApplication _ApplicationModel;
        /// <summary>
        /// The model object for the web application, maintained through all screens
        /// </summary>
        public global::ADFWebApplication ApplicationModel
        {
            get { return _ApplicationModel; }
            set { _ApplicationModel = value; }
        }

        private Hashtable _tempSettings = new Hashtable();
        /// <summary>
        /// Fields which are not present in ApplicationModel type, but are used for temporarily storing values during a step are stored in this collection
        /// </summary>
        public Hashtable TempSettings { get { return _tempSettings; } }
        
        /// <summary>
        /// Indicates whether this site has local datasources
        /// </summary>
        public bool HasArcGISLocalDatasources() { return ApplicationModel.HasArcGISLocalDatasources(); }
      
        public void ChangeWebApplicationIdentity(ESRI.ArcGIS.ADF.Identity iden)
        {
            _ApplicationModel.WebApplicationIdentity = iden;
        }

        #region Load Save

        public void LoadFromPhysicalPath(string websitePhysicalPath, Site webSite)
        {
            _ApplicationModel = null;

            _ApplicationModel = new ADFWebApplication(websitePhysicalPath);
            _ApplicationModel.Website = webSite;

            _ApplicationModel.LoadWebApplicationFromPhysicalPath(true);
        }
        public void SaveToPhysicalPath(string webSitePhysicalPath)
        {
            _ApplicationModel.WebsitePhysicalPath = webSitePhysicalPath;

            _ApplicationModel.SaveToPhysicalPath();
            _ApplicationModel.PerformWebsiteHousekeeping();
        }

        /// <summary>
        /// Gets the object stored in the current Session;
        /// If not present in session, creates a new one and stores it in Session
        /// </summary>
        public static WizardState Current
        {
            get
            {
                WizardState current = null;
                if (HttpContext.Current != null && HttpContext.Current.Session != null)
                {
                    current = (WizardState)HttpContext.Current.Session[wizardStateKey];
                }
                if(current==null)
                {
                    current = new WizardState();
                    if (HttpContext.Current != null && HttpContext.Current.Session != null)
                    {
                        HttpContext.Current.Session[wizardStateKey] = current;
                    }
                    else
                    {
                        throw new ApplicationException("Unable to retrieve session from HttpContext");
                    }
                }
                return current;
            }
        }
        public static void Clear()
        {
            if (Current._ApplicationModel != null)
                Current._ApplicationModel.ClearStateFromSession();
            Current.Dispose();
            Current._ApplicationModel = null;
            Current.TempSettings.Clear();
            HttpContext.Current.Session[wizardStateKey] = null;
            HttpContext.Current.Session.Remove(wizardStateKey);
        }
        #endregion
        #region IDisposable Members

        public void Dispose()
        {
            TempSettings.Clear();

            if (ApplicationModel != null)
            {
                ApplicationModel.ClearStateFromSession();
            }
            ApplicationModel = null;
        }
        #endregion
    }
}
