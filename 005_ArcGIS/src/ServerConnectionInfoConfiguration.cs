/*
 * Keeps one process-wide DataSourceInfoCollection loaded from the connections config file. The
 * whole collection is written back to that file after each add or remove.
 */
using System;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.Migration;

public class ServerConnectionInfoConfiguration
{
    private static DataSourceInfoCollection _DataSources = null;

    private static DataSourceInfoCollection DataSources
    {
        get
        {
            // Loads from disk on first access, or after ClearDataSourceList has reset the cache.
            if (_DataSources == null)
            {
                lock (m_LockObject)
                {
                    DeserializeDataSourceInformation();
                }
            }

            return _DataSources;
        }
    }

    public static DataSourceInfoCollection GetDataSources()
    {
        return DataSources;
    }

    /// <summary>
    /// Drops the cache without saving; the next access rereads the file.
    /// </summary>
    public static void ClearDataSourceList()
    {
        _DataSources = null;
    }

    public static void AddNewDataSource(DataSourceInfo newDataSource)
    {
        // Local ArcGIS Server sources are stored without an Identity.
        if (newDataSource.DataSourceType.Equals("ArcGIS Server Local"))
        {
            newDataSource.Identity = null;
        }

        DataSources.Add(newDataSource);
        SerializeDataSourceInformation();
    }
    public static void RemoveDataSource(DataSourceInfo dataSource)
    {
        DataSources.Remove(dataSource);
        SerializeDataSourceInformation();
    }

    private static void SerializeDataSourceInformation()
    {
        
        string xmlFileLocation;
        // Monitor locks are reentrant, so reading DataSources inside this lock does not deadlock,
        // even when that read locks again to reload.
        lock (m_LockObject)
        {
            xmlFileLocation = GetConfigFilePhysicalPath();
            DataSourceInfoHelper.SerializeDataSourceInfoCollection(xmlFileLocation, DataSources);
        }        

    }

    private static void DeserializeDataSourceInformation()
    {
        
        string xmlFileLocation;
        lock (m_LockObject)
        {

            xmlFileLocation = GetConfigFilePhysicalPath();
            _DataSources = new DataSourceInfoCollection(xmlFileLocation);
        }        
    }

    private static string GetConfigFilePhysicalPath()
    {
        // The config file name from AppSettings is mapped to a physical path.
        return AppSettings.MapPath(AppSettings.ConnectionsConfigFile);
    }

    private static object m_LockObject = new object();
}
