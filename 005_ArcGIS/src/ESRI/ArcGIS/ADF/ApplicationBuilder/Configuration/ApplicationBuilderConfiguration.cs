/*
 * Reads and writes the application builder settings as XML in a file whose path comes from
 * AppSettings and is mapped through MapPath. Each read of the static ApplicationBuilderSettings
 * property deserializes the file again, so callers get a new object and their changes reach disk
 * only through SaveApplicationBuilderSettings. Loading and saving hold the same static lock, so in
 * this process a read never overlaps a write.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
  public class ApplicationBuilderConfiguration
  {
    /// <summary>
    /// Shared by load and save so a read here never sees a file that this class is part way through
    /// writing.
    /// </summary>
    private static object m_LockObject = new object();
    
    private static ApplicationBuilderSettings GetApplicationBuilderConfiguration()
    {

      string _appBuilderConfigFile = global::AppSettings.ApplicationBuilderConfigFile;
      string _path = global::AppSettings.MapPath(_appBuilderConfigFile);

      ApplicationBuilderSettings _ApplicationBuilderSettings = null;
      lock (m_LockObject)
      {
        XmlSerializer _serializer = new XmlSerializer(typeof(ApplicationBuilderSettings));
        // FileMode.Open throws if the configured file does not exist, and the exception passes to
        // the caller.
        using (FileStream _oFileStream = new FileStream(_path, FileMode.Open))
        {
          _ApplicationBuilderSettings = (ApplicationBuilderSettings)_serializer.Deserialize(_oFileStream);
          _oFileStream.Close();
        }
      }
      return _ApplicationBuilderSettings;
    }

    public static ApplicationBuilderSettings ApplicationBuilderSettings
    {
      get
      {
        return GetApplicationBuilderConfiguration();
      }
    }

    public static void SaveApplicationBuilderSettings(ApplicationBuilderSettings _appBuilderSettings)
    {
      string _appBuilderConfigFile = global::AppSettings.ApplicationBuilderConfigFile;
      string _path = global::AppSettings.MapPath(_appBuilderConfigFile);
      XmlSerializer _serializer = new XmlSerializer(typeof(ApplicationBuilderSettings));
      XmlSerializerNamespaces _xlmsNamespace = new XmlSerializerNamespaces();
      // Mapping the empty prefix to the empty namespace stops the serializer from adding the xsi
      // and xsd declarations to the root element.
      _xlmsNamespace.Add("", "");
      lock (m_LockObject)
      {
        // This StreamWriter constructor replaces the whole existing file rather than appending.
        using (StreamWriter _sw = new StreamWriter(_path))
        {
          _serializer.Serialize(_sw, _appBuilderSettings, _xlmsNamespace);
          _sw.Close();
        }
      }
    }
  }

  [XmlRoot("ApplicationBuilderSettings")]
  public class ApplicationBuilderSettings
  {
    /// <summary>
    /// The serializer builds the object before reading elements, so any element missing from the
    /// file keeps the default set here.
    /// </summary>
    private string _DefaultHost = System.Environment.MachineName;

    [XmlElement]
    public string DefaultHost
    {
      get { return _DefaultHost; }
      set { _DefaultHost = value; }
    }

    private int _DefaultPort = 80;

    [XmlElement]
    public int DefaultPort
    {
      get { return _DefaultPort; }
      set { _DefaultPort = value; }
    }

    private int _DefaultSSLPort = 443;

    [XmlElement]
    public int DefaultSSLPort
    {
      get { return _DefaultSSLPort; }
      set { _DefaultSSLPort = value; }
    }

    private string _DefaultHttpScheme = "http://";

    [XmlElement]
    public string DefaultHttpScheme
    {
      get { return _DefaultHttpScheme; }
      set { _DefaultHttpScheme = value; }
    }

    private string _DefaultInternetHost = System.Environment.MachineName;

    [XmlElement]
    public string DefaultInternetHost
    {
      get { return _DefaultInternetHost; }
      set { _DefaultInternetHost = value; }
    }
  }
}
