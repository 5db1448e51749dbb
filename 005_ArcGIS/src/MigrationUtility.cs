using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using System.Diagnostics;
using ESRI.ArcGIS.ADF.Web.Migration;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web;
using System.Xml;
using ESRI.ArcGIS.ADF.Web.Common;

/// <summary>
/// This class handles the migration of app_data files and settings
/// from 9.2 version to part of the installer code
/// </summary>
public class MigrationUtility : IMigrationUtility
{
	public MigrationUtility()
	{
	}

	public static void MigrateFrom_92_To_93()
	{
		try
		{
			string src = HttpContext.Current.Server.MapPath("~/Applications/App_Data");
			if (System.IO.Directory.Exists(src))
			{
				string dataPath = AppSettings.AppDataPath;
				string destDir = HttpContext.Current.Server.MapPath(dataPath);
				DirectoryInfo destPath = new DirectoryInfo(destDir);

				//check if we have the file to say we are done.  If so skip this step
				String markerFile = destDir + "\\" + "migrate92_93.txt";

				if (File.Exists(markerFile) == false)
				{

					//Move all App_Data Files, plus migrate
					StringBuilder migrationLog = new StringBuilder();
					DirectoryInfo dirInfo = new DirectoryInfo(src);
					copyDirectory(dirInfo, destPath, true, ref migrationLog);
					//Migrate Server Connections file
					string destFile = HttpContext.Current.Server.MapPath("~/App_Data/ServerConnectionInfo.xml");
					string srcFile = HttpContext.Current.Server.MapPath("~/Applications/App_Data/ServerConnectionInfo.xml");
					MigrateServerConnectionsXmlFile(srcFile, destFile, ref migrationLog);

					//migrate web applications file
					destFile = HttpContext.Current.Server.MapPath("~/Applications/App_Data/Sites.xml");
					MigrateWebApplicationsXmlFile(destFile, ref migrationLog);

					//Migrate pre images
					string oldImageDirectory = HttpContext.Current.Server.MapPath("~/Applications/images/tmp");
					MigratePreviewImages(oldImageDirectory, AppSettings.AppImagesPhyPath, ref migrationLog);

					//Create the marker file
					FileStream fs = File.Create(markerFile);
					StreamWriter sw = new StreamWriter(fs);
					sw.Write(migrationLog);
					sw.Close();

					dirInfo.Delete(true);
					EventLog.WriteEntry("ArcGIS Server Manager", "Moved App_Data Files successfully");
				}

			}

		}
		catch (Exception e)
		{
			EventLog.WriteEntry("ArcGIS Server Manager", e.Message + "\r\n" + e.StackTrace);
		}
	}

	///
	/// Given the data, it copies all the subdirectories and files of a given directory
	///
	private static void copyDirectory(DirectoryInfo srcPath, DirectoryInfo destPath, bool recursive, ref StringBuilder sb)
	{
		sb.Append("Copying Files From " + srcPath.FullName + " to " + destPath.FullName + ".\r\n");
		if (destPath.Exists == false)
		{
			destPath.Create();
			sb.Append("Created directory since it did not exist\r\n");
		}

		foreach (FileInfo curFileInfo in srcPath.GetFiles())
		{
			curFileInfo.CopyTo(Path.Combine(destPath.FullName, curFileInfo.Name), true);
			sb.Append("Copied " + destPath.FullName + " - " + curFileInfo.Name + "\r\n");
		}

		if (recursive)
		{
			foreach (DirectoryInfo curDirInfo in srcPath.GetDirectories())
			{
				copyDirectory(curDirInfo, new DirectoryInfo(Path.Combine(destPath.FullName, curDirInfo.Name)), recursive, ref sb);
			}
		}
	}


	private static StringBuilder log;

	/// <summary>
	/// Converts the arcims connection info string to an arcgis connection info object
	/// and encrypts it into the newFile
	/// </summary>
	private static void MigrateServerConnectionsXmlFile(string oldFile, string newFile, ref StringBuilder sb)
	{
		if (System.IO.File.Exists(oldFile))
		{
			sb.Append("Migrating connections\r\n");
			log = new StringBuilder();
			DataSourceInfoMigration migrationUtility = new DataSourceInfoMigration();
			migrationUtility.OnMessage +=
				new DataSourceInfoMigration.LogMessageEventHandler(migration_OnMessage);
			//Get the ArcIMS connections without the 9.2 ArcIMS Server
			DataSourceInfoCollection connectionsToMigrate = migrationUtility.MigrateDataSources(oldFile);

			//migrate the 9.2 ArcGIS Services Directory connection
			string hostVDirUrl = AGSInstanceUtil.GetServicesRoot();
			string currentArcGISURL = HttpContext.Current.Session["ArcGISServer"] as string;
			DataSourceInfo localConnectionInfo = new DataSourceInfo(currentArcGISURL,
				null, "ArcGIS Server Local");//ArcGIS Server Local
			DataSourceInfo arcGISVDirCon = new DataSourceInfo(hostVDirUrl, null,
				"ArcGIS Server Internet");

			//default to the online services (appSetting ArcGISOnline_EndPoint, which the services browser knows them by)
			DataSourceInfo arcGISInternetCon = new DataSourceInfo(AppSettings.ArcGISOnline_EndPoint, null,
				"ArcGIS Server Internet");

			connectionsToMigrate.Add(arcGISInternetCon);
			connectionsToMigrate.Add(localConnectionInfo);
			connectionsToMigrate.Add(arcGISVDirCon);
            
			//Save the info
			//save it to our data storage directory
			DataSourceInfoHelper.SerializeDataSourceInfoCollection(newFile, connectionsToMigrate);
			sb.Append(log.ToString());
			log = null;
			sb.Append("End Migrating connections\r\n");
		}
	}

	private static void migration_OnMessage(string message)
	{
		log.Append(message);
	}

	/// <summary>
	/// Migrates arcgis 9.0b web applications to the current version
	/// It reads the contents from the specified file(sites.xml) and migrates them
	/// </summary>
	private static void MigrateWebApplicationsXmlFile(string xmlFilePhysPath, ref StringBuilder sb)
	{
		if (System.IO.File.Exists(xmlFilePhysPath))
		{
			sb.Append("Migrating web applications\r\n");
			StreamReader sr = new StreamReader(xmlFilePhysPath);
			string content = sr.ReadToEnd();
			sr.Close();

			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(content);

			SiteConfiguration.ClearSites();
			XmlNodeList webappNodes = doc.SelectNodes("/Sites/Site");
			foreach (XmlNode webappNode in webappNodes)
			{
				sb.Append("Migrating " + webappNode.OuterXml + "\r\n");
				Site site = new Site();

				//common attributes
				site.Name = GetChildNodeText(webappNode, "Name");
				site.Author = GetChildNodeText(webappNode, "Author");
				site.Description = GetChildNodeText(webappNode, "Description");
				string host = GetChildNodeText(webappNode, "Host");
				site.Host = host;
				string portText = GetChildNodeText(webappNode, "Port");
				int port = String.IsNullOrEmpty(portText) ? 80 : System.Convert.ToInt32(portText);
				site.Port = port;
				string httpScheme = GetChildNodeText(webappNode, "HttpScheme");
				site.HttpScheme = String.IsNullOrEmpty(httpScheme) ? "http://" : httpScheme;
				string internetHost = GetChildNodeText(webappNode, "InternetHost");
				site.InternetHost = String.IsNullOrEmpty(internetHost) ? site.Host : internetHost;
				string path = GetChildNodeText(webappNode, "Path");
				site.PhysicalPath = path;
				site.Path = site.Name;
				site.ADFVersion = "9.2.0.0";
				string lastModified = GetChildNodeText(webappNode, "LastModified");
				site.LastModified = String.IsNullOrEmpty(lastModified) ? System.DateTime.Now : Convert.ToDateTime(lastModified);

				// now save the changes.
				SiteConfiguration.AddSite(site);
				sb.Append("Added site " + site.GetAsXmlString() + "\r\n");
			}
			sb.Append("End Migrating web applications\r\n");
		}
	}

	/// <summary>
	/// Migrates arcgis 9.1+ preview images to the current version
	/// It checks for the presence of images in the 9.0b site preview directory 
	/// and updates the 9.1+ generated preview images with the 9.0b ones if any.
	/// </summary>
	private static void MigratePreviewImages(string oldImageDirectory, string imageDirectory, ref StringBuilder sb)
	{
		sb.Append("Migrating preview images\r\n");
		if (!System.IO.Directory.Exists(imageDirectory))
			System.IO.Directory.CreateDirectory(imageDirectory);

		if (System.IO.Directory.Exists(oldImageDirectory))
		{
			DirectoryInfo dir = new DirectoryInfo(oldImageDirectory);
			FileInfo[] files = dir.GetFiles("*.png");
			foreach (FileInfo file in files)
			{
				//format is appname_port_blah.png
				string filename = file.Name;
				int indexOf = filename.IndexOf("_");
				string host = Environment.MachineName;
				string appNamepng = filename;
				if (indexOf > -1)
				{
					host = filename.Substring(0, indexOf);
					appNamepng = filename.Substring(indexOf + 1);
					appNamepng = appNamepng.Replace(".png", string.Empty);
				}
				int port = 80;
				//new format should be imagedirectory\\machineName_port_appname.png
				string newFileName = string.Format(@"{0}\{1}_{2}_{3}.png", imageDirectory, host, port, appNamepng);
				sb.Append("Moving file " + file.FullName + " to " + newFileName);
				try
				{
					File.Move(file.FullName, newFileName);
				}
				catch (Exception e)
				{
					EventLog.WriteEntry("ArcGIS Server Manager", e.Message + "\r\n" + e.StackTrace);
					sb.Append(e.Message + "\r\n" + e.StackTrace + "\r\n");
				}
			}
		}
		sb.Append("End Migrating preview images\r\n");
	}

	private static string GetChildNodeText(XmlNode node, string childNodeName)
	{
		XmlNode childNode = node.SelectSingleNode(childNodeName);
		if (childNode == null)
			return string.Empty;
		else
			return childNode.InnerText;
	}

	private static string GetXmlAttribute(XmlNode node, string attribute)
	{
		return (node.Attributes[attribute] == null ? string.Empty : node.Attributes[attribute].Value);
	}

	public MigrationStatus GetMigrationStatus()
	{
		return MigrationStatus.MigrationRequired;
	}

	public void PerformMigration()
	{
		MigrateFrom_92_To_93();
	}
}
