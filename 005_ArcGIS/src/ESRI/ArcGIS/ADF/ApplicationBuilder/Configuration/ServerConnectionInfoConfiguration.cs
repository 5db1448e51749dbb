using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Configuration;
using System.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.Migration;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
    /// <summary>
    /// Class ServerConnectionInfoConfiguration
    /// </summary>
    public class ServerConnectionInfoConfiguration
    {
        #region Fields

        private static DataSourceInfoCollection _DataSources = null;
        private static object m_LockObject = new object();
        #endregion

        #region Public methods

        /// <summary>
        /// Gets the data sources.
        /// </summary>
        /// <value>The data sources.</value>
        private static DataSourceInfoCollection DataSources
        {
            get
            {
                if (_DataSources == null)
                {
                    // Lock object while it is being accessed
                    lock (m_LockObject)
                    {
                        // Deserialize data source information
                        DeserializeDataSourceInformation();
                    }
                }

                return _DataSources;
            }
        }

        /// <summary>
        /// Gets a list of data sources
        /// </summary>
        /// <returns></returns>
        public static DataSourceInfoCollection GetDataSources()
        {
            return DataSources;
        }

        /// <summary>
        /// Clears the data source list
        /// </summary>
        public static void ClearDataSourceList()
        {
            _DataSources = null ;
        }

        /// <summary>
        /// Adds the new data source.
        /// </summary>
        /// <param name="newDataSource">The new data source.</param>
        public static  void AddNewDataSource(DataSourceInfo newDataSource)
        {            
            if (newDataSource.DataSourceType.Equals("ArcGIS Server Local"))
            {
                // do not serialize the identity for ArcGIS Server local DS
                newDataSource.Identity = null;
            }

            DataSources.Add(newDataSource);
            SerializeDataSourceInformation(); 
        }

        /// <summary>
        /// Removes the data source.
        /// </summary>
        /// <param name="dataSource">The data source.</param>
        public static void RemoveDataSource(DataSourceInfo dataSource)
        {
            DataSources.Remove(dataSource);
            SerializeDataSourceInformation();
        }

        #endregion public methids       

        #region Private methods

        /// <summary>
        /// Serialize data source information in DataSources xml file.
        /// </summary>
        private static void SerializeDataSourceInformation()
        {
            // Lock object while it is being accessed
            lock (m_LockObject)
            {                                                    
                // Serialize data source information                        
                string configFileName = GetConfigFilePhysicalPath();
                DataSourceInfoHelper.SerializeDataSourceInfoCollection(configFileName, DataSources);                                     
            }
        }

        /// <summary>
        /// Deserialize data source information from datasource xml file.
        /// </summary>
        private static void DeserializeDataSourceInformation()
        {
            // Lock object while it is being accessed
            lock (m_LockObject)
            {    
                // Deserialize data sources information
                string configFileName = GetConfigFilePhysicalPath();
                _DataSources = new DataSourceInfoCollection(configFileName);    
            }
        }

        /// <summary>
        /// Gets the config file physical path.
        /// </summary>
        /// <returns></returns>
        private static string GetConfigFilePhysicalPath()
        {
            return global::AppSettings.MapPath(global::AppSettings.ConnectionsConfigFile);
        }

        #endregion Private methods
    }
}
