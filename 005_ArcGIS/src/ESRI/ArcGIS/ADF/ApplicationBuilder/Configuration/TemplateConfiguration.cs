using System.Xml.Serialization;
using System;
using System.IO;
using System.Web;
using System.Web.Configuration;

namespace	ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
	[XmlRoot("Templates")]
	public class TemplateConfiguration
	{
		private static object _lockobject = new Object();
		private string _activeTemplateName;
		private Template[] _templates;
		
		/// <summary>
		/// Deserializes the templates config file and returns a TemplateConfiguration object
		/// </summary>
		/// <returns></returns>
		public static TemplateConfiguration GetTemplateConfiguration()
		{
			string configFile = AppSettings.TemplatesConfigFile;
			string path = AppSettings.MapPath(configFile);
			TemplateConfiguration template = null;

			lock (_lockobject)
			{
				XmlSerializer deserializer = new XmlSerializer(typeof(TemplateConfiguration));
				//Deserialize the contents of the file and return a 
				FileStream fs = new FileStream(path, FileMode.Open);
				template = (TemplateConfiguration)deserializer.Deserialize(fs);
				fs.Close();
			}

			return template;
		}

		/// <summary>
		/// Serializes a TemplateConfiguration object, _templateConfig, to the templates config file
		/// </summary>
		/// <param name="_templateConfig"></param>
		public static void SaveTemplateConfiguration(TemplateConfiguration _templateConfig)
		{
			string configFile = AppSettings.TemplatesConfigFile;
			string path = AppSettings.MapPath(configFile);			

			XmlSerializer serializer = new XmlSerializer(typeof(TemplateConfiguration));
			//this removes the namespace declaration within the template element
			XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
			ns.Add("", "");

			lock (_lockobject)
			{
				StreamWriter sw = new StreamWriter(path);
				serializer.Serialize(sw, _templateConfig, ns);
				sw.Close();
			}
		}

		/// <summary>
		/// Looks through the template node in the config and 
		/// returns the first template with the given language
		/// </summary>
		/// <param name="templateLanguage">C#/ VB.NET</param>
		public static Template GetTemplate(string templateLanguage)
		{

			TemplateConfiguration _configuration = GetTemplateConfiguration();

			foreach (Template template in _configuration.Templates)
			{
				if (template.Language.Equals(templateLanguage, StringComparison.InvariantCultureIgnoreCase))
					return template;
			}

			return null;
		}

		/// <summary>
		/// Looks through the template node in the config and 
		/// returns the template with the given name
		/// </summary>
		/// <param name="templateName">the name of the template</param>
		public static Template GetTemplateByName(string templateName)
		{

			TemplateConfiguration _configuration = GetTemplateConfiguration();

			foreach (Template template in _configuration.Templates)
			{
				if (template.Name.Equals(templateName, StringComparison.InvariantCultureIgnoreCase))
					return template;
			}

			return null;
		}

		/// <summary>
		/// Get the name of the template currently active
		/// </summary>
		/// <returns></returns>
		public static string GetActiveTemplateName()
		{
			TemplateConfiguration config = TemplateConfiguration.GetTemplateConfiguration();
			return config.ActiveTemplateName;
		}

		/// <summary>
		/// Get the active template
		/// </summary>
		/// <returns></returns>
		private static Template GetActiveTemplate()
		{
			return GetTemplateByName(GetActiveTemplateName());
		}

		/// <summary>
		/// Get the location of the active template
		/// </summary>
		/// <returns></returns>
		public static string GetActiveTemplatePath()
		{
			return GetActiveTemplate().Location;
		}

		/// <summary>
		/// Returns a list of templates available
		/// </summary>
		/// <returns></returns>
		public static Template[] GetTemplates()
		{
			TemplateConfiguration _config = GetTemplateConfiguration();
			return _config.Templates;
		}

		#region Properties
		[XmlAttribute]
		public string ActiveTemplateName
		{
			get { return _activeTemplateName; }
			set { _activeTemplateName = value; }
		}

		[XmlElement("Template")]
		public Template[] Templates
		{
			get { return _templates; }
			set { _templates = value; }
		} 
		#endregion

	}

	[Serializable]
	public class Template
	{
		private string _name;
		private string _location;
		private string _language;
		private string _description;

		public string Name
		{
			get { return _name; }
			set { _name = value; }
		}

		public string Location
		{
			get { return _location; }
			set { _location = value; }
		}

		public string Language
		{
			get { return _language; }
			set { _language = value; }
		}

		public string Description
		{
			get { return _description; }
			set { _description = value; }
		}
	}
}
