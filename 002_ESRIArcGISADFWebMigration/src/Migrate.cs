/*
 * Upgrades a web mapping site on disk in place. The constructor takes the site folder. Start
 * creates a backup folder inside it, which also marks the site as upgraded, and opens a log there.
 * It then rewrites web.config and writes resources embedded in this assembly over the site's
 * files, copying each existing file into the backup folder first. The private helpers log through
 * WriteLogMessage, which needs the writer that Start opens, so they only work during Start. The
 * static is92Application tests whether a folder looks like a site that still needs this upgrade.
 */
using System;
using System.Text;
using System.IO;
using System.Reflection;
using System.Xml;
using System.Web.UI;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;

namespace ESRI.ArcGIS.ADF.Web.Migration
{
	public class Migrate
	{
		public delegate void LogMessageEventHandler(string message);
		public event LogMessageEventHandler OnMessage;

		/// <summary>
		/// The value starts with a backslash because it is appended directly to the site path. Both
		/// Start and is92Application treat the folder's existence as "already upgraded".
		/// </summary>
		public const string backupDir = @"\_92upgradebackup";
		private string m_WebPath;
		/// <summary>
		/// Assigned and disposed by the using block in Start, so it only holds an open writer while
		/// Start runs.
		/// </summary>
		private StreamWriter logfile;

		/// <summary>
		/// Paths are built by appending "\name", so physicalPath is expected without a trailing
		/// backslash. A missing folder throws at once rather than during Start.
		/// </summary>
		public Migrate(string physicalPath)
		{
			m_WebPath = physicalPath;
			if (!Directory.Exists(m_WebPath))
			{
				throw new DirectoryNotFoundException(m_WebPath);
			}
		}

		public void Start()
		{
            // Running Start a second time stops here, so earlier backups are never overwritten by
            // already-upgraded files.
            if (Directory.Exists(m_WebPath + backupDir))
            {
                if (OnMessage != null)
                    OnMessage("Website already upgraded");
                return;
            }
            if (!Directory.Exists(m_WebPath + backupDir))
            {
                Directory.CreateDirectory(m_WebPath + backupDir);
            }
            // The log lives inside the backup folder, and the using block flushes and closes it
            // even if a step throws.
            using (logfile = new StreamWriter(m_WebPath + backupDir + @"\log.txt"))
            {
                //Update the web.config file
                ModifyWebConfig();
                //Identify changes
                CopyEmbeddedFile("Files.JavaScript.WebMapApp.js", @"JavaScript\WebMapApp.js");
                WriteLogMessage("Upgrading Identify tool...");
                // The language of the site's existing code-behind decides which embedded versions
                // are copied, with C# checked first. When neither file exists, no code file is
                // written, but the script and image below are still copied.
                if (File.Exists(m_WebPath + @"\App_Code\MapIdentify.cs"))
                {
                    CopyEmbeddedFile("Files.Csharp.MapIdentify.cs", @"App_Code\MapIdentify.cs");
                    CopyEmbeddedFile("Files.Csharp.MapIdentifyControl.cs", @"App_Code\MapIdentifyControl.cs");
                }
                else if (File.Exists(m_WebPath + @"\App_Code\MapIdentify.vb"))
                {
                    CopyEmbeddedFile("Files.VB.MapIdentify.vb", @"App_Code\MapIdentify.vb");
                    CopyEmbeddedFile("Files.VB.MapIdentifyControl.vb", @"App_Code\MapIdentifyControl.vb");
                }
                CopyEmbeddedFile("Files.JavaScript.MapIdentify.js", @"JavaScript\MapIdentify.js");
                CopyEmbeddedFile("Files.images.callbackActivityIndicator2.gif", @"images\callbackActivityIndicator2.gif");
                WriteLogMessage("Upgrading Measure tool...");
                // Same language choice for the Measure control, based on the site's existing
                // code-behind file.
                if (File.Exists(m_WebPath + @"\Measure.ascx.cs"))
                {
                    CopyEmbeddedFile("Files.Csharp.Measure.ascx", @"Measure.ascx");
                    CopyEmbeddedFile("Files.Csharp.Measure.ascx.cs", @"Measure.ascx.cs");
                }
                else if (File.Exists(m_WebPath + @"\Measure.ascx.vb"))
                {
                    CopyEmbeddedFile("Files.VB.Measure.ascx", @"Measure.ascx");
                    CopyEmbeddedFile("Files.VB.Measure.ascx.vb", @"Measure.ascx.vb");
                }
                CopyEmbeddedFile("Files.JavaScript.display_measure.js", @"JavaScript\display_measure.js");
                CopyEmbeddedFile("Files.images.crosshair.png", @"images\crosshair.png");
                CopyEmbeddedFile("Files.images.dropdown-button.png", @"images\dropdown-button.png");
                CopyEmbeddedFile("Files.images.dismiss_solid.png", @"images\dismiss_solid.png");
                WriteLogMessage("9.3 upgrade complete.");
            }
        }

		/// <summary>
		/// Rewrites web.config in four steps: ensure the esri tag prefix, add a
		/// System.Web.Extensions reference if none exists, repoint ESRI.ArcGIS.ADF assembly
		/// references to versions this process can load, then save. A .bak copy is made only on the
		/// path that adds the extensions reference.
		/// </summary>
		private void ModifyWebConfig()
		{
			if (!File.Exists(m_WebPath + @"\web.config"))
			{
				this.WriteLogMessage("Configuration file '" + m_WebPath + @"\web.config" + "' not found.");
				return;
			}
			XmlDocument doc = new XmlDocument();
			// The reader is closed before the same file is saved at the end, so the write is not
			// blocked by an open handle.
			StreamReader reader = new StreamReader(m_WebPath + @"\web.config", System.Text.Encoding.UTF8);
			doc.Load(reader);
			reader.Close();
			// Requires a compilation/assemblies element; if it is absent, nodeAssemblies is null
			// and the next call throws.
			XmlNode nodeAssemblies = doc.SelectSingleNode("configuration/system.web/compilation/assemblies");
            XmlNodeList nodes2 = nodeAssemblies.SelectNodes("add");

            ensureWebControlTagPrefix(doc);

            // if 3.5 web.config refs not found, add assembly reference to asp.net
            bool needToAdd35 = true;
            foreach (XmlNode node in nodes2)
            {
                // ToLower makes the prefix test case-insensitive, so any existing
                // System.Web.Extensions entry, of whatever version, suppresses the addition.
                if (node.Attributes["assembly"] != null && node.Attributes["assembly"].Value.ToLower().StartsWith("system.web.extensions"))
                {
                    needToAdd35 = false;
                    break;
                }
            }
            if (needToAdd35)
            {
                WriteLogMessage("Backing up 'web.config' to '\\_92upgradebackup'\\web.config.bak");
                CopyFile(m_WebPath + @"\web.config", m_WebPath + backupDir + @"\web.config.bak");
                WriteLogMessage("Adding System.Web.Extensions assembly to web.config.");
                XmlNode node = doc.CreateNode(XmlNodeType.Element, "add", null);
                XmlAttribute attrib = doc.CreateAttribute("assembly");
                // The full name, including version, culture and public key token, is taken from
                // the System.Web.Extensions assembly loaded in this process, so the reference
                // matches what is installed here.
                Assembly assemblyADF = Assembly.GetAssembly(typeof(System.Web.UI.ScriptComponentDescriptor));
                attrib.Value = assemblyADF.FullName;
                node.Attributes.Append(attrib);
                nodeAssemblies.AppendChild(node);
            }
            
            foreach (XmlNode node in nodes2)
			{
                if (node.Attributes["assembly"] != null)
                {
                    string assembly = node.Attributes["assembly"].Value;
                    if (assembly.ToLower().StartsWith("esri.arcgis.adf"))
                    {
                        try
                        {
                            // The simple name is everything before the first comma, for example
                            // "ESRI.ArcGIS.ADF.Web.UI.WebControls" from
                            // "ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=...". With no comma, or
                            // if the assembly cannot be loaded, an exception is caught below and
                            // the reference stays as it was.
                            string assemblyName = assembly.Substring(0, assembly.IndexOf(','));
                            Assembly assemblyADF = Assembly.LoadWithPartialName(assemblyName);
                            node.Attributes["assembly"].Value = assemblyADF.FullName;
                            WriteLogMessage(String.Format("Updating assembly reference '{0}' in 'web.config'", assemblyName));
                        }
                        catch { }
                    }
                }
			}
			doc.Save(m_WebPath + @"\web.config");
		}

        /// <summary>
        /// Registers the "esri" tag prefix under system.web/pages/controls, creating the controls
        /// element if needed. It does nothing when the pages element is absent. An existing entry
        /// counts only if its prefix and namespace match exactly and its assembly value starts with
        /// the WebControls name.
        /// </summary>
        private void ensureWebControlTagPrefix(XmlDocument doc)
        {
            XmlNode node = doc.SelectSingleNode("configuration/system.web/pages");
            if (node != null)
            {
                XmlNode nodeControls = node.SelectSingleNode("controls");
                if (nodeControls == null)
                {
                    nodeControls = doc.CreateNode(XmlNodeType.Element, null, "controls", null);
                    node.AppendChild(nodeControls);
                }
                bool needToAdd = true;
                XmlNodeList nodes = nodeControls.SelectNodes("add");
                if (nodes != null)
                {
                    foreach (XmlNode nodeAdd in nodes)
                    {
                        // A missing attribute reads as empty, so entries lacking any of the three
                        // never count as a match.
                        string pre = nodeAdd.Attributes["tagPrefix"] != null ? nodeAdd.Attributes["tagPrefix"].Value : string.Empty;
                        string ns = nodeAdd.Attributes["namespace"] != null ? nodeAdd.Attributes["namespace"].Value : string.Empty;
                        string asmbly = nodeAdd.Attributes["assembly"] != null ? nodeAdd.Attributes["assembly"].Value : string.Empty;
                        if (string.Compare(pre, "esri") == 0 &&
                            string.Compare(ns, "ESRI.ArcGIS.ADF.Web.UI.WebControls") == 0 &&
                            asmbly.StartsWith("ESRI.ArcGIS.ADF.Web.UI.WebControls"))
                        {
                            needToAdd = false;
                        }
                    }
                }
                if (needToAdd)
                {
                    XmlNode nodeRef = doc.CreateNode(XmlNodeType.Element, null, "add", null);
                    XmlAttribute attrib = doc.CreateAttribute("tagPrefix");
                    attrib.Value = "esri";
                    nodeRef.Attributes.Append(attrib);
                    attrib = doc.CreateAttribute("namespace");
                    attrib.Value = "ESRI.ArcGIS.ADF.Web.UI.WebControls";
                    nodeRef.Attributes.Append(attrib);
                    attrib = doc.CreateAttribute("assembly");
                    // The assembly value is the full name of the loaded assembly that defines the
                    // Map control.
                    Assembly assemblyADF = Assembly.GetAssembly(typeof(ESRI.ArcGIS.ADF.Web.UI.WebControls.Map));
                    attrib.Value = assemblyADF.FullName;
                    nodeRef.Attributes.Append(attrib);
                    nodeControls.AppendChild(nodeRef);
                    WriteLogMessage("Added 'esri' tagPrefix to web.config.");
                }
            }
        }

		/// <summary>
		/// Creates the whole target directory tree when needed and overwrites an existing target.
		/// </summary>
		private void CopyFile(string from, string to)
		{
			FileInfo fi = new FileInfo(to);
            if (!fi.Directory.Exists)
            {
                Directory.CreateDirectory(fi.Directory.FullName);
            }
            File.Copy(from, to, true);
		}

        /// <summary>
        /// Output is relative to the site, and the backup keeps the same relative path under the
        /// backup folder. For example, "JavaScript\WebMapApp.js" is backed up to
        /// "&lt;site&gt;\_92upgradebackup\JavaScript\WebMapApp.js". The resource name gets this
        /// assembly's namespace as a prefix, so "Files.images.crosshair.png" is read as
        /// "ESRI.ArcGIS.ADF.Web.Migration.Files.images.crosshair.png".
        /// </summary>
        private void CopyEmbeddedFile(string embeddedName, string output)
		{
            if (File.Exists(m_WebPath + @"\" + output))
			{
                WriteLogMessage("Backing up file '" + output + "' to '\\_92upgradebackup'.");
                CopyFile(m_WebPath + @"\" + output, m_WebPath + backupDir + @"\" + output);
                WriteLogMessage("Replacing file '" + output + "'.");
			}
			else
			{
                WriteLogMessage("Adding file '" + output + "'");
			}
            // FileMode.Create truncates an existing file or creates a new one. Unlike CopyFile, it
            // does not create missing folders, so the target folder must already exist.
            using (FileStream fs = new FileStream(m_WebPath + @"\" + output, FileMode.Create))
			{
                Stream inStream = Assembly.GetExecutingAssembly().GetManifestResourceStream("ESRI.ArcGIS.ADF.Web.Migration." + embeddedName);
				int bVal;
				// Copies one byte at a time until ReadByte returns -1 at the end of the resource
				// stream.
				do
				{
                    bVal = inStream.ReadByte();
					if (bVal != -1)
					{
                        fs.WriteByte((byte)bVal);
					}
				} while (bVal != -1);
				inStream.Close();
				fs.Close();
			}
		}

		/// <summary>
		/// Every message goes to the log file first and then to any OnMessage subscriber, so the
		/// log exists only for calls made during Start.
		/// </summary>
		private void WriteLogMessage(string message)
		{
			logfile.WriteLine(message);
			if (OnMessage != null)
				OnMessage(message);
		}

        /// <summary>
        /// Returns true only when every marker file exists, no backup folder exists, and at least
        /// one web.config assembly reference starts with ESRI.ArcGIS.ADF.Web and names a 9.2
        /// version. Any failed check returns false without touching the site.
        /// </summary>
        public static bool is92Application(string physicalPath)
        {
            //First verify that this is WebMapApp87 site
            if (!File.Exists(physicalPath + @"\JavaScript\WebMapApp.js"))
                return false;

            //Second, verify that this is WebMapApp87 site
            if (!File.Exists(physicalPath + @"\App_Code\MapIdentify.cs") &&
                !File.Exists(physicalPath + @"\App_Code\MapIdentify.vb"))
                return false;

            //Third, verify that the Default page and the web.config exist
            if (!File.Exists(physicalPath + @"\Default.aspx"))
                return false;
            if (!File.Exists(physicalPath + @"\web.config"))
                return false;

            // A backup folder means Start already ran here, so the site is not reported as needing
            // the upgrade.
            if (Directory.Exists(physicalPath + backupDir))
            {
                return false;
            }

            //Test to see if the web.config is a 9.2.x file
            XmlDocument doc = new XmlDocument();
            StreamReader reader = new StreamReader(physicalPath + @"\web.config", System.Text.Encoding.UTF8);
            doc.Load(reader);
            reader.Close();
            XmlNodeList nodes2 = doc.SelectNodes("configuration/system.web/compilation/assemblies/add");
            if (nodes2 != null)
            {
                foreach (XmlNode node in nodes2)
                {
                    if (node.Attributes["assembly"] != null)
                    {
                        // The value is lowercased so the "version=9.2." test matches
                        // "Version=9.2..." as it appears in assembly names; StartsWith is already
                        // case-insensitive.
                        string assembly = node.Attributes["assembly"].Value.ToLower();
                        if (assembly.StartsWith("ESRI.ArcGIS.ADF.Web", StringComparison.OrdinalIgnoreCase) &&
                            assembly.Contains("version=9.2."))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
    }
}
