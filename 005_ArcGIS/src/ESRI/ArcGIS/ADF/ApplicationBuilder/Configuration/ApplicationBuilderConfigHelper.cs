using System;
using System.Xml.Serialization;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
    /// <summary>
    /// Helper class to serialize/deserialize from/to application configuration files for Application Builder related information.
    /// </summary>
    public class ApplicationBuilderConfigHelper
    {
        /// <summary>
        /// Deserialize Application Builder config file
        /// </summary>
        /// <returns></returns>
        public static ApplicationBuilderConfigInfo DeserializeApplicationBuilderConfig()
        {
            return XMLSerializerHelper.Deserialize(typeof(ApplicationBuilderConfigInfo)) as ApplicationBuilderConfigInfo;
        }

        /// <summary>
        /// Serializes the application builder config.
        /// </summary>
        /// <param name="appBuilderConfig">The app builder config.</param>
        public static void SerializeApplicationBuilderConfig(ApplicationBuilderConfigInfo appBuilderConfig)
        {
            XMLSerializerHelper.Serialize(appBuilderConfig, appBuilderConfig.GetType());
        }

        /// <summary>
        /// Removes all cached application data (such as Arcgis server information) from applicationBuilder cofig file
        /// </summary>
        public static void RemoveAllCachedData()
        {
            ApplicationBuilderConfigInfo appBuilderConfig = DeserializeApplicationBuilderConfig();
            if (appBuilderConfig == null)
                appBuilderConfig = new ApplicationBuilderConfigInfo();
            appBuilderConfig.ArcGISServerInstallPath = string.Empty;
            appBuilderConfig.WebAppConfigFileName = string.Empty;
            appBuilderConfig.WebAppConfigFilePath = string.Empty;
            appBuilderConfig.WebAppToken = string.Empty;
            appBuilderConfig.WebAppTokenExpirationTime = DateTime.MinValue;
            appBuilderConfig.WebSiteName = string.Empty;
            SerializeApplicationBuilderConfig(appBuilderConfig);
        }

        /// <summary>
        /// Gets/sets flag indicating whether data source informations have been backed up
        /// </summary>
        public static bool DataSourcesAreBackedup
        {
            get
            {
                ApplicationBuilderConfigInfo appBuilderConfig = DeserializeApplicationBuilderConfig();
                if (appBuilderConfig != null)
                    return appBuilderConfig.DataSourcesAreBackedup;
                else
                    return false;
            }
            set
            {
                ApplicationBuilderConfigInfo appBuilderConfig = DeserializeApplicationBuilderConfig();
                if (appBuilderConfig == null)
                    appBuilderConfig = new ApplicationBuilderConfigInfo();
                appBuilderConfig.DataSourcesAreBackedup = value;
                SerializeApplicationBuilderConfig(appBuilderConfig);
            }
        }
    }
}
