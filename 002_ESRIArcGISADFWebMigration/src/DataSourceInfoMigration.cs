/*
 * Reads an XML file of server connections and turns each Connection element into a DataSourceInfo
 * in a new DataSourceInfoCollection. The URI and identity are built from the element's attributes
 * according to its type. Progress text goes to any OnMessage subscriber as it runs.
 * MigrateDataSources does the work, and GetXmlAttribute supplies attribute values.
 */
using System;
using System.Xml;
using System.IO;
using ESRI.ArcGIS.ADF.Web.DataSources;

namespace ESRI.ArcGIS.ADF.Web.Migration
{
    // utility class to migrate the 9.2 ServerConnections.xml to the new 9.3 DataSources model classes
    public class DataSourceInfoMigration
    {
        public delegate void LogMessageEventHandler(string message);
        public event LogMessageEventHandler OnMessage;

        /// <summary>
        /// Returns an empty collection when the file does not exist; then no messages are raised
        /// either.
        /// </summary>
        public DataSourceInfoCollection MigrateDataSources(string old92ConnectionFilePath)
        {
            DataSourceInfoCollection connections = new DataSourceInfoCollection();
            if (File.Exists(old92ConnectionFilePath))
            {
                if (OnMessage != null)
                    OnMessage(String.Format("Migrating connections in {0}\r\n", old92ConnectionFilePath));
                XmlDocument doc = new XmlDocument();
                doc.Load(old92ConnectionFilePath);
                // Only Connection elements directly under a ServerConnections root are read; any
                // other layout yields no entries.
                XmlNodeList conns = doc.SelectNodes("/ServerConnections/Connection");
                foreach (XmlNode conn in conns)
                {
                    string type = GetXmlAttribute(conn, "type");
                    string hostname = GetXmlAttribute(conn, "hostName");
                    string identity = GetXmlAttribute(conn, "identity");
                    string uri = String.Empty;
                    // A type not listed here leaves uri empty, but the entry is still added with
                    // that empty URI and the original type string.
                    switch (type)
                    {
                        case "ArcGIS Server Local":
                            uri = hostname;
                            // Local connections drop any stored identity, so they are created from
                            // an empty identity string.
                            identity = string.Empty;
                            break;

                        case "ArcGIS Server Internet":
                            uri = hostname;
                            break;

                        case "ArcIMS":
                            string conn_type = GetXmlAttribute(conn, "connectionType");
                            // This is a case-sensitive comparison, so only "Http" selects the
                            // plain hostname. A missing connectionType reads as empty and falls to
                            // the else branch: hostname "gis" with port "5300" gives "gis@5300".
                            if (conn_type.CompareTo("Http") == 0)
                            {
                                uri = hostname;
                            }
                            else
                            {
                                string port = GetXmlAttribute(conn, "port");
                                uri = String.Format("{0}@{1}", hostname, port);
                            }
                            break;

                        case "ArcWeb Services":
                            uri = hostname;
                            break;

                        case "OGC (WMS) Service":
                        case "OGC WMS Service":
                            uri = hostname;
                            break;
                    }
                    Identity id = Identity.FromString(identity);
                    connections.Add(new DataSourceInfo(uri, id, type));
                    if (OnMessage != null)
                        OnMessage("Converted " + conn.OuterXml);
                }
                if (OnMessage != null)
                    OnMessage("End Migrating connections\r\n");
            }
            return connections;
        }

        /// <summary>
        /// A missing attribute comes back as an empty string, never null, so the callers' string
        /// operations need no null checks.
        /// </summary>
        private static string GetXmlAttribute(XmlNode node, string attribute)
        {
            if (node.Attributes[attribute] != null)
                return node.Attributes[attribute].Value;
            else
                return string.Empty;
        }
    }
}
