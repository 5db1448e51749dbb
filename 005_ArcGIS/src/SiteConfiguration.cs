/*
 * Keeps the list of registered sites in an XML file whose path comes from AppSettings, read and
 * written by XmlSerializer as the Sites list type. Every public member takes one static lock and
 * reloads the whole list from disk. Members that change the list also write the whole list back,
 * so between calls the file, not the in-memory copy, holds the current state. Lookups match site
 * IDs exactly. Rename, path change and info updates throw when the ID is not found, while delete
 * does nothing in that case.
 */
using System;
using System.IO;
using System.Security.Permissions;
using System.Xml;
using System.Xml.Serialization;

public class SiteConfiguration
{
    private static object _lockobject = new object();
    private static Sites _sites = null;

	/// <summary>
	/// Always reloads instead of reusing a loaded list, so each call sees changes written since the
	/// last one.
	/// </summary>
	private static void ensureSites()
	{
		loadSites();
	}

	private static string SiteConfigPath
	{
		get
		{
			string relativeConfigFile = AppSettings.SitesConfigFile;
			return AppSettings.MapPath(relativeConfigFile);
		}
	}

	private static void loadSites()
	{
		string configFile = SiteConfigPath;
		// A missing file yields an empty list, and nothing is written until a change is saved.
		if (File.Exists(configFile))
		{
			// The read permission is demanded before the file is opened.
			FileIOPermission permission = new FileIOPermission(FileIOPermissionAccess.Read, configFile);
			permission.Demand();

			XmlSerializer xs= new XmlSerializer(typeof(Sites));
			using (StreamReader sr=new StreamReader(configFile))
			{
				_sites = (Sites) xs.Deserialize(sr);
			}
		}
		else
            _sites = new Sites();
	}

    private static void saveSites()
    {
        try
        {
            string configFile = SiteConfigPath;
            FileIOPermission permission = new FileIOPermission(FileIOPermissionAccess.Write, configFile);
            permission.Demand();

            XmlSerializer xs = new XmlSerializer(typeof(Sites));
            using (StreamWriter sw = new StreamWriter(configFile))
            {
                xs.Serialize(sw, _sites);
            }
        }
        catch
        {
            throw;
        }
    }

    /// <summary>
    /// </summary>
    /// <returns></returns>
    public static Site[] GetSites()
    {
        Site[] sites;
        // Returns a new array, but it holds the same Site objects as the loaded list.
        lock(_lockobject)
        {
            ensureSites();
            sites = new Site[_sites.Count];
            _sites.CopyTo(sites);

            return sites;
        }
    }

    /// <summary>
    /// </summary>
    public static int SiteCount
    {
        get
        {
            lock(_lockobject)
            {
                ensureSites();

                return _sites.Count;
            }
        }
    }

    /// <summary>
    /// </summary>
    /// <param name="id"></param>
    /// <returns></returns>
    public static Site FindExistingSiteByID(string id)
    {
        lock(_lockobject)
        {
            ensureSites();
            foreach( Site s in _sites )
            {
                // The comparison is ordinal and case-sensitive, and the first match wins if IDs
                // repeat.
                if( string.Compare( s.ID, id ) == 0 )
                {
                    return s;
                }
            }
        }

        return null;
    }

    /// <summary>
    /// </summary>
    /// <param name="siteID"></param>
    /// <param name="newSiteName"></param>
    public static void RenameSite( string siteID, string newSiteName )
    {
        lock(_lockobject)
        {
            ensureSites();
            
            // The lock is re-entrant, so this call takes it again and reloads the list once more.
            // The site found belongs to the list that saveSites then writes.
            Site site = (Site)SiteConfiguration.FindExistingSiteByID(siteID);
            if (site != null)
            {
                site.Name = newSiteName;
                // Backslashes in the new name become "//"; for example, a\b gives a//b.
                site.Path = newSiteName.Replace("\\", "//");
                SiteConfiguration.saveSites();
            }
            else
            {
                throw new Exception("Could not find site");
            }
        }
    }

    public static void UpdateSiteInfo(Site site)
    {
        lock(_lockobject)
        {
            ensureSites();
            Site s = FindExistingSiteByID(site.ID);
            if (s != null)
            {
                // Only these six fields are copied, so others such as Name and PhysicalPath keep
                // their stored values.
                s.Author = site.Author;
                s.LastModified = site.LastModified;
                s.Description = site.Description;
                s.HttpScheme = site.HttpScheme;
                s.InternetHost = site.InternetHost;
                s.Port = site.Port;
                saveSites();
            }
            else
            {
                throw new Exception(string.Format("{0} does not exists.", site.Name));
            }
        }
    }

    public static void UpdateVersionForAllSites(string adfVersion)
    {
        lock(_lockobject)
        {
            ensureSites();
            // Every site gets the same version, and then one save writes them all.
            foreach (Site s in _sites)
                s.ADFVersion = adfVersion;
            saveSites();
        }
    }

    public static void ChangeSitePhysicalPath(string siteID, string newPhysPath)
    {
        lock (_lockobject)
        {
            ensureSites();

            Site site = (Site)SiteConfiguration.FindExistingSiteByID(siteID);
            if (site != null)
            {
                site.PhysicalPath = newPhysPath;

                SiteConfiguration.saveSites();
            }
            else
            {
                throw new Exception("Could not find site");
            }
        }
    }

    public static void DeleteSite(string siteID)
    {
        lock(_lockobject)
        {
            ensureSites();

            Site site = (Site)SiteConfiguration.FindExistingSiteByID(siteID);
            // An unknown ID is ignored without an error.
            if (site != null)
            {
                _sites.Remove(site);

                SiteConfiguration.saveSites();
            }
        }
    }

    public static void AddSite(Site site)
    {
        lock(_lockobject)
        {
            ensureSites();
            // The ID is not checked against existing sites, so a duplicate ID is added like any
            // other.
            _sites.Add(site);
            SiteConfiguration.saveSites();
        }
    }

    public static void ClearSites()
    {
        lock(_lockobject)
        {
            // The list is not loaded first, and the file is overwritten with an empty list.
            _sites = new Sites();
            SiteConfiguration.saveSites();
        }
    }
}

/// <summary>
/// XmlRoot names the root element Sites, for the file read and written above.
/// </summary>
[System.Xml.Serialization.XmlRootAttribute("Sites")]
public class Sites : System.Collections.Generic.List<Site>
{
}
