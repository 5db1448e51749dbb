// Stand-in for the ESRI ADF task controls (not served by any registry): the two plain tasks that the task
// catalogue (003_ASP/src/App_Data/Tasks.xml) lists, and the configurator they name.
//
// TaskConfigurator renders a box for the task's title and two buttons; its callback argument
// "EventArg=ok&title=.." (URI-encoded) completes the configuration with the task's markup tag
// (tag prefix "esri"),
// "EventArg=cancel" cancels it.
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// A task that searches the attributes of the map's layers: it needs no other service.
    /// </summary>
    [WebConfigurator(typeof(TaskConfigurator))]
    [ToolboxData("<{0}:SearchAttributesTask runat=\"server\" />")]
    public class SearchAttributesTask : WebControl, ITask
    {
        public string Title
        {
            get { return (string)ViewState["Title"] ?? string.Empty; }
            set { ViewState["Title"] = value; }
        }

        public string NavigationPath
        {
            get { return (string)ViewState["NavigationPath"] ?? string.Empty; }
            set { ViewState["NavigationPath"] = value; }
        }

        public virtual List<GISResourceItemDependency> GetGISResourceItemDependencies()
        {
            return new List<GISResourceItemDependency>();
        }
    }

    /// <summary>
    /// A task that finds addresses: it needs a geocode service.
    /// </summary>
    [WebConfigurator(typeof(TaskConfigurator))]
    [ToolboxData("<{0}:FindAddressTask runat=\"server\" />")]
    public class FindAddressTask : SearchAttributesTask
    {
        public override List<GISResourceItemDependency> GetGISResourceItemDependencies()
        {
            List<GISResourceItemDependency> dependencies = base.GetGISResourceItemDependencies();
            dependencies.Add(new GISResourceItemDependency(typeof(GeocodeResourceManager), string.Empty));
            return dependencies;
        }
    }

    /// <summary>
    /// Configures a task's title (see the top of this file).
    /// </summary>
    public class TaskConfigurator : WebControl, IWebConfigurator, IWebConfiguratorValidation
    {
        public Control ControlToConfigure { get; set; }
        public ControlCollection AdditionalControls { get; set; }
        public event WebConfigurationCompleteEventHandler WebConfigurationCompleted;
        public event EventHandler WebConfigurationCanceled;

        /// <summary>
        /// A resource manager of each type the task depends on must hold an item; otherwise the
        /// supporting service is asked for.
        /// </summary>
        public bool ValidateResources(out string errorMessage)
        {
            errorMessage = string.Empty;
            foreach (GISResourceItemDependency dependency in ((ITask)ControlToConfigure).GetGISResourceItemDependencies())
            {
                bool found = false;
                if (AdditionalControls != null)
                    foreach (Control control in AdditionalControls)
                    {
                        ResourceManager manager = control as ResourceManager;
                        if (manager != null && dependency.ManagerType.IsInstanceOfType(manager))
                            foreach (GISResourceItem item in manager.Items)
                                found = true;
                    }
                if (!found)
                    throw new SupportingServiceRequiredException(string.Format("The task needs a service of a {0}.", dependency.ManagerType.Name));
            }
            return true;
        }

        /// <summary>
        /// Whether the resources the task depends on are there (see ValidateResources).
        /// </summary>
        public bool IsConfigurationValid(out string errorMessage)
        {
            try
            {
                return ValidateResources(out errorMessage);
            }
            catch (SupportingServiceRequiredException ex)
            {
                errorMessage = ex.Message;
                return false;
            }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            string send = "var argument='EventArg={0}'{1};var context=null;" + CallbackFunctionString + ";return false;";
            ITask task = ControlToConfigure as ITask;
            writer.Write("<input type=\"text\" id=\"{0}_title\" value=\"{1}\" />", ClientID, HttpUtility.HtmlAttributeEncode(task == null ? string.Empty : task.Title));
            string title = string.Format("+'&title='+encodeURIComponent(document.getElementById('{0}_title').value)", ClientID);
            writer.Write("<input type=\"button\" value=\"OK\" onclick=\"{0}\" />", HttpUtility.HtmlAttributeEncode(string.Format(send, "ok", title)));
            writer.Write("<input type=\"button\" value=\"Cancel\" onclick=\"{0}\" />", HttpUtility.HtmlAttributeEncode(string.Format(send, "cancel", string.Empty)));
        }

        public override string GetCallbackResult()
        {
            System.Collections.Specialized.NameValueCollection arguments = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);
            if (arguments["EventArg"] == "ok")
            {
                ITask task = (ITask)ControlToConfigure;
                task.Title = Uri.UnescapeDataString(arguments["title"] ?? string.Empty);
                // the tag prefix the templates register for this library
                string tag = string.Format("<esri:{0} ID=\"{1}\" runat=\"server\" Title=\"{2}\" />", ControlToConfigure.GetType().Name,
                    ControlToConfigure.ID ?? ControlToConfigure.GetType().Name + "1", HttpUtility.HtmlAttributeEncode(task.Title));
                if (WebConfigurationCompleted != null)
                    WebConfigurationCompleted(this, new WebConfigurationCompleteEventArgs(ControlToConfigure, tag));
            }
            else if (arguments["EventArg"] == "cancel" && WebConfigurationCanceled != null)
            {
                WebConfigurationCanceled(this, EventArgs.Empty);
            }
            return base.GetCallbackResult();
        }
    }
}
