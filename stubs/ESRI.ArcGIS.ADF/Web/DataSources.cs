// Stand-in for the ESRI ADF web data source library (not served by any registry): members called by the project only.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Xml;
using ESRI.ArcGIS.ADF.Web.Geometry;

namespace ESRI.ArcGIS.ADF.Web.DataSources
{
    /// <summary>
    /// Kinds of resource a data source offers. The ...Server names are the same kinds as the
    /// map server offers them.
    /// </summary>
    public enum ResourceType
    {
        MapResource = 0,
        Geocode = 1,
        Geoprocessing = 2,
        MapServer = MapResource,
        GeocodeServer = Geocode,
        GeoprocessingServer = Geoprocessing
    }

    /// <summary>
    /// A data source: its type (e.g. "ArcGIS Server Internet"), its definition (e.g. a url or
    /// host name) and the identity used to reach it. Two infos with the same type and definition
    /// are equal.
    /// </summary>
    [Serializable]
    public class DataSourceInfo
    {
        private string _dataSourceDefinition;
        private Identity _identity;
        private string _dataSourceType;

        public DataSourceInfo(string dataSourceDefinition, Identity identity, string dataSourceType)
        {
            _dataSourceDefinition = dataSourceDefinition;
            _identity = identity;
            _dataSourceType = dataSourceType;
        }

        public string DataSourceDefinition
        {
            get { return _dataSourceDefinition; }
        }

        public Identity Identity
        {
            get { return _identity; }
            set { _identity = value; }
        }

        public string DataSourceType
        {
            get { return _dataSourceType; }
        }

        public override bool Equals(object obj)
        {
            DataSourceInfo other = obj as DataSourceInfo;
            return other != null && other._dataSourceType == _dataSourceType && other._dataSourceDefinition == _dataSourceDefinition;
        }

        public override int GetHashCode()
        {
            return (_dataSourceType ?? string.Empty).GetHashCode() ^ (_dataSourceDefinition ?? string.Empty).GetHashCode();
        }
    }

    /// <summary>
    /// A list of data sources, kept in an XML file:
    /// &lt;DataSources&gt;&lt;DataSource Type="..." Definition="..." Identity="..." /&gt;&lt;/DataSources&gt;
    /// (Identity as written by Identity.ToString).
    /// </summary>
    [Serializable]
    public class DataSourceInfoCollection : Collection<DataSourceInfo>
    {
        public DataSourceInfoCollection()
        {
        }

        /// <summary>Reads the data sources in filePath; empty when there is no such file.</summary>
        public DataSourceInfoCollection(string filePath)
        {
            if (!File.Exists(filePath))
                return;
            XmlDocument document = new XmlDocument();
            document.Load(filePath);
            foreach (XmlElement element in document.DocumentElement.SelectNodes("DataSource"))
            {
                Add(new DataSourceInfo(element.GetAttribute("Definition"),
                    Identity.FromString(element.GetAttribute("Identity")), element.GetAttribute("Type")));
            }
        }

        /// <summary>Writes the data sources to filePath.</summary>
        public void Serialize(string filePath)
        {
            XmlDocument document = new XmlDocument();
            XmlElement root = document.CreateElement("DataSources");
            document.AppendChild(root);
            foreach (DataSourceInfo info in this)
            {
                XmlElement element = document.CreateElement("DataSource");
                element.SetAttribute("Type", info.DataSourceType);
                element.SetAttribute("Definition", info.DataSourceDefinition);
                if (info.Identity != null)
                    element.SetAttribute("Identity", info.Identity.ToString());
                root.AppendChild(element);
            }
            document.Save(filePath);
        }
    }

    /// <summary>
    /// A resource (service) of a data source.
    /// </summary>
    [Serializable]
    public class ResourceInfo
    {
        private string _resourceDefinition;
        private ResourceType _type;
        private bool _configurable;
        private bool _configurationComplete;

        public ResourceInfo(string resourceDefinition, ResourceType type, bool configurable, bool configurationComplete)
        {
            _resourceDefinition = resourceDefinition;
            _type = type;
            _configurable = configurable;
            _configurationComplete = configurationComplete;
        }

        public string ResourceDefinition
        {
            get { return _resourceDefinition; }
        }

        public ResourceType Type
        {
            get { return _type; }
        }

        public bool Configurable
        {
            get { return _configurable; }
        }

        public bool ConfigurationComplete
        {
            get { return _configurationComplete; }
        }
    }

    /// <summary>
    /// The resources of a data source as a tree: folders (Data null) and resources (Data a ResourceInfo).
    /// </summary>
    [Serializable]
    public class DataSourceInfoTreeNode
    {
        private string _text;
        private object _data;
        private List<DataSourceInfoTreeNode> _nodes = new List<DataSourceInfoTreeNode>();

        public DataSourceInfoTreeNode(string text, object data)
        {
            _text = text;
            _data = data;
        }

        public string Text
        {
            get { return _text; }
        }

        public object Data
        {
            get { return _data; }
        }

        public List<DataSourceInfoTreeNode> Nodes
        {
            get { return _nodes; }
        }
    }

    /// <summary>
    /// The root of a data source's resource tree: its Data is the DataSourceInfo.
    /// </summary>
    [Serializable]
    public class DataSourceInfoTree : DataSourceInfoTreeNode
    {
        public DataSourceInfoTree(string text, DataSourceInfo dataSourceInfo)
            : base(text, dataSourceInfo)
        {
        }
    }

    public delegate void DataSourceDefinitionCompletedEventHandler(object sender, EventArgs args);

    public delegate void DataSourceDefinitionCanceledEventHandler(object sender, EventArgs args);

    /// <summary>
    /// Defines a data source (typically a web control the user fills in).
    /// </summary>
    public interface IDataSourceDefiner
    {
        string DataSourceType { get; set; }
        ResourceType[] ResourceTypes { get; set; }
        event DataSourceDefinitionCompletedEventHandler DefinitionCompleted;
        event DataSourceDefinitionCanceledEventHandler DefinitionCanceled;
    }

    /// <summary>
    /// A connection to a GIS server.
    /// </summary>
    public interface IGISDataSource
    {
        string DataSourceDefinition { get; set; }
        /// <summary>The identity as written by ESRI.ArcGIS.ADF.Identity.ToString.</summary>
        string Identity { get; set; }
        /// <summary>Opens the resource (service) of the data source that the definition names.</summary>
        IGISResource CreateResource(string resourceDefinition, string name);
    }

    /// <summary>
    /// A data source that can describe its resources.
    /// </summary>
    public interface IDataSourceDiscovery
    {
        /// <summary>Html describing a resource, and the scripts that html needs.</summary>
        string GetResourceDetails(ResourceInfo resourceInfo, WebResourceLocation location, out ScriptTag[] scriptTags);
    }

    /// <summary>
    /// A service of a data source.
    /// </summary>
    public interface IGISResource
    {
        string Name { get; set; }
        IGISDataSource DataSource { get; }
        bool SupportsFunctionality(Type functionalityType);
        IGISFunctionality CreateFunctionality(Type functionalityType, string name);
    }

    /// <summary>
    /// A map service.
    /// </summary>
    public interface IMapResource : IGISResource
    {
        IMapInformation MapInformation { get; }
        DisplaySettings DisplaySettings { get; set; }
    }

    /// <summary>
    /// Facts about a map service.
    /// </summary>
    public interface IMapInformation
    {
        Envelope DefaultExtent { get; }
        Envelope FullExtent { get; }
        /// <summary>Null when the map is not cached.</summary>
        TileCacheInfo TileCacheInfo { get; }
    }

    /// <summary>
    /// Something a resource can do.
    /// </summary>
    public interface IGISFunctionality
    {
        IGISResource Resource { get; }
    }

    /// <summary>
    /// Draws map images.
    /// </summary>
    public interface IMapFunctionality : IGISFunctionality
    {
        DisplaySettings DisplaySettings { get; }
        /// <summary>Whether the operation (e.g. "DrawExtent") is supported.</summary>
        bool Supports(string operation);
        MapImage DrawExtent(Envelope extent);
    }

    /// <summary>
    /// Reads the tiles of a cached map.
    /// </summary>
    public interface ITileFunctionality : IGISFunctionality
    {
        MapImage Draw(string mapFunctionalityName, int column, int row, int level);
    }

    /// <summary>
    /// The layout of a map's tile cache.
    /// </summary>
    [Serializable]
    public class TileCacheInfo
    {
        private int _width;
        private int _height;
        private Point _origin;
        private LodInfo[] _lodInfos;

        public TileCacheInfo(int width, int height, Point origin, LodInfo[] lodInfos)
        {
            _width = width;
            _height = height;
            _origin = origin;
            _lodInfos = lodInfos;
        }

        /// <summary>Tile width in pixels.</summary>
        public int Width
        {
            get { return _width; }
        }

        /// <summary>Tile height in pixels.</summary>
        public int Height
        {
            get { return _height; }
        }

        /// <summary>The top left corner of the tiling.</summary>
        public Point Origin
        {
            get { return _origin; }
        }

        public LodInfo[] LodInfos
        {
            get { return _lodInfos; }
        }
    }

    /// <summary>
    /// One level of detail of a tile cache.
    /// </summary>
    [Serializable]
    public class LodInfo
    {
        private int _levelID;
        private double _scale;
        private double _resolution;
        private int _tileWidth;
        private int _tileHeight;

        public LodInfo(int levelID, double scale, double resolution, int tileWidth, int tileHeight)
        {
            _levelID = levelID;
            _scale = scale;
            _resolution = resolution;
            _tileWidth = tileWidth;
            _tileHeight = tileHeight;
        }

        public int LevelID
        {
            get { return _levelID; }
        }

        public double Scale
        {
            get { return _scale; }
        }

        /// <summary>Map units per pixel.</summary>
        public double Resolution
        {
            get { return _resolution; }
        }

        /// <summary>Width of a tile in map units.</summary>
        public double TileExtentWidth
        {
            get { return _tileWidth * _resolution; }
        }

        /// <summary>Height of a tile in map units.</summary>
        public double TileExtentHeight
        {
            get { return _tileHeight * _resolution; }
        }
    }
}
