using System;
using ESRI.ArcGIS.ADF.Web.DataSources;

/// <summary>
/// A map service chosen for a web application: its resource and the data source that serves it, kept together
/// on the tree node of the service.
/// </summary>
[Serializable]
public class ResourceAndDataSourceInfo
{
    private ResourceInfo _resourceInfo;
    private DataSourceInfo _dataSourceInfo;

    public ResourceAndDataSourceInfo(ResourceInfo resourceInfo, DataSourceInfo dataSourceInfo)
    {
        _resourceInfo = resourceInfo;
        _dataSourceInfo = dataSourceInfo;
    }

    public ResourceInfo ResourceInfo
    {
        get { return _resourceInfo; }
        set { _resourceInfo = value; }
    }

    public DataSourceInfo DataSourceInfo
    {
        get { return _dataSourceInfo; }
        set { _dataSourceInfo = value; }
    }
}
