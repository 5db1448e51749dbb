/*
 * Keeps the list of configured sites in a static cache that is loaded lazily from an XML file, and
 * lets callers read and edit it under one lock. Every public member takes _lockobject and calls
 * ensureSites, so the file is read on first use. Each edit then writes the whole list back through
 * saveSites before the lock is released. Reads return a count, a copied array or a single cached
 * Site.
 */
namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
    using System;
    using System.Xml.Serialization;
    using System.IO;
    using System.Security.Permissions;
    using System.Web;
    using System.Collections.Generic;
    using ESRI.ArcGIS.ADF.Web;

    /// <summary>
    /// XmlRoot names the serialized root element "Sites". XmlSerializer's default list handling
    /// writes each entry as a Site element.
    /// </summary>
    [XmlRoot("Sites")]
    public class Sites : List<Site>
    {
    }

    public class SiteConfiguration
    {
        /// <summary>
        /// Null until first access, when ensureSites fills it. ClearSites sets an empty list rather
        /// than null, so the cache is kept instead of being reloaded.
        /// </summary>
        private static Sites _sites = null;

        // Thread synchronization
        private static Object _lockobject = new Object();

        /// <summary>
        /// Callers must already hold _lockobject. Otherwise two threads could both see null and
        /// each load the file.
        /// </summary>
        private static void ensureSites()
        {
            if (_sites == null)
            {
                loadSites();
            }
        }

        /// <summary>
        /// Resolved again on every access, so a changed setting takes effect on the next load or
        /// save.
        /// </summary>
        private static string SiteConfigPath
        {
            get
            {
                string sitesfile = AppSettings.SitesConfigFile;

                return AppSettings.MapPath(sitesfile);
            }
        }

        /// <summary>
        /// A missing file gives an empty list, not an error. Read permission is demanded before the
        /// file is opened. If the demand or the deserialization throws, _sites stays null and the
        /// next call tries to load again.
        /// </summary>
        private static void loadSites()
        {
            string sitepath = SiteConfigPath;

            if (File.Exists(sitepath))
            {
                FileIOPermission perms = new FileIOPermission(FileIOPermissionAccess.Read, sitepath);
                perms.Demand();

                XmlSerializer ser = new XmlSerializer(typeof(Sites));

                using (StreamReader sr = new StreamReader(sitepath))
                {
                    _sites = (Sites)ser.Deserialize(sr);
                }
            }
            else
                _sites = new Sites();

        }

        /// <summary>
        /// Rewrites the entire file from the cached list. StreamWriter creates the file if it is
        /// absent and replaces any existing content.
        /// </summary>
        private static void saveSites()
        {
            string sitepath = SiteConfigPath;

            FileIOPermission perms = new FileIOPermission(FileIOPermissionAccess.Write, sitepath);
            perms.Demand();

            XmlSerializer ser = new XmlSerializer(typeof(Sites));

            using (StreamWriter sw = new StreamWriter(sitepath))
            {
                ser.Serialize(sw, _sites);
            }

        }

        /// <summary>
        /// Returns a new array, so callers cannot add entries to or remove entries from the cached
        /// list.
        /// </summary>
        public static Site[] GetSites()
        {
            Site[] sitesCopy = null;

            lock (_lockobject)
            {
                ensureSites();

                sitesCopy = new Site[_sites.Count];
                _sites.CopyTo(sitesCopy);


                return sitesCopy;
            }

        }

        public static int SiteCount
        {
            get
            {
                lock (_lockobject)
                {
                    ensureSites();

                    return _sites.Count;
                }
            }
        }

        /// <summary>
        /// Returns the first site whose ID matches under string.Compare, which is case-sensitive,
        /// or null if none matches. The lock is re-entrant, so the edit methods below can call this
        /// while they already hold it.
        /// </summary>
        public static Site FindExistingSiteByID(string id)
        {
            lock (_lockobject)
            {
                SiteConfiguration.ensureSites();

                foreach (Site site in _sites)
                {
                    if (string.Compare(site.ID, id) == 0)
                    {
                        return site;
                    }
                }
            }

            return null;
        }

        public static void RenameSite(string siteID, string newSiteName)
        {
            Site site;

            lock (_lockobject)
            {
                SiteConfiguration.ensureSites();

                site = FindExistingSiteByID(siteID);

                if (site != null)
                {
                    site.Name = newSiteName;
                    // Each backslash becomes two forward slashes, while Name keeps the text
                    // unchanged. For example, a new name of Maps\Parcels gives the Path
                    // Maps//Parcels.
                    site.Path = newSiteName.Replace("\\", "//");
                    saveSites();
                }
                else
                {
                    throw new Exception("Could not find site");
                }
            }
        }

        /// <summary>
        /// Matches on site.ID and copies only the six descriptive fields below. Name, Path,
        /// PhysicalPath and ADFVersion keep their stored values. Throws if no site has that ID.
        /// </summary>
        public static void UpdateSiteInfo(Site site)
        {
            Site currentSite;
            lock (_lockobject)
            {
                SiteConfiguration.ensureSites();

                currentSite = FindExistingSiteByID(site.ID);

                if (currentSite != null)
                {
                    currentSite.Author = site.Author;
                    currentSite.LastModified = site.LastModified;
                    currentSite.Description = site.Description;
                    currentSite.HttpScheme = site.HttpScheme;
                    currentSite.InternetHost = site.InternetHost;
                    currentSite.Port = site.Port;
                    saveSites();
                }
                else
                {
                    throw new Exception(string.Format("{0} does not exists.", site.Name));
                }

            }

        }

        /// <summary>
        /// Saves even when the list is empty, which writes a Sites file with no entries.
        /// </summary>
        public static void UpdateVersionForAllSites(string adfVersion)
        {
            lock (_lockobject)
            {
                SiteConfiguration.ensureSites();

                foreach (Site currentSite in _sites)
                    currentSite.ADFVersion = adfVersion;

                saveSites();
            }
        }

        public static void ChangeSitePhysicalPath(string siteID, string newPhysPath)
        {
            Site site;
            lock (_lockobject)
            {
                SiteConfiguration.ensureSites();

                site = FindExistingSiteByID(siteID);

                if (site != null)
                {
                    site.PhysicalPath = newPhysPath;
                    saveSites();
                }
                else
                {
                    throw new Exception("Could not find site");
                }
            }
        }

        /// <summary>
        /// When no site has the ID, nothing is removed, nothing is saved and no exception is
        /// thrown.
        /// </summary>
        public static void DeleteSite(string siteID)
        {
            Site site;

            lock (_lockobject)
            {
                SiteConfiguration.ensureSites();

                site = FindExistingSiteByID(siteID);

                if (site != null)
                {
                    _sites.Remove(site);
                    saveSites();
                }
            }
        }

        /// <summary>
        /// Appends without checking the ID. If an ID repeats, FindExistingSiteByID only ever
        /// reaches the first entry with it.
        /// </summary>
        public static void AddSite(Site site)
        {
            lock (_lockobject)
            {
                ensureSites();

                _sites.Add(site);

                saveSites();
            }
        }

        /// <summary>
        /// Changes memory only; the file is left as it is. Because _sites is no longer null,
        /// ensureSites will not reload the file. The next save overwrites it with whatever was
        /// added since.
        /// </summary>
        public static void ClearSites()
        {
            lock (_lockobject)
            {
                _sites = new Sites();
            }
        }
    }
}
