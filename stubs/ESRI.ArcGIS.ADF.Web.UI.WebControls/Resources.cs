// Stand-in for the ESRI ADF web controls library (not served by any registry): members called by the project only.
// Resource managers and their resource items (what a page lists of a GIS server's services), and
// the layer definitions and formats of map resources.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Web.Script.Serialization;
using System.Web.UI;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// Where a resource item's service lives: its data source and the resource in it.
    /// </summary>
    [Serializable]
    public class GISResourceItemDefinition
    {
        public GISResourceItemDefinition()
        {
        }

        public GISResourceItemDefinition(string dataSourceType, string dataSourceDefinition, string identity, string resourceDefinition)
        {
            DataSourceType = dataSourceType;
            DataSourceDefinition = dataSourceDefinition;
            Identity = identity;
            ResourceDefinition = resourceDefinition;
        }

        public string DataSourceType { get; set; }
        public string DataSourceDefinition { get; set; }
        /// <summary>The identity as written by ESRI.ArcGIS.ADF.Identity.ToString.</summary>
        public string Identity { get; set; }
        public string ResourceDefinition { get; set; }

        internal GISResourceItemDefinition Clone()
        {
            return (GISResourceItemDefinition)MemberwiseClone();
        }

        /// <summary>
        /// Reads what ToString writes (how a page's markup keeps the definition).
        /// </summary>
        public static GISResourceItemDefinition Parse(string text)
        {
            System.Collections.Specialized.NameValueCollection values = System.Web.HttpUtility.ParseQueryString(text ?? string.Empty);
            return new GISResourceItemDefinition(values["DataSourceType"], values["DataSourceDefinition"], values["Identity"], values["ResourceDefinition"]);
        }

        /// <summary>
        /// "DataSourceType=..&amp;DataSourceDefinition=..&amp;Identity=..&amp;ResourceDefinition=.." (values URL-encoded).
        /// </summary>
        public override string ToString()
        {
            return string.Format("DataSourceType={0}&DataSourceDefinition={1}&Identity={2}&ResourceDefinition={3}",
                Uri.EscapeDataString(DataSourceType ?? string.Empty), Uri.EscapeDataString(DataSourceDefinition ?? string.Empty),
                Uri.EscapeDataString(Identity ?? string.Empty), Uri.EscapeDataString(ResourceDefinition ?? string.Empty));
        }
    }

    /// <summary>
    /// A named service of a resource manager; Resource is the live resource once created.
    /// </summary>
    [Serializable]
    public abstract class GISResourceItem
    {
        [NonSerialized]
        private IGISResource _resource;
        [NonSerialized]
        private Exception _initializationFailure;

        protected GISResourceItem()
        {
            Definition = new GISResourceItemDefinition();
        }

        public string Name { get; set; }

        public GISResourceItemDefinition Definition { get; set; }

        /// <summary>The kind of resource this item holds.</summary>
        internal abstract ResourceType ResourceType { get; }

        [Browsable(false)]
        public IGISResource Resource
        {
            get { return _resource; }
        }

        /// <summary>Why the last attempt to create the resource failed, or null.</summary>
        [Browsable(false)]
        public Exception InitializationFailure
        {
            get { return _initializationFailure; }
        }

        /// <summary>
        /// Whether the resource cannot be created; asked before any attempt, it makes the first one.
        /// </summary>
        [Browsable(false)]
        public bool FailedToInitialize
        {
            get
            {
                if (_resource == null && _initializationFailure == null)
                    InitializeResource();
                return _initializationFailure != null;
            }
        }

        /// <summary>
        /// Creates the resource from the definition unless it exists; a failure is kept in
        /// InitializationFailure rather than thrown.
        /// </summary>
        public void InitializeResource()
        {
            if (_resource != null)
                return;
            try
            {
                _resource = DataSourceDiscovery.CreateResource(this);
                _initializationFailure = null;
            }
            catch (Exception ex)
            {
                _initializationFailure = ex;
            }
        }

        /// <summary>
        /// Releases the resource; the next InitializeResource creates it again.
        /// </summary>
        public void DisposeResource()
        {
            IDisposable disposable = _resource as IDisposable;
            if (disposable != null)
                disposable.Dispose();
            _resource = null;
        }

        /// <summary>
        /// A copy with the same name and settings and without the live resource.
        /// </summary>
        public virtual object Clone()
        {
            GISResourceItem copy = (GISResourceItem)MemberwiseClone();
            copy._resource = null;
            copy._initializationFailure = null;
            copy.Definition = Definition == null ? null : Definition.Clone();
            return copy;
        }
    }

    [Serializable]
    public class MapResourceItem : GISResourceItem
    {
        public MapResourceItem()
        {
            DisplaySettings = new DisplaySettings();
        }

        internal override ResourceType ResourceType
        {
            get { return ResourceType.MapResource; }
        }

        public DisplaySettings DisplaySettings { get; set; }

        /// <summary>
        /// The formats set on the layers of the map resource.
        /// </summary>
        public LayerDefinitionCollection LayerDefinitions { get; set; }

        /// <summary>
        /// Rebuilds the layer definitions from the layers of the resource (created first when there
        /// is none): one node per layer, named after it, nested as its group layers are. A layer
        /// keeps the definition it had at the same place; a new one gets a format of its fields.
        /// Marks them updated for the caller.
        /// </summary>
        public void UpdateLayerDefinitions()
        {
            InitializeResource();
            ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.MapResource resource = Resource as ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.MapResource;
            LayerDefinitionCollection definitions = new LayerDefinitionCollection();
            if (resource != null)
                AddLayerDefinitions(definitions.Nodes, resource.Layers, LayerDefinitions == null ? null : LayerDefinitions.Nodes);
            else if (LayerDefinitions != null)
                definitions = LayerDefinitions;
            LayerDefinitions = definitions;
            LayerDefinitions.Updated = true;
        }

        private static void AddLayerDefinitions(List<TreeNode<LayerDefinition>> nodes, List<ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.LayerInfo> layers, List<TreeNode<LayerDefinition>> previous)
        {
            foreach (ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.LayerInfo layer in layers)
            {
                TreeNode<LayerDefinition> before = previous == null ? null : previous.Find(n => n.Text == layer.Name);
                LayerDefinition definition = before == null ? null : before.Data;
                if (definition == null)
                {
                    definition = new LayerDefinition();
                    definition.LayerFormat.Title = layer.Name;
                    foreach (string field in layer.Fields)
                        definition.LayerFormat.Fields.Add(new LayerFormatField { Name = field, Alias = field, Visible = true });
                }
                TreeNode<LayerDefinition> node = new TreeNode<LayerDefinition>(layer.Name, definition);
                AddLayerDefinitions(node.Nodes, layer.Layers, before == null ? null : before.Nodes);
                nodes.Add(node);
            }
        }

        public override object Clone()
        {
            MapResourceItem copy = (MapResourceItem)base.Clone();
            if (DisplaySettings != null)
            {
                DisplaySettings settings = new DisplaySettings();
                settings.Visible = DisplaySettings.Visible;
                settings.Transparency = DisplaySettings.Transparency;
                settings.EnableDynamicTiling = DisplaySettings.EnableDynamicTiling;
                ImageDescriptor image = DisplaySettings.ImageDescriptor;
                if (image != null)
                {
                    settings.ImageDescriptor = new ImageDescriptor(image.ImageFormat, image.Width, image.Height);
                    settings.ImageDescriptor.Dpi = image.Dpi;
                    settings.ImageDescriptor.TransparentBackground = image.TransparentBackground;
                    settings.ImageDescriptor.TransparentColor = image.TransparentColor;
                }
                copy.DisplaySettings = settings;
            }
            return copy;
        }
    }

    [Serializable]
    public class GeocodeResourceItem : GISResourceItem
    {
        public GeocodeResourceItem()
        {
            MinCandidateScore = -1;
            MinMatchScore = -1;
        }

        internal override ResourceType ResourceType
        {
            get { return ResourceType.Geocode; }
        }

        /// <summary>Lowest score of a candidate that is shown; negative for the service default.</summary>
        public int MinCandidateScore { get; set; }
        /// <summary>Lowest score of a match; negative for the service default.</summary>
        public int MinMatchScore { get; set; }
        public bool ShowAllCandidates { get; set; }
    }

    [Serializable]
    public class GeoprocessingResourceItem : GISResourceItem
    {
        internal override ResourceType ResourceType
        {
            get { return ResourceType.Geoprocessing; }
        }
    }

    /// <summary>
    /// The items of a resource manager, in display order.
    /// </summary>
    [Serializable]
    public class ResourceItemCollection<T> : List<T> where T : GISResourceItem
    {
        /// <summary>
        /// Moves the item at one position to another.
        /// </summary>
        public void Move(int fromIndex, int toIndex)
        {
            T item = this[fromIndex];
            RemoveAt(fromIndex);
            Insert(toIndex, item);
        }
    }

    /// <summary>
    /// Base of the resource managers: a control holding resource items and creating their resources.
    /// </summary>
    public abstract class ResourceManager : WebControl
    {
        /// <summary>The items as resource items.</summary>
        internal abstract IEnumerable<GISResourceItem> Items { get; }

        /// <summary>
        /// Whether the created resources are shared through the application state.
        /// </summary>
        public bool CacheInApplicationState
        {
            get { object value = ViewState["CacheInApplicationState"]; return value != null && (bool)value; }
            set { ViewState["CacheInApplicationState"] = value; }
        }

        [Browsable(false)]
        public bool Initialized
        {
            get { object value = StateManager["Initialized"]; return value != null && (bool)value; }
        }

        /// <summary>
        /// Creates the resource of one item (failures are kept on the item).
        /// </summary>
        public void CreateResource(GISResourceItem item)
        {
            item.InitializeResource();
        }

        /// <summary>
        /// Creates the resources of all items that have none yet.
        /// </summary>
        public void CreateResources()
        {
            foreach (GISResourceItem item in Items)
                CreateResource(item);
        }

        /// <summary>
        /// Creates the resources and marks the manager initialized.
        /// </summary>
        public void Initialize()
        {
            CreateResources();
            StateManager["Initialized"] = true;
        }

        /// <summary>
        /// Renders the item names as a hidden list (the manager has no visible part).
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write("<ul style=\"display:none\">");
            foreach (GISResourceItem item in Items)
                writer.Write("<li>{0}</li>", System.Web.HttpUtility.HtmlEncode(item.Name));
            writer.Write("</ul>");
        }
    }

    public class MapResourceManager : ResourceManager
    {
        [Browsable(false)]
        public ResourceItemCollection<MapResourceItem> ResourceItems
        {
            get { return StateManager.GetOrCreate<ResourceItemCollection<MapResourceItem>>("ResourceItems"); }
        }

        internal override IEnumerable<GISResourceItem> Items
        {
            get { return ResourceItems.ToArray(); }
        }
    }

    public class GeocodeResourceManager : ResourceManager
    {
        [Browsable(false)]
        public ResourceItemCollection<GeocodeResourceItem> ResourceItems
        {
            get { return StateManager.GetOrCreate<ResourceItemCollection<GeocodeResourceItem>>("ResourceItems"); }
        }

        internal override IEnumerable<GISResourceItem> Items
        {
            get { return ResourceItems.ToArray(); }
        }
    }

    public class GeoprocessingResourceManager : ResourceManager
    {
        [Browsable(false)]
        public ResourceItemCollection<GeoprocessingResourceItem> ResourceItems
        {
            get { return StateManager.GetOrCreate<ResourceItemCollection<GeoprocessingResourceItem>>("ResourceItems"); }
        }

        internal override IEnumerable<GISResourceItem> Items
        {
            get { return ResourceItems.ToArray(); }
        }
    }

    /// <summary>
    /// A resource item a task needs: the type of the manager holding it and the item's name.
    /// </summary>
    public class GISResourceItemDependency
    {
        public GISResourceItemDependency(Type managerType, string itemName)
        {
            ManagerType = managerType;
            ItemName = itemName;
        }

        public Type ManagerType { get; private set; }
        public string ItemName { get; private set; }
    }

    /// <summary>
    /// The format and visibility of one layer of a map resource.
    /// </summary>
    [Serializable]
    public class LayerDefinition
    {
        public LayerDefinition()
        {
            LayerFormat = new LayerFormat();
        }

        public LayerFormat LayerFormat { get; set; }
    }

    /// <summary>
    /// The layer definitions of a map resource, as a tree of layer names (group layers hold their
    /// sub layers).
    /// </summary>
    [Serializable]
    public class LayerDefinitionCollection : Tree<object, LayerDefinition>
    {
        /// <summary>Set when the definitions were refreshed and not yet shown.</summary>
        public bool Updated { get; set; }

        /// <summary>
        /// Reads what ToString writes (how a page's markup keeps the definitions).
        /// </summary>
        public static LayerDefinitionCollection Parse(string text)
        {
            LayerDefinitionCollection definitions = new LayerDefinitionCollection();
            object[] nodes = new JavaScriptSerializer().DeserializeObject(string.IsNullOrEmpty(text) ? "[]" : text) as object[];
            ReadNodes(definitions.Nodes, nodes);
            return definitions;
        }

        private static void ReadNodes(List<TreeNode<LayerDefinition>> nodes, object[] json)
        {
            foreach (Dictionary<string, object> entry in json ?? new object[0])
            {
                LayerDefinition definition = null;
                if (entry["format"] != null)
                {
                    definition = new LayerDefinition();
                    definition.LayerFormat.FromJson(entry["format"] as Dictionary<string, object>);
                }
                TreeNode<LayerDefinition> node = new TreeNode<LayerDefinition>(entry["text"] as string, definition);
                ReadNodes(node.Nodes, entry["nodes"] as object[]);
                nodes.Add(node);
            }
        }

        /// <summary>
        /// The layers as JSON: [{"text":..,"format":(LayerFormat.ToJson or null),"nodes":[..]}].
        /// </summary>
        public override string ToString()
        {
            return new JavaScriptSerializer().Serialize(WriteNodes(Nodes));
        }

        private static List<Dictionary<string, object>> WriteNodes(List<TreeNode<LayerDefinition>> nodes)
        {
            List<Dictionary<string, object>> json = new List<Dictionary<string, object>>();
            foreach (TreeNode<LayerDefinition> node in nodes)
            {
                Dictionary<string, object> entry = new Dictionary<string, object>();
                entry["text"] = node.Text;
                entry["format"] = node.Data == null ? null : new JavaScriptSerializer().DeserializeObject(node.Data.LayerFormat.ToJson());
                entry["nodes"] = WriteNodes(node.Nodes);
                json.Add(entry);
            }
            return json;
        }
    }

    /// <summary>
    /// A field of a layer as shown in its format.
    /// </summary>
    [Serializable]
    public class LayerFormatField
    {
        public string Name { get; set; }
        public string Alias { get; set; }
        public bool Visible { get; set; }
    }

    [Serializable]
    public class LayerFormatFieldCollection : List<LayerFormatField>
    {
        /// <summary>
        /// The contents shown when none are set: each visible field as "Alias: {Name}", one per line
        /// (HTML line breaks when html is true).
        /// </summary>
        public string GetDefaultContents(bool html)
        {
            List<string> lines = new List<string>();
            foreach (LayerFormatField field in this)
                if (field.Visible)
                    lines.Add(string.Format(html ? "<b>{0}:</b> {{{1}}}" : "{0}: {{{1}}}", string.IsNullOrEmpty(field.Alias) ? field.Name : field.Alias, field.Name));
            return string.Join(html ? "<br/>" : "\n", lines.ToArray());
        }
    }

    /// <summary>
    /// How the features of a layer are described: a title and contents with {Field} placeholders.
    /// </summary>
    [Serializable]
    public class LayerFormat
    {
        private LayerFormatFieldCollection _fields = new LayerFormatFieldCollection();

        public string Title { get; set; }
        public string Contents { get; set; }

        public LayerFormatFieldCollection Fields
        {
            get { return _fields; }
        }

        /// <summary>
        /// {"title":..,"contents":..,"fields":[{"name":..,"alias":..,"visible":..}]}
        /// </summary>
        public string ToJson()
        {
            Dictionary<string, object> json = new Dictionary<string, object>();
            json["title"] = Title;
            json["contents"] = Contents;
            List<Dictionary<string, object>> fields = new List<Dictionary<string, object>>();
            foreach (LayerFormatField field in _fields)
            {
                Dictionary<string, object> entry = new Dictionary<string, object>();
                entry["name"] = field.Name;
                entry["alias"] = field.Alias;
                entry["visible"] = field.Visible;
                fields.Add(entry);
            }
            json["fields"] = fields;
            return new JavaScriptSerializer().Serialize(json);
        }

        /// <summary>
        /// Reads what ToJson writes, as deserialized by JavaScriptSerializer.DeserializeObject.
        /// </summary>
        public void FromJson(Dictionary<string, object> json)
        {
            if (json == null)
                return;
            object value;
            if (json.TryGetValue("title", out value))
                Title = value as string;
            if (json.TryGetValue("contents", out value))
                Contents = value as string;
            if (json.TryGetValue("fields", out value) && value is object[])
            {
                _fields.Clear();
                foreach (object item in (object[])value)
                {
                    Dictionary<string, object> entry = item as Dictionary<string, object>;
                    if (entry == null)
                        continue;
                    LayerFormatField field = new LayerFormatField();
                    object part;
                    if (entry.TryGetValue("name", out part))
                        field.Name = part as string;
                    if (entry.TryGetValue("alias", out part))
                        field.Alias = part as string;
                    if (entry.TryGetValue("visible", out part))
                        field.Visible = Convert.ToBoolean(part);
                    _fields.Add(field);
                }
            }
        }
    }

    public delegate void LayerFormatApplyChangesEventHandler(object sender, LayerFormat layerFormat);

    /// <summary>
    /// Editor of a layer format; the client sends the edited format as
    /// "EventArg=applyChanges&amp;layerFormatAsJSON=..." ('&amp;' inside the JSON written as "__amp__").
    /// </summary>
    public class LayerFormatEditor : WebControl
    {
        public event LayerFormatApplyChangesEventHandler ApplyChanges;

        public System.Web.UI.WebControls.Unit EditorHeight
        {
            get { object value = ViewState["EditorHeight"]; return value == null ? System.Web.UI.WebControls.Unit.Empty : (System.Web.UI.WebControls.Unit)value; }
            set { ViewState["EditorHeight"] = value; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            if (!EditorHeight.IsEmpty)
                writer.AddStyleAttribute(HtmlTextWriterStyle.Height, EditorHeight.ToString());
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write("<input type=\"text\" id=\"{0}_title\" /><textarea id=\"{0}_contents\"></textarea>", ClientID);
        }

        public override string GetCallbackResult()
        {
            System.Collections.Specialized.NameValueCollection arguments = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);
            string json = arguments["layerFormatAsJSON"];
            if (arguments["EventArg"] == "applyChanges" && !string.IsNullOrEmpty(json))
            {
                LayerFormat format = new LayerFormat();
                format.FromJson(new JavaScriptSerializer().DeserializeObject(json.Replace("__amp__", "&")) as Dictionary<string, object>);
                if (ApplyChanges != null)
                    ApplyChanges(this, format);
            }
            return base.GetCallbackResult();
        }
    }
}
