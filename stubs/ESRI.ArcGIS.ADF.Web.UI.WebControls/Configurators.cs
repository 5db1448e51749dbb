// Stand-in for the ESRI ADF web controls library (not served by any registry): members called by the project only.
// Contracts between task controls and the web configurators that edit them at design time.
using System;
using System.Collections.Generic;
using System.Web.UI;

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// A task control placed in a web application.
    /// </summary>
    public interface ITask
    {
        string Title { get; set; }
        /// <summary>Where the task is listed in the task menu ("A/B").</summary>
        string NavigationPath { get; set; }
        /// <summary>The resource items the task needs to work.</summary>
        List<GISResourceItemDependency> GetGISResourceItemDependencies();
    }

    public class WebConfigurationCompleteEventArgs : EventArgs
    {
        public WebConfigurationCompleteEventArgs(Control configuredWebControl, string designTimeTag)
        {
            ConfiguredWebControl = configuredWebControl;
            DesignTimeTag = designTimeTag;
        }

        /// <summary>The control with the settings made.</summary>
        public Control ConfiguredWebControl { get; private set; }
        /// <summary>The control's markup tag with those settings.</summary>
        public string DesignTimeTag { get; private set; }
    }

    public delegate void WebConfigurationCompleteEventHandler(object sender, WebConfigurationCompleteEventArgs args);

    /// <summary>
    /// A control that edits the settings of another control.
    /// </summary>
    public interface IWebConfigurator
    {
        /// <summary>The control being configured.</summary>
        Control ControlToConfigure { get; set; }
        /// <summary>Other controls of the page the configured control may refer to (resource managers...).</summary>
        ControlCollection AdditionalControls { get; set; }
        /// <summary>Whether the resources the configured control needs are there; otherwise why not.</summary>
        bool ValidateResources(out string errorMessage);
        event WebConfigurationCompleteEventHandler WebConfigurationCompleted;
        event EventHandler WebConfigurationCanceled;
    }

    /// <summary>
    /// A configurator that can check a configuration without showing it.
    /// </summary>
    public interface IWebConfiguratorValidation
    {
        bool IsConfigurationValid(out string errorMessage);
    }

    /// <summary>
    /// A control (or configurator) that knows its markup tag with default settings.
    /// </summary>
    public interface IDefaultWebConfiguration
    {
        /// <summary>The tag, with {0} for the tag prefix, for a page holding the given controls.</summary>
        string GetDefaultTag(ControlCollection controls);
    }

    /// <summary>
    /// Names the configurator class of a task control.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class WebConfiguratorAttribute : Attribute
    {
        public WebConfiguratorAttribute(Type webConfiguratorType)
        {
            WebConfiguratorType = webConfiguratorType;
        }

        public Type WebConfiguratorType { get; private set; }
    }

    /// <summary>
    /// A control type and the ID to give a new instance.
    /// </summary>
    public class ControlInfo
    {
        private readonly string _controlID;
        private readonly Type _controlType;

        public ControlInfo(string controlID, Type controlType)
        {
            _controlID = controlID;
            _controlType = controlType;
        }

        /// <summary>
        /// A new control of the type with the ID set.
        /// </summary>
        public object CreateInstance()
        {
            Control control = (Control)Activator.CreateInstance(_controlType);
            control.ID = _controlID;
            return control;
        }
    }
}
