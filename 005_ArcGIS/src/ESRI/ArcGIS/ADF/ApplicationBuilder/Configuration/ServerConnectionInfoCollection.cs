using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using ESRI.ArcGIS.ADF.Web.DataSources;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
    /// <summary>
    /// Class ServerConnectionInfoCollection
    /// </summary>
    [XmlRootAttribute("DataSources", IsNullable = false)]
    public class ServerConnectionInfoCollection
    {
        #region Fields

        private List<DataSourceInfo> _DataSourceInfoEntries = new List<DataSourceInfo>();

        #endregion

        #region Constructor

        #endregion Constructor

        #region Serializable properties

        /// <summary>
        /// Gets or sets the data source info entries.
        /// </summary>
        /// <value>The data source info entries.</value>
        [XmlElement("DataSource")]
        public List<DataSourceInfo> DataSourceInfoEntries
        {
            get { return _DataSourceInfoEntries; }
            set { _DataSourceInfoEntries = value; }
        }       

        #endregion Serializable properties
    }
}
