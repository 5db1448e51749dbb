// Stand-in for the ESRI ADF map server data source library (not served by any registry): members called by the project only.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Net;
using System.Web.SessionState;

namespace ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer
{
    /// <summary>
    /// Licence level of a GIS server (ordered: a higher value allows more).
    /// </summary>
    public enum ServerLevel
    {
        workgroup,
        enterprise
    }

    /// <summary>
    /// Licence edition of a GIS server (ordered: a higher value allows more).
    /// </summary>
    public enum ServerEdition
    {
        basic,
        advanced
    }

    /// <summary>
    /// Base of the resources that serve images (image services) rather than maps.
    /// </summary>
    public abstract class ImageResourceBase
    {
        private const string ImageServiceType = "ImageServer";

        /// <summary>
        /// Whether a resource definition names an image service (its type "ImageServer").
        /// </summary>
        public static bool IsImageResourceDefinition(string resourceDefinition)
        {
            return resourceDefinition != null && resourceDefinition.IndexOf(ImageServiceType, StringComparison.OrdinalIgnoreCase) > -1;
        }
    }

    /// <summary>
    /// The data source of a GIS server on the local network ("ArcGIS Server Local"). Its definition is
    /// the server's host name; its services are at the url that the appSetting "LocalGISServer:&lt;host&gt;"
    /// gives for that host (the GIS server stand-in's for this machine). Server
    /// contexts that are not pooled belong to one session: they are kept in it under keys
    /// starting with NonPooledContextKeyPrefix and released when the session ends.
    /// </summary>
    public class GISDataSourceLocal : GISDataSource
    {
        protected override string ServicesUrl
        {
            get
            {
                return ConfigurationManager.AppSettings["LocalGISServer:" + DataSourceDefinition]
                    ?? throw new WebException(string.Format("No GIS server is known on the host '{0}'.", DataSourceDefinition));
            }
        }

        public const string NonPooledContextKeyPrefix = "ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer.NonPooledContext.";

        /// <summary>
        /// Releases (disposes) the non-pooled server contexts kept in the session and removes them.
        /// </summary>
        public static void ReleaseNonPooledContexts(HttpSessionState session)
        {
            List<string> keys = new List<string>();
            foreach (string key in session.Keys)
            {
                if (key.StartsWith(NonPooledContextKeyPrefix, StringComparison.Ordinal))
                    keys.Add(key);
            }
            foreach (string key in keys)
            {
                IDisposable context = session[key] as IDisposable;
                session.Remove(key);
                if (context != null)
                    context.Dispose();
            }
        }
    }
}
