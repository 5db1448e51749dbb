// Stand-in for the ESRI ADF web controls library (not served by any registry): members called by the project only.
// Data source discovery: the registered data source types, their definers, and conversions between
// data source/resource infos, resource items and tree nodes.
//
// Registered types come from appSettings entries named "DataSourceType:<type name>" whose value is
// "<definer class>, <definer assembly>|<data source class>, <data source assembly>". The definer is
// a web control implementing IDataSourceDefiner (see DataSourceDefinerWeb); the data source class
// implements IGISDataSource and has a parameterless constructor.
//
// GISServerDefiner is the definer of the GIS server stand-in's data source type (see its comment).
//
// A configurable resource definition is a list "name=value;name=value": each pair is one
// configuration parameter.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Text;
using System.Web.UI;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// Where discovered resources are used: shown in a map, used by tasks as services, or both.
    /// </summary>
    public enum DataSourceDiscoveryTarget
    {
        View = 0,
        Services = 1,
        All = 2
    }

    /// <summary>
    /// The class of a registered data source type's definer.
    /// </summary>
    public class TypeConfig
    {
        public TypeConfig(string className, string assemblyName, string dataSourceClassName, string dataSourceAssemblyName)
        {
            ClassName = className;
            AssemblyName = assemblyName;
            DataSourceClassName = dataSourceClassName;
            DataSourceAssemblyName = dataSourceAssemblyName;
        }

        public string ClassName { get; private set; }
        public string AssemblyName { get; private set; }
        internal string DataSourceClassName { get; private set; }
        internal string DataSourceAssemblyName { get; private set; }
    }

    /// <summary>
    /// A web control that lets the user define a data source (server address, identity) and lists
    /// the data source's resources. Each data source type has its own definer class.
    /// </summary>
    public abstract class DataSourceDefinerWeb : WebControl, IDataSourceDefiner
    {
        public event DataSourceDefinitionCompletedEventHandler DefinitionCompleted;
        public event DataSourceDefinitionCanceledEventHandler DefinitionCanceled;

        public string DataSourceType { get; set; }
        public ResourceType[] ResourceTypes { get; set; }
        public Identity Identity { get; set; }
        /// <summary>The data source definition (e.g. the server address).</summary>
        public string Definition { get; set; }
        /// <summary>Base URL of the definer's scripts and images when not embedded.</summary>
        public string WebResourceLocation { get; set; }

        /// <summary>
        /// The data source and its resources of the allowed types as a tree; error is empty on success.
        /// </summary>
        public abstract DataSourceInfoTree GetDataSourceInfo(bool includeResources, out string error);

        protected virtual void OnDefinitionCompleted(EventArgs e)
        {
            if (DefinitionCompleted != null)
                DefinitionCompleted(this, e);
        }

        protected virtual void OnDefinitionCanceled(EventArgs e)
        {
            if (DefinitionCanceled != null)
                DefinitionCanceled(this, e);
        }
    }

    /// <summary>
    /// Definer of a data source of the GIS server stand-in (ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.GISDataSource or
    /// the subclass registered for its type): the url of the server's services (a local server's host name) and an optional
    /// identity. It renders a labelled box for each and two buttons; its callback argument
    /// "EventArg=define&amp;definition=..&amp;user=..&amp;password=..&amp;domain=.." (values URI-encoded) completes the definition, "EventArg=cancel" cancels it.
    /// </summary>
    public class GISServerDefiner : DataSourceDefinerWeb
    {
        public override DataSourceInfoTree GetDataSourceInfo(bool includeResources, out string error)
        {
            error = string.Empty;
            try
            {
                DataSourceInfo info = new DataSourceInfo(Definition, Identity, DataSourceType);
                ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.GISDataSource dataSource =
                    (ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.GISDataSource)DataSourceDiscovery.CreateDataSourceInstance(null, info);
                return dataSource.GetDataSourceInfoTree(info, ResourceTypes, includeResources);
            }
            catch (Exception ex)
            {
                error = ex.Message;
                return null;
            }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            string send = "var argument='EventArg={0}'{1};var context=null;" + CallbackFunctionString + ";return false;";
            string fields = string.Empty;
            string[] labels = { DataSourceType == "ArcGIS Server Local" ? "Host name" : "Server URL", "User", "Password", "Domain" };
            string[] names = { "definition", "user", "password", "domain" };
            for (int i = 0; i < names.Length; i++)
            {
                string field = names[i];
                writer.Write("<div><label>{3}<br /><input type=\"{0}\" id=\"{1}_{2}\" style=\"width:95%\" /></label></div>", field == "password" ? "password" : "text", ClientID, field, labels[i]);
                fields += string.Format("+'&{0}='+encodeURIComponent(document.getElementById('{1}_{0}').value)", field, ClientID);
            }
            writer.Write("<input type=\"button\" value=\"OK\" onclick=\"{0}\" />", System.Web.HttpUtility.HtmlAttributeEncode(string.Format(send, "define", fields)));
            writer.Write("<input type=\"button\" value=\"Cancel\" onclick=\"{0}\" />", System.Web.HttpUtility.HtmlAttributeEncode(string.Format(send, "cancel", string.Empty)));
        }

        public override string GetCallbackResult()
        {
            System.Collections.Specialized.NameValueCollection arguments = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);
            if (arguments["EventArg"] == "define")
            {
                Definition = Uri.UnescapeDataString(arguments["definition"] ?? string.Empty);
                string user = Uri.UnescapeDataString(arguments["user"] ?? string.Empty);
                Identity = user.Length == 0 ? null : new Identity(user, Uri.UnescapeDataString(arguments["password"] ?? string.Empty),
                    Uri.UnescapeDataString(arguments["domain"] ?? string.Empty));
                OnDefinitionCompleted(EventArgs.Empty);
            }
            else if (arguments["EventArg"] == "cancel")
            {
                OnDefinitionCanceled(EventArgs.Empty);
            }
            return base.GetCallbackResult();
        }
    }

    public static class DataSourceDiscovery
    {
        private const string SettingPrefix = "DataSourceType:";

        /// <summary>
        /// The registered data source types by name (see the top of this file). Every registered
        /// type serves all targets.
        /// </summary>
        public static Dictionary<string, TypeConfig> GetDiscoverableDataSourceTypes(string target)
        {
            Dictionary<string, TypeConfig> types = new Dictionary<string, TypeConfig>();
            foreach (string key in ConfigurationManager.AppSettings.AllKeys)
            {
                if (!key.StartsWith(SettingPrefix, StringComparison.Ordinal))
                    continue;
                string[] classes = (ConfigurationManager.AppSettings[key] ?? string.Empty).Split('|');
                string[] definer = SplitTypeName(classes[0]);
                string[] dataSource = SplitTypeName(classes.Length > 1 ? classes[1] : string.Empty);
                types[key.Substring(SettingPrefix.Length)] = new TypeConfig(definer[0], definer[1], dataSource[0], dataSource[1]);
            }
            return types;
        }

        private static string[] SplitTypeName(string typeName)
        {
            int comma = typeName.IndexOf(',');
            if (comma < 0)
                return new string[] { typeName.Trim(), string.Empty };
            return new string[] { typeName.Substring(0, comma).Trim(), typeName.Substring(comma + 1).Trim() };
        }

        private static TypeConfig GetTypeConfig(string dataSourceType, string target)
        {
            TypeConfig config;
            if (dataSourceType == null || !GetDiscoverableDataSourceTypes(target).TryGetValue(dataSourceType, out config))
                return null;
            return config;
        }

        private static object CreateInstance(string className, string assemblyName)
        {
            Type type = Type.GetType(string.IsNullOrEmpty(assemblyName) ? className : className + ", " + assemblyName, true);
            return Activator.CreateInstance(type);
        }

        /// <summary>
        /// A new definer of the data source type; null with an error message when the type is not
        /// registered or its definer cannot be created. errorMessage is null on success.
        /// </summary>
        public static IDataSourceDefiner CreateDataSourceDefiner(string dataSourceType, string target, out string errorMessage)
        {
            errorMessage = null;
            TypeConfig config = GetTypeConfig(dataSourceType, target);
            if (config == null)
            {
                errorMessage = string.Format("The data source type '{0}' is not registered.", dataSourceType);
                return null;
            }
            try
            {
                IDataSourceDefiner definer = CreateInstance(config.ClassName, config.AssemblyName) as IDataSourceDefiner;
                if (definer == null)
                    errorMessage = string.Format("The definer of the data source type '{0}' is not a data source definer.", dataSourceType);
                else
                    definer.DataSourceType = dataSourceType;
                return definer;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// A new data source of the info's type, set to its definition and identity.
        /// </summary>
        public static IGISDataSource CreateDataSourceInstance(string name, DataSourceInfo dataSourceInfo)
        {
            TypeConfig config = GetTypeConfig(dataSourceInfo.DataSourceType, DataSourceDiscoveryTarget.All.ToString());
            if (config == null || string.IsNullOrEmpty(config.DataSourceClassName))
                throw new NotSupportedException(string.Format("No data source class is registered for the type '{0}'.", dataSourceInfo.DataSourceType));
            IGISDataSource dataSource = (IGISDataSource)CreateInstance(config.DataSourceClassName, config.DataSourceAssemblyName);
            dataSource.DataSourceDefinition = dataSourceInfo.DataSourceDefinition;
            dataSource.Identity = dataSourceInfo.Identity == null ? null : dataSourceInfo.Identity.ToString();
            return dataSource;
        }

        /// <summary>
        /// The live resource of an item, opened through a data source of its type.
        /// </summary>
        internal static IGISResource CreateResource(GISResourceItem item)
        {
            GISResourceItemDefinition definition = item.Definition;
            if (definition == null || string.IsNullOrEmpty(definition.DataSourceType))
                throw new InvalidOperationException(string.Format("The resource item '{0}' has no data source.", item.Name));
            IGISDataSource dataSource = CreateDataSourceInstance(item.Name, new DataSourceInfo(definition.DataSourceDefinition,
                ESRI.ArcGIS.ADF.Identity.FromString(definition.Identity), definition.DataSourceType));
            return dataSource.CreateResource(definition.ResourceDefinition, item.Name);
        }

        /// <summary>
        /// A resource item (map, geocode or geoprocessing by the resource type) for the resource.
        /// </summary>
        public static GISResourceItem ToResourceItem(IDataSourceDefiner definer, DataSourceInfo dataSourceInfo, ResourceInfo resourceInfo, string name)
        {
            GISResourceItem item;
            switch (resourceInfo.Type)
            {
                case ResourceType.Geocode:
                    item = new GeocodeResourceItem();
                    break;
                case ResourceType.Geoprocessing:
                    item = new GeoprocessingResourceItem();
                    break;
                default:
                    item = new MapResourceItem();
                    break;
            }
            item.Name = name;
            item.Definition = new GISResourceItemDefinition(dataSourceInfo.DataSourceType, dataSourceInfo.DataSourceDefinition,
                dataSourceInfo.Identity == null ? null : dataSourceInfo.Identity.ToString(), resourceInfo.ResourceDefinition);
            return item;
        }

        /// <summary>
        /// The data source and resource infos of a resource item.
        /// </summary>
        public static void FromResourceItem(GISResourceItem item, IDataSourceDefiner definer, string target, ref DataSourceInfo dataSourceInfo, ref ResourceInfo resourceInfo)
        {
            GISResourceItemDefinition definition = item.Definition;
            dataSourceInfo = new DataSourceInfo(definition.DataSourceDefinition, ESRI.ArcGIS.ADF.Identity.FromString(definition.Identity), definition.DataSourceType);
            string resourceDefinition = definition.ResourceDefinition ?? string.Empty;
            resourceInfo = new ResourceInfo(resourceDefinition, item.ResourceType, resourceDefinition.Contains("="), true);
        }

        /// <summary>
        /// Read-only facts about a resource, by label.
        /// </summary>
        public static Dictionary<string, string> GetResourceProperties(DataSourceInfo dataSourceInfo, ResourceInfo resourceInfo, string target)
        {
            Dictionary<string, string> properties = new Dictionary<string, string>();
            properties["Data source type"] = dataSourceInfo.DataSourceType;
            properties["Data source"] = dataSourceInfo.DataSourceDefinition;
            properties["Resource"] = resourceInfo.ResourceDefinition;
            return properties;
        }

        /// <summary>
        /// The configuration parameters of a configurable resource (see the top of this file), by name.
        /// </summary>
        public static Dictionary<string, UIParameter> GetResourceConfigParameters(DataSourceInfo dataSourceInfo, ResourceInfo resourceInfo, string target)
        {
            Dictionary<string, UIParameter> parameters = new Dictionary<string, UIParameter>();
            if (!resourceInfo.Configurable || string.IsNullOrEmpty(resourceInfo.ResourceDefinition))
                return parameters;
            foreach (string pair in resourceInfo.ResourceDefinition.Split(';'))
            {
                int equals = pair.IndexOf('=');
                if (equals > 0)
                {
                    string name = pair.Substring(0, equals);
                    parameters[name] = new UIParameter(false, name, string.Empty, pair.Substring(equals + 1));
                }
            }
            return parameters;
        }

        /// <summary>
        /// Writes the values of the resource's configuration parameters found in parameters into a new
        /// resource info; other entries of parameters are ignored.
        /// </summary>
        public static void ApplyResourceConfiguration(ref DataSourceInfo dataSourceInfo, ref ResourceInfo resourceInfo, Dictionary<string, UIParameter> parameters, string target)
        {
            StringBuilder definition = new StringBuilder();
            foreach (KeyValuePair<string, UIParameter> current in GetResourceConfigParameters(dataSourceInfo, resourceInfo, target))
            {
                UIParameter edited;
                string value = parameters != null && parameters.TryGetValue(current.Key, out edited) ? edited.DefaultValue : current.Value.DefaultValue;
                if (definition.Length > 0)
                    definition.Append(';');
                definition.Append(current.Key).Append('=').Append(value);
            }
            if (definition.Length > 0)
                resourceInfo = new ResourceInfo(definition.ToString(), resourceInfo.Type, resourceInfo.Configurable, true);
        }

        /// <summary>
        /// A tree view node for a data source info tree, with the same texts, data and children.
        /// </summary>
        public static TreeViewPlusNode ToTreeViewPlusNode(DataSourceInfoTree tree, WebResourceLocation location)
        {
            return ToTreeViewPlusNode((DataSourceInfoTreeNode)tree);
        }

        private static TreeViewPlusNode ToTreeViewPlusNode(DataSourceInfoTreeNode infoNode)
        {
            TreeViewPlusNode node = new TreeViewPlusNode(infoNode.Text);
            node.Data = infoNode.Data;
            node.ShowCheckBox = false;
            node.ShowClearButton = false;
            foreach (DataSourceInfoTreeNode child in infoNode.Nodes)
                node.Nodes.Add(ToTreeViewPlusNode(child));
            return node;
        }

        /// <summary>
        /// A tree view node for a data source, named after the host (or the type when there is none).
        /// </summary>
        public static TreeViewPlusNode CreateNewDataSourceNode(DataSourceInfo dataSourceInfo, string host)
        {
            TreeViewPlusNode node = new TreeViewPlusNode(string.IsNullOrEmpty(host) ? dataSourceInfo.DataSourceType : host);
            node.Data = dataSourceInfo;
            node.ShowCheckBox = false;
            node.ShowClearButton = false;
            return node;
        }
    }

    /// <summary>
    /// Conversions to callback results.
    /// </summary>
    public static class Converter
    {
        /// <summary>
        /// Results that load the scripts on the client: a script with a source is loaded by URL
        /// ("invoke" of loadScript with the URL), inline code is evaluated.
        /// </summary>
        public static CallbackResultCollection ToCallbackResults(ScriptTag[] scriptTags)
        {
            CallbackResultCollection results = new CallbackResultCollection();
            if (scriptTags == null)
                return results;
            foreach (ScriptTag tag in scriptTags)
            {
                if (!string.IsNullOrEmpty(tag.Source))
                    results.Add(new CallbackResult(null, null, "invoke", "loadScript", tag.Source));
                if (!string.IsNullOrEmpty(tag.Code))
                    results.Add(CallbackResult.CreateJavaScript(tag.Code));
            }
            return results;
        }
    }
}
