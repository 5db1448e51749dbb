// Stand-in for the ESRI ADF map server data source (not served by any registry): a data source that
// reaches the GIS server stand-in (stubs/GISServer/Services.cs) over HTTP. Its definition is the url
// of the server's services (e.g. http://127.0.0.1:8096/services), a local connection's a host name
// (GISDataSourceLocal in ArcGISServer.cs); a resource definition is the service's path under it,
// "<folder>/<name>/<type>" (type MapServer, GeocodeServer or GPServer).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Text;
using System.Web;
using System.Xml;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.Geometry;

namespace ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer
{
    /// <summary>
    /// A layer of a map service: its name, attribute fields and, for a group layer, its layers.
    /// </summary>
    [Serializable]
    public class LayerInfo
    {
        public LayerInfo(string name, string[] fields)
        {
            Name = name;
            Fields = fields;
            Layers = new List<LayerInfo>();
        }

        public string Name { get; private set; }
        public string[] Fields { get; private set; }
        public List<LayerInfo> Layers { get; private set; }
    }

    /// <summary>
    /// The services of a GIS server reached over HTTP.
    /// </summary>
    public class GISDataSource : IGISDataSource, IDataSourceDiscovery
    {
        public string DataSourceDefinition { get; set; }
        public string Identity { get; set; }

        /// <summary>The url of the server's services.</summary>
        protected virtual string ServicesUrl
        {
            get { return DataSourceDefinition; }
        }

        internal XmlElement Get(string path)
        {
            string url = ServicesUrl.TrimEnd('/') + (string.IsNullOrEmpty(path) ? string.Empty : "/" + path);
            using (WebClient client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                XmlDocument document = new XmlDocument();
                document.LoadXml(client.DownloadString(url));
                return document.DocumentElement;
            }
        }

        internal byte[] GetBytes(string path)
        {
            using (WebClient client = new WebClient())
                return client.DownloadData(ServicesUrl.TrimEnd('/') + "/" + path);
        }

        private static ResourceType? TypeOf(string serviceType)
        {
            switch (serviceType)
            {
                case "MapServer": return ResourceType.MapServer;
                case "GeocodeServer": return ResourceType.GeocodeServer;
                case "GPServer": return ResourceType.GeoprocessingServer;
                default: return null;
            }
        }

        /// <summary>
        /// The server's services of the given types as a tree: a folder node for each folder, a
        /// node with a ResourceInfo for each service (without them when includeResources is false).
        /// </summary>
        public DataSourceInfoTree GetDataSourceInfoTree(DataSourceInfo dataSourceInfo, ResourceType[] types, bool includeResources)
        {
            DataSourceInfoTree tree = new DataSourceInfoTree(DataSourceDefinition, dataSourceInfo);
            if (!includeResources)
                return tree;
            foreach (XmlElement service in Get(null).SelectNodes("Service"))
            {
                ResourceType? type = TypeOf(service.GetAttribute("Type"));
                if (type == null || (types != null && Array.IndexOf(types, type.Value) < 0))
                    continue;
                string[] path = service.GetAttribute("Name").Split('/');
                DataSourceInfoTreeNode parent = tree;
                for (int i = 0; i < path.Length - 1; i++)
                {
                    DataSourceInfoTreeNode folder = parent.Nodes.Find(n => n.Data == null && n.Text == path[i]);
                    if (folder == null)
                    {
                        folder = new DataSourceInfoTreeNode(path[i], null);
                        parent.Nodes.Add(folder);
                    }
                    parent = folder;
                }
                string definition = service.GetAttribute("Name") + "/" + service.GetAttribute("Type");
                parent.Nodes.Add(new DataSourceInfoTreeNode(path[path.Length - 1], new ResourceInfo(definition, type.Value, false, true)));
            }
            return tree;
        }

        /// <summary>
        /// Opens the service the resource definition names.
        /// </summary>
        public IGISResource CreateResource(string resourceDefinition, string name)
        {
            XmlElement details = Get(resourceDefinition);
            if (details.Name == "MapServer")
                return new MapResource(name, this, details);
            return new GISResource(name, this, details);
        }

        public string GetResourceDetails(ResourceInfo resourceInfo, WebResourceLocation location, out ScriptTag[] scriptTags)
        {
            scriptTags = new ScriptTag[0];
            XmlElement details = Get(resourceInfo.ResourceDefinition);
            StringBuilder html = new StringBuilder("<table>");
            foreach (XmlAttribute attribute in details.Attributes)
                html.AppendFormat("<tr><td><strong>{0}</strong></td><td>{1}</td></tr>", HttpUtility.HtmlEncode(attribute.Name), HttpUtility.HtmlEncode(attribute.Value));
            List<string> layers = new List<string>();
            foreach (XmlElement layer in details.SelectNodes(".//Layer"))
                layers.Add(layer.GetAttribute("Name"));
            if (layers.Count > 0)
                html.AppendFormat("<tr><td><strong>Layers</strong></td><td>{0}</td></tr>", HttpUtility.HtmlEncode(string.Join(", ", layers.ToArray())));
            return html.Append("</table>").ToString();
        }
    }

    /// <summary>
    /// A geocode or geoprocessing service; Properties holds what the server tells of it (Fields, Tasks).
    /// </summary>
    public class GISResource : IGISResource
    {
        private readonly IGISDataSource _dataSource;

        internal GISResource(string name, IGISDataSource dataSource, XmlElement details)
        {
            Name = name;
            _dataSource = dataSource;
            Properties = new Dictionary<string, string>();
            foreach (XmlAttribute attribute in details.Attributes)
                Properties[attribute.Name] = attribute.Value;
        }

        public string Name { get; set; }

        public IGISDataSource DataSource
        {
            get { return _dataSource; }
        }

        public Dictionary<string, string> Properties { get; private set; }

        public virtual bool SupportsFunctionality(Type functionalityType)
        {
            // Every type gives false here and CreateFunctionality gives null, so a geocode or
            // geoprocessing resource of this stub offers no functionality, unlike the ADF, whose
            // geocode and geoprocessing resources create geocode and geoprocessing
            // functionalities.
            return false;
        }

        public virtual IGISFunctionality CreateFunctionality(Type functionalityType, string name)
        {
            return null;
        }
    }

    /// <summary>
    /// A map service: its extent, spatial reference and layers; it draws maps.
    /// </summary>
    public class MapResource : GISResource, IMapResource
    {
        internal MapResource(string name, GISDataSource dataSource, XmlElement details)
            : base(name, dataSource, details)
        {
            ResourceDefinition = details.GetAttribute("Name") + "/MapServer";
            MapInformation = new MapInformation(details);
            DisplaySettings = new DisplaySettings();
            Layers = ReadLayers(details);
        }

        internal string ResourceDefinition { get; private set; }
        public IMapInformation MapInformation { get; private set; }
        public DisplaySettings DisplaySettings { get; set; }
        public List<LayerInfo> Layers { get; private set; }

        private static List<LayerInfo> ReadLayers(XmlElement parent)
        {
            List<LayerInfo> layers = new List<LayerInfo>();
            foreach (XmlElement element in parent.SelectNodes("Layer"))
            {
                string fields = element.GetAttribute("Fields");
                LayerInfo layer = new LayerInfo(element.GetAttribute("Name"), fields.Length == 0 ? new string[0] : fields.Split(','));
                layer.Layers.AddRange(ReadLayers(element));
                layers.Add(layer);
            }
            return layers;
        }

        public override bool SupportsFunctionality(Type functionalityType)
        {
            return functionalityType == typeof(IMapFunctionality);
        }

        public override IGISFunctionality CreateFunctionality(Type functionalityType, string name)
        {
            return SupportsFunctionality(functionalityType) ? new MapFunctionality(this) : null;
        }
    }

    /// <summary>
    /// The extents (default and full are the service's extent) and spatial reference of a map service.
    /// </summary>
    public class MapInformation : IMapInformation
    {
        internal MapInformation(XmlElement details)
        {
            string[] extent = details.GetAttribute("Extent").Split(',');
            double[] values = new double[4];
            for (int i = 0; i < 4; i++)
                values[i] = double.Parse(extent[i], CultureInfo.InvariantCulture);
            FullExtent = new Envelope(values[0], values[1], values[2], values[3]);
            int wkid;
            int.TryParse(details.GetAttribute("Wkid"), out wkid);
            Wkid = wkid;
        }

        public Envelope DefaultExtent
        {
            get { return (Envelope)FullExtent.Clone(); }
        }

        public Envelope FullExtent { get; private set; }

        /// <summary>The well-known id of the spatial reference.</summary>
        public int Wkid { get; private set; }

        public TileCacheInfo TileCacheInfo
        {
            // Always null in this stub, so no map service looks cached, whereas in the ADF a
            // cached map service describes its tile cache here.
            get { return null; }
        }
    }

    /// <summary>
    /// Draws a map service's map through the server's export.
    /// </summary>
    public class MapFunctionality : IMapFunctionality
    {
        private readonly MapResource _resource;

        internal MapFunctionality(MapResource resource)
        {
            _resource = resource;
            ImageDescriptor image = resource.DisplaySettings.ImageDescriptor;
            DisplaySettings = new DisplaySettings();
            DisplaySettings.ImageDescriptor = new ImageDescriptor(image.ImageFormat, image.Width, image.Height);
            DisplaySettings.ImageDescriptor.TransparentBackground = image.TransparentBackground;
        }

        public IGISResource Resource
        {
            get { return _resource; }
        }

        public DisplaySettings DisplaySettings { get; private set; }

        public bool Supports(string operation)
        {
            return operation == "DrawExtent";
        }

        public MapImage DrawExtent(Envelope extent)
        {
            ImageDescriptor image = DisplaySettings.ImageDescriptor;
            string format = image.ImageFormat == ImageFormat.JPG ? "jpg" : image.ImageFormat == ImageFormat.GIF ? "gif" : "png";
            string query = string.Format(CultureInfo.InvariantCulture, "{0}/export?bbox={1},{2},{3},{4}&size={5},{6}&format={7}&transparent={8}",
                _resource.ResourceDefinition, extent.XMin, extent.YMin, extent.XMax, extent.YMax, image.Width, image.Height, format,
                image.TransparentBackground ? "true" : "false");
            byte[] bytes = ((GISDataSource)_resource.DataSource).GetBytes(query);
            MapImage map = new MapImage(new MimeData(bytes, Converter.ToMicrosoftImageFormat(image.ImageFormat)));
            map.ImageExtent = extent;
            return map;
        }
    }
}
