using System;
using ESRI.ArcGIS.ADF.ApplicationBuilder;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
    /// <summary>
    /// Class ApplicationBuilderConfigInfo
    /// </summary>
    public class ApplicationBuilderConfigInfo
    {

        #region Constructor

        #endregion Constructor

        #region Serializable properties

        /// <summary>
        /// Gets or sets the web app token.
        /// </summary>
        /// <value>The web app token.</value>
        public string WebAppToken { get; set; }

        /// <summary>
        /// Gets or sets the web app token expiration time.
        /// </summary>
        /// <value>The web app token expiration time.</value>
        public DateTime WebAppTokenExpirationTime { get; set; }

        /// <summary>
        /// Gets or sets the name of the web app config file.
        /// </summary>
        /// <value>The name of the web app config file.</value>
        public string WebAppConfigFileName { get; set; }

        /// <summary>
        /// Gets or sets the web app config file path.
        /// </summary>
        /// <value>The web app config file path.</value>
        public string WebAppConfigFilePath { get; set; }

        /// <summary>
        /// Gets or sets name of the web site.
        /// </summary>
        /// <value>The name of the web site.</value>
        public string WebSiteName { get; set; }

        /// <summary>
        /// Gets or sets the ArcGIS Server install path.
        /// </summary>
        /// <value>The ArcGIS Server install path.</value>
        public string ArcGISServerInstallPath { get; set; }

        /// <summary>
        /// Gets or sets comma delimited strings that contain and data source names that have already been migrated after
        /// web application creation.
        /// </summary>
        /// <value>The migrated data sources.</value>
        public string MigratedDataSources { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [data sources are backedup].
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [data sources are backedup]; otherwise, <c>false</c>.
        /// </value>
        public bool DataSourcesAreBackedup { get; set; }
        #endregion Serializable properties
    }
}
