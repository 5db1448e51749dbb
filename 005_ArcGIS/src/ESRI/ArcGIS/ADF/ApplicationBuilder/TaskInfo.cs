/*
 * Describes one task and serializes it as a Task XML element. Name, DisplayName, Type, TagPrefix,
 * UserControlConfigurator and TaskControl are written as attributes, while ID, Tag, Path and Title
 * stay out of the XML. The Type string is resolved to a System.Type to create the task control,
 * through ControlInfo when a tag is set and by direct instantiation otherwise. CreateConfigurator
 * looks for a configurator in a fixed order: a user control, then a WebConfiguratorAttribute type,
 * then the task control itself. Stored control and configurator names are relative and are
 * combined with AppSettings folders when read.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Xml.Serialization;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    [Serializable]
    [XmlTypeAttribute("Task")]
    public class TaskInfo
    {
        public TaskInfo()
        {

        }
        /// <summary>
        /// Only name and type are set here; every other member stays null until it is assigned.
        /// </summary>
        public TaskInfo(string name, string type)
        {
            _name = name;
            _type = type;
        }

        private string _name;
        [XmlAttributeAttribute]
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        private string _id;
        [XmlIgnore]
        public string ID
        {
            get
            {
                // The ID is created lazily. The first read of an empty ID generates a GUID with
                // its dashes removed (32 hex characters) and stores it, so later reads return the
                // same value. Setting null or empty makes the next read generate a fresh one.
                if (string.IsNullOrEmpty(_id))
                {
                    _id = Guid.NewGuid().ToString().Replace("-", "");
                }
                return _id;
            }
            set
            {
                _id = value;
            }
        }

        private string _displayName;
        [XmlAttributeAttribute]
        public string DisplayName
        {
            get
            {
                return _displayName;
            }
            set
            {
                _displayName = value;
            }
        }

        private string _type;
        [XmlAttributeAttribute]
        public string Type
        {
            get
            {
                return _type;
            }
            set
            {
                _type = value;
            }
        }

        private string _tagPrefix;
        [XmlAttributeAttribute]
        public string TagPrefix
        {
            get
            {
                return _tagPrefix;
            }
            set
            {
                _tagPrefix = value;
            }
        }

        private string _tag;
        [XmlIgnore]
        public string Tag
        {
            get
            {
                return _tag;
            }
            set
            {
                _tag = value;
            }
        }

        private string _path;
        [XmlIgnore]
        public string Path
        {
            get
            {
                // Path never returns null; an unset path reads as an empty string.
                return _path ?? string.Empty;
            }
            set
            {
                _path = value;
            }
        }

        private string _title;
        [XmlIgnore]
        public string Title
        {
            get
            {
                return _title;
            }
            set
            {
                _title = value;
            }
        }

        private string _userControlConfigurator;
        [XmlAttributeAttribute]
        public string UserControlConfigurator
        {
            get
            {
                // A null or empty name is returned as is, so callers can test IsNullOrEmpty to
                // learn whether a configurator user control is declared. Any other value is
                // combined with UserControlTaskConfiguratorsPath.
                if (string.IsNullOrEmpty(_userControlConfigurator))
                    return _userControlConfigurator;
                return VirtualPathUtility.Combine(AppSettings.UserControlTaskConfiguratorsPath, _userControlConfigurator);
            }
            set
            {
                _userControlConfigurator = value;
            }
        }

        private string _taskControl;
        [XmlAttributeAttribute]
        public string TaskControl
        {
            get
            {
                if (string.IsNullOrEmpty(_taskControl)) return _taskControl;
                // As with UserControlConfigurator, an empty value passes through unchanged.
                // Otherwise the stored name is combined with UserControlTasksPath, which yields an
                // empty string if combining fails.
                return GenerateTaskControlRelativePath(AppSettings.UserControlTasksPath);
            }
            set
            {
                _taskControl = value;
            }
        }

        public ITask CreateTaskControl()
        {
            ITask task = null;
            if (!string.IsNullOrEmpty(_tag))
            {
                // Tag holds the prefixed control tag. For example, "esri:Task1" with TagPrefix
                // "esri" leaves "Task1" as the control ID given to ControlInfo.
                string controlID = _tag.Replace(_tagPrefix + ":", "");

                Type type = GetTaskControlType();

                ControlInfo controlInfo = new ControlInfo(controlID, type);
                task = (ITask)(controlInfo.CreateInstance());

            }
            else
            {
                Type type = GetTaskControlType();

                // Without a tag, the control is created by full name from the type's own assembly.
                // The as-cast yields null if the object is not an ITask.
                task = type.Assembly.CreateInstance(type.FullName) as ITask;
            }
            return task;
        }

        public object CreateConfigurator()
        {
            Type taskType = GetTaskControlType();
            // Resolving the type first means an unresolvable Type string fails here, before any
            // configurator lookup.
            if (taskType == null) throw new ApplicationException("Could not get type information for " + this._type + " using System.Type.GetType");

            IWebConfigurator config;

            // we will first look for a user control configurator associated with this task
            // Note : we are not explicitly checking if exists on the disk ;
            // the LoadControl method will do this for us...
            if (!string.IsNullOrEmpty(this.UserControlConfigurator))
            {
                try
                {
                    config = null;
                    // A user control can only be loaded through the current Page handler. Outside
                    // a page request, config stays null and null is returned without trying the
                    // later fallbacks. Any exception from LoadControl, such as a missing file,
                    // also returns null.
                    if (HttpContext.Current != null && HttpContext.Current.Handler != null)
                    {
                        Page page = HttpContext.Current.Handler as Page;
                        if (page != null)
                        {
                            config = page.LoadControl(this.UserControlConfigurator) as IWebConfigurator;
                        }
                    }
                    return config;
                }
                catch
                {
                    // configurator can be null...
                    return null;
                }
            }

            // alternatively, look for a configurator type given by a WebConfiguratorAttribute on the task
            WebConfiguratorAttribute attrib = Attribute.GetCustomAttribute(taskType, typeof(WebConfiguratorAttribute)) as WebConfiguratorAttribute;
            if (attrib != null)
            {
                // The attribute's configurator type is created by full name from its own assembly.
                // If that type is not an IWebConfigurator, null is still returned here.
                Type configType = attrib.WebConfiguratorType;
                config = configType.Assembly.CreateInstance(configType.FullName) as IWebConfigurator;
                return config;
            }

            // finally, try the task control as its own default configuration...
            if (!string.IsNullOrEmpty(this.TaskControl))
            {
                try
                {
                    if (HttpContext.Current != null && HttpContext.Current.Handler != null)
                    {
                        Page page = HttpContext.Current.Handler as Page;
                        if (page != null)
                        {
                            // The task control serves as its own configuration only if it
                            // implements IDefaultWebConfiguration. Otherwise, or if loading
                            // throws, the method falls through to null.
                            IDefaultWebConfiguration defaultConfig = page.LoadControl(this.TaskControl) as IDefaultWebConfiguration;
                            if (defaultConfig != null) return defaultConfig;
                        }
                    }
                }
                catch
                {
                    // just ignore and move on...
                }
            }

            return null;
        }

        public Type GetTaskControlType()
        {
            // Type.GetType returns null when the type name cannot be resolved, and callers such as
            // CreateConfigurator check for that.
            return System.Type.GetType(_type);
        }

        public string GenerateTaskControlRelativePath(string relativePath)
        {
            try
            {
                // Any exception from combining, such as a value that is not a valid virtual path,
                // is swallowed and an empty string is returned instead.
                return VirtualPathUtility.Combine(relativePath, this._taskControl);
            }
            catch
            {
                // just ignore and move on...
            }
            return string.Empty;
        }

        public TaskInfo Clone()
        {
            TaskInfo t = new TaskInfo(_name, _type);
            t.TagPrefix = this.TagPrefix;
            t.DisplayName = this.DisplayName;
            t.Path = this.Path;
            t.Title = this.Title;
            t.Tag = this.Tag;
            // ID is copied through its getter. So cloning a task with no ID first generates and
            // stores one on the original, and both objects then share it.
            t.ID = this.ID;
            // The backing fields are copied directly rather than through the getters, so the clone
            // keeps the relative names and does not receive already-combined paths.
            t._taskControl = this._taskControl;
            t._userControlConfigurator = this._userControlConfigurator;

            return t;
        }
    }
}
