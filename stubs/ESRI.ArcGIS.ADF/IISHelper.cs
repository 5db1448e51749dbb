// Stand-in for the ESRI ADF core library's web server helper (not served by any registry): members called by the project only.
using System;
using System.Configuration;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml;

namespace ESRI.ArcGIS.ADF
{
    /// <summary>
    /// A plain stand-in for the web server's metabase. Web sites are kept by host and port,
    /// each with an id, a name, a root folder and its virtual directories, in Metabase.xml:
    /// <code>
    /// &lt;Metabase&gt;
    ///   &lt;Site Id="1" Name="Default Web Site" Host="localhost" Port="80" Root="/srv/www"&gt;
    ///     &lt;VirtualDirectory Name="MyApp" Path="/srv/www/MyApp" /&gt;
    ///   &lt;/Site&gt;
    /// &lt;/Metabase&gt;
    /// </code>
    /// The file sits in the folder named by the appSetting "MetabaseFolder", else by the
    /// environment variable METABASE_FOLDER, else in the application's base directory.
    /// A site's location reads "IIS://host/W3SVC/id"; its root is that location + "/Root".
    /// A relative Root is resolved against the folder of Metabase.xml.
    /// </summary>
    public static class IISHelper
    {
        private const string MetabaseFileName = "Metabase.xml";
        private static readonly object _lock = new object();
        private static readonly Regex _locationPattern = new Regex(@"^IIS://([^/]+)/W3SVC/([^/]+)/Root(?:/(.+))?$", RegexOptions.IgnoreCase);

        /// <summary>
        /// The location of the web site on host bound to the port in bindings (":port:");
        /// string.Empty and a message in status when there is no such site.
        /// </summary>
        public static string GetIISLocation(string host, string bindings, out string status)
        {
            status = string.Empty;
            XmlElement site = FindSite(Load(), host, bindings);
            if (site == null)
            {
                status = string.Format("No web site for {0} on port {1}.", host, bindings.Trim(':'));
                return string.Empty;
            }
            return string.Format("IIS://{0}/W3SVC/{1}", host, site.GetAttribute("Id"));
        }

        /// <summary>
        /// The id of the web site on host bound to bindings (":port:") and its name in
        /// instanceName; null and an empty name when there is no such site.
        /// </summary>
        public static string GetSiteIdentifier(string host, string bindings, out string instanceName)
        {
            instanceName = string.Empty;
            XmlElement site = FindSite(Load(), host, bindings);
            if (site == null)
                return null;
            instanceName = site.GetAttribute("Name");
            return site.GetAttribute("Id");
        }

        /// <summary>
        /// Whether a web site is served on host bound to bindings (":port:").
        /// </summary>
        public static bool IsIISAvailable(string host, string bindings)
        {
            return FindSite(Load(), host, bindings) != null;
        }

        /// <summary>
        /// The folder of a metabase path: a site root ("IIS://host/W3SVC/id/Root") or one of
        /// its virtual directories ("...Root/name").
        /// </summary>
        public static bool GetPhysicalPath(string metabasePath, out string physicalPath, out string status)
        {
            physicalPath = string.Empty;
            string name;
            XmlElement site = FindSite(Load(), metabasePath, out name, out status);
            if (site == null)
                return false;
            if (name == null)
            {
                // a relative root folder lies below the folder of Metabase.xml
                physicalPath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(MetabaseFile), site.GetAttribute("Root")));
                return true;
            }
            XmlElement directory = FindDirectory(site, name);
            if (directory == null)
            {
                status = string.Format("No virtual directory {0}.", metabasePath);
                return false;
            }
            physicalPath = directory.GetAttribute("Path");
            return true;
        }

        /// <summary>
        /// Records the virtual directory name below the site root rootPath, in a folder of
        /// the same name below the root folder, and creates the folder.
        /// </summary>
        public static bool CreateVirtualDirectory(string rootPath, string name, out string status)
        {
            string rootFolder;
            if (!GetPhysicalPath(rootPath, out rootFolder, out status))
                return false;
            string folder = Path.Combine(rootFolder, NormalizeName(name).Replace('/', Path.DirectorySeparatorChar));
            return CreateVirtualDirectory(rootPath, name, folder, out status);
        }

        /// <summary>
        /// Records the virtual directory name below the site root rootPath with the folder
        /// physicalPath, and creates the folder.
        /// </summary>
        public static bool CreateVirtualDirectory(string rootPath, string name, string physicalPath, out string status)
        {
            lock (_lock)
            {
                XmlDocument metabase = Load();
                string subPath;
                XmlElement site = FindSite(metabase, rootPath, out subPath, out status);
                if (site == null)
                    return false;
                try
                {
                    XmlElement directory = FindDirectory(site, name);
                    if (directory == null)
                    {
                        directory = metabase.CreateElement("VirtualDirectory");
                        directory.SetAttribute("Name", NormalizeName(name));
                        site.AppendChild(directory);
                    }
                    directory.SetAttribute("Path", physicalPath);
                    Directory.CreateDirectory(physicalPath);
                    Save(metabase);
                }
                catch (Exception ex)
                {
                    status = ex.Message;
                    return false;
                }
                return true;
            }
        }

        /// <summary>
        /// Removes the record of the virtual directory name below the site root rootPath.
        /// The folder stays: callers move or delete its content themselves.
        /// </summary>
        public static bool DeleteVirtualDirectory(string rootPath, string name, out string status)
        {
            lock (_lock)
            {
                XmlDocument metabase = Load();
                string subPath;
                XmlElement site = FindSite(metabase, rootPath, out subPath, out status);
                if (site == null)
                    return false;
                XmlElement directory = FindDirectory(site, name);
                if (directory == null)
                {
                    status = string.Format("No virtual directory {0}/{1}.", rootPath, name);
                    return false;
                }
                try
                {
                    site.RemoveChild(directory);
                    Save(metabase);
                }
                catch (Exception ex)
                {
                    status = ex.Message;
                    return false;
                }
                return true;
            }
        }

        /// <summary>
        /// Whether the virtual directory name is recorded below the site root rootPath;
        /// a message in status when the site itself is unknown.
        /// </summary>
        public static bool VirtualDirectoryExists(string rootPath, string name, out string status)
        {
            string subPath;
            XmlElement site = FindSite(Load(), rootPath, out subPath, out status);
            return site != null && FindDirectory(site, name) != null;
        }

        #region Metabase file

        private static string MetabaseFile
        {
            get
            {
                string folder = ConfigurationManager.AppSettings["MetabaseFolder"];
                if (string.IsNullOrEmpty(folder))
                    folder = Environment.GetEnvironmentVariable("METABASE_FOLDER");
                if (string.IsNullOrEmpty(folder))
                    folder = AppDomain.CurrentDomain.BaseDirectory;
                return Path.Combine(folder, MetabaseFileName);
            }
        }

        private static XmlDocument Load()
        {
            XmlDocument metabase = new XmlDocument();
            lock (_lock)
            {
                string file = MetabaseFile;
                if (File.Exists(file))
                    metabase.Load(file);
                else
                    metabase.AppendChild(metabase.CreateElement("Metabase"));
            }
            return metabase;
        }

        private static void Save(XmlDocument metabase)
        {
            string file = MetabaseFile;
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            metabase.Save(file);
        }

        #endregion

        #region Lookups

        private static XmlElement FindSite(XmlDocument metabase, string host, string bindings)
        {
            string port = bindings.Trim(':');
            foreach (XmlElement site in metabase.DocumentElement.SelectNodes("Site"))
            {
                if (IsSameHost(site.GetAttribute("Host"), host) && site.GetAttribute("Port") == port)
                    return site;
            }
            return null;
        }

        // Finds the site of a path "IIS://host/W3SVC/id/Root[/name]"; name is null for the root.
        private static XmlElement FindSite(XmlDocument metabase, string metabasePath, out string name, out string status)
        {
            status = string.Empty;
            name = null;
            Match match = _locationPattern.Match(metabasePath ?? string.Empty);
            if (match.Success)
            {
                foreach (XmlElement site in metabase.DocumentElement.SelectNodes("Site"))
                {
                    if (IsSameHost(site.GetAttribute("Host"), match.Groups[1].Value) && site.GetAttribute("Id") == match.Groups[2].Value)
                    {
                        if (match.Groups[3].Success)
                            name = match.Groups[3].Value;
                        return site;
                    }
                }
            }
            status = string.Format("No web site at {0}.", metabasePath);
            return null;
        }

        private static XmlElement FindDirectory(XmlElement site, string name)
        {
            name = NormalizeName(name);
            foreach (XmlElement directory in site.SelectNodes("VirtualDirectory"))
            {
                if (string.Compare(directory.GetAttribute("Name"), name, true) == 0)
                    return directory;
            }
            return null;
        }

        private static string NormalizeName(string name)
        {
            return name.Replace('\\', '/').Trim('/');
        }

        // "localhost" names this machine
        private static bool IsSameHost(string host, string otherHost)
        {
            if (string.Compare(host, "localhost", true) == 0)
                host = Environment.MachineName;
            if (string.Compare(otherHost, "localhost", true) == 0)
                otherHost = Environment.MachineName;
            return string.Compare(host, otherHost, true) == 0;
        }

        #endregion
    }
}
