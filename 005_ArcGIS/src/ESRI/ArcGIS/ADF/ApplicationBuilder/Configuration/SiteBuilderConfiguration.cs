/*
 * Holds the site builder settings as one shared instance, which is read lazily by XmlSerializer
 * from a file named in AppSettings and written back to the same file. GetConfiguration loads the
 * instance on first use and falls back to an empty instance if loading fails.
 * LoadIdentityFromConfig turns the stored identity string into an Identity, or else uses the
 * logged-in Windows user.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using ESRI.ArcGIS.ADF.Manager;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
    /// <summary>
    /// </summary>
	public class SiteBuilderConfiguration
    {
        private static object _lockobject = new object();
		private static SiteBuilderConfiguration _siteBuilderConfig;
		private string _defaultArcGISLocalIdentity;

		private static void ensureConfiguration()
		{
			if (_siteBuilderConfig == null)
			{
				// After a failed load the instance is empty, so DefaultArcGISLocalIdentity is null
				// and callers get the logged-in user.
				if (!LoadConfiguration())
					_siteBuilderConfig = new SiteBuilderConfiguration();
			}
		}

		public static bool LoadConfiguration()
		{
			string relativeConfigFile = global::AppSettings.SiteBuilderConfigFile;
			string configFile = global::AppSettings.MapPath(relativeConfigFile);
			
			lock(_lockobject)
			{
				try
				{
					XmlSerializer x = new XmlSerializer(typeof(SiteBuilderConfiguration));
					FileStream fs = new FileStream(configFile,FileMode.Open);
					_siteBuilderConfig = (SiteBuilderConfiguration) x.Deserialize(fs);
					fs.Close();
					return true;
				}
				catch
				{
					// Any error, such as a missing or malformed file, returns false and leaves the
					// current instance unchanged.
					return false;
				}
			}			
		}

		public static void SaveConfiguration()
		{
			string relativeConfigFile = global::AppSettings.SiteBuilderConfigFile;
			string configFile = global::AppSettings.MapPath(relativeConfigFile);			
			
			XmlSerializer x = new XmlSerializer(typeof(SiteBuilderConfiguration));
			XmlSerializerNamespaces xns = new XmlSerializerNamespaces();
			// The empty prefix-and-namespace mapping keeps the default xsi and xsd declarations
			// out of the written XML.
			xns.Add("","");
			StreamWriter fs = new StreamWriter(configFile);
			lock(_lockobject)
			{
				x.Serialize(fs,_siteBuilderConfig,xns);
				fs.Close();
			}
		}

		public static SiteBuilderConfiguration GetConfiguration()
		{
			ensureConfiguration();			
			return _siteBuilderConfig;           
		}

		public static Identity LoadIdentityFromConfig()
		{
			string idString = GetConfiguration().DefaultArcGISLocalIdentity;
			
			if(String.IsNullOrEmpty(idString))
			{
				return GetLoggedInUserIdentity();
			}
			else
			{
				Identity id =  Identity.FromString(idString);
				// A string that parses but yields no user name also falls back to the logged-in
				// user.
				if(String.IsNullOrEmpty(id.UserName))
				{
					return GetLoggedInUserIdentity();				   
				}
				else
					return id;
			}
		}

		private static Identity GetLoggedInUserIdentity()
		{
			return WindowsAuthenticationMembershipProvider.GetIdentity();
		}

		public string DefaultArcGISLocalIdentity
		{
			get { return _defaultArcGISLocalIdentity; }
			set { _defaultArcGISLocalIdentity = value; }
		}
    }
}
