/*
 * Holds the description of one site (identity, host, port, scheme, paths, author, timestamps,
 * version string) and converts it to and from XML, JSON and binary serialization. Each format has
 * a writer and a reader that must agree on keys or element order: WriteXml/ReadXml,
 * GetAsJSON/GetFromJSON, and GetObjectData/the SerializationInfo constructor. All of them go
 * through the public properties, so the ID getter's lazy GUID generation applies whenever a format
 * writes the ID. ADFVersion is carried by XML and binary serialization but not by JSON.
 */
using System;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.IO;
using System.Collections.Generic;
using System.Web.Script.Serialization;
using System.Text;

[Serializable]
public class Site : ISite, IXmlSerializable, ISerializable
{
    /// <summary>
    /// Left null here; the constructors and the ID getter fill it, so a readable ID is never null
    /// or empty.
    /// </summary>
    private string id = null;
    private string name = string.Empty;
    private string host = string.Empty;
    /// <summary>
    /// Defaults used when nothing overrides them; GetFromJSON also falls back to 80 for the port.
    /// </summary>
    private int port = 80;
    private string httpScheme = "http://";
    private string author = string.Empty;
    private string path = string.Empty;
    private string physicalPath = string.Empty;
    private DateTime lastModified;
    private string description = string.Empty;
    private string internetHost = string.Empty;
    private string adfVersion = "9.3.0.0";

    public Site()
    {
        // A new site gets the creation time and a fresh GUID; the deserialization constructor
        // replaces both.
        lastModified = DateTime.Now;
        id = Guid.NewGuid().ToString();
    }

    /// <summary>
    /// Pairs with GetObjectData and reads the same keys; a missing key makes the SerializationInfo
    /// getter throw, so both methods must change together.
    /// </summary>
    public Site(SerializationInfo info, StreamingContext context)
    {
        id = info.GetString("ID");
        this.Name = info.GetString("Name");
        this.Host = info.GetString("Host");
        this.Port = info.GetInt32("Port");
        this.HttpScheme = info.GetString("HttpScheme");
        this.Path = info.GetString("Path");
        this.PhysicalPath = info.GetString("PhysicalPath");
        this.Author = info.GetString("Author");
        this.LastModified = info.GetDateTime("LastModified");
        this.Description = info.GetString("Description");
        this.InternetHost = info.GetString("InternetHost");
        this.ADFVersion = info.GetString("ADFVersion");
    }

    /// <summary>
    /// Copies every descriptive field but not ID, LastModified or ADFVersion, so the target keeps
    /// its own identity and timestamps.
    /// </summary>
    public void CopyFromSite(Site site)
    {
        Author = site.Author;
        Description = site.Description;
        Host = site.Host;
        HttpScheme = site.HttpScheme;
        InternetHost = site.InternetHost;
        Name = site.Name;
        PhysicalPath = site.PhysicalPath;
        Path = site.Path;
        Port = site.Port;
    }

    /// <summary>
    /// Only the five members used here are copied from the interface; a caller whose argument has
    /// static type Site binds to the fuller overload above instead.
    /// </summary>
    public void CopyFromSite(ISite site)
    {
        Host = site.Host;
        HttpScheme = site.HttpScheme;
        Name = site.Name;
        Path = site.Path;
        Port = site.Port;
    }

    #region "ISite Implementation"

    public string ID
    {
        get 
        {
            // Reading the ID can change state: an empty or null value, such as one set from JSON
            // or XML, is replaced by a new GUID on first read.
            if (string.IsNullOrEmpty(id))
                id = Guid.NewGuid().ToString();

            return id; 
        }
        set { id = value; }
    }

    public string Name
    {
        get { return name; }
        set { name = value; }
    }

    public string Host
    {
        get { return host; }
        set { host = value; }
    }

    public int Port
    {
        get { return port; }
        set { port = value; }
    }

    public string HttpScheme
    {
        get { return httpScheme; }
        set { httpScheme = value; }
    }

    public string Path
    {
        get { return path; }
        set { path = value; }
    }

    public string PhysicalPath
    {
        get { return physicalPath; }
        set { physicalPath = value; }
    }

    public string Author
    {
        get { return author; }
        set { author = value; }
    }

    public DateTime LastModified
    {
        get { return lastModified; }
        set { lastModified = value; }
    }

    public string Description
    {
        get { return description; }
        set { description = value; }
    }

    public string InternetHost
    {
        get { return internetHost; }
        set { internetHost = value; }
    }

    public string ADFVersion
    {
        get { return adfVersion; }
        set { adfVersion = value; }
    }

    public string GetAsXmlString()
    {
        // XmlSerializer calls WriteXml below for the content and adds the wrapping element itself.
        XmlSerializer xs = new XmlSerializer(GetType());
        StringWriter sob = new StringWriter();
        xs.Serialize(sob, this);
        string returnVal = sob.ToString();
        sob.Close();
        return returnVal;
    }

    public void GetFromJSON(string jsonString)
    {
        JavaScriptSerializer jss = new JavaScriptSerializer();
        // The dictionary indexer throws KeyNotFoundException for any absent key, so the JSON must
        // contain every key read below.
        Dictionary<string, object> deserializedoptions = jss.DeserializeObject(jsonString) as Dictionary<string, object>;
        this.Author = deserializedoptions["Author"] as string;
        this.Description = deserializedoptions["Description"] as string;
        this.Host = deserializedoptions["Host"] as string;
        this.HttpScheme = deserializedoptions["HttpScheme"] as string;
        this.ID = deserializedoptions["ID"] as string;
        this.InternetHost = deserializedoptions["InternetHost"] as string;
        // An empty or missing timestamp keeps the current time; a non-empty but unparseable one
        // ends as DateTime.MinValue, because TryParse overwrites the out value on failure.
        DateTime dtParsed = DateTime.Now;
        string ls = deserializedoptions["LastModified"] as string;
        if (!string.IsNullOrEmpty(ls))
        {
            DateTime.TryParse(ls, out dtParsed);
        }
        this.LastModified = dtParsed;
        this.Name = deserializedoptions["Name"] as string;
        this.Path = deserializedoptions["Path"] as string;
        this.PhysicalPath = deserializedoptions["PhysicalPath"] as string;
        int iPort = 80;
        // GetAsJSON writes the port as a bare number, which deserializes as a boxed int and takes
        // the else branch; a quoted port goes through TryParse, where "abc" yields 0 rather than
        // 80.
        string s = deserializedoptions["Port"] as string;
        if (!string.IsNullOrEmpty(s))
        {
            int.TryParse(s, out iPort);
        }
        else
        {
            if (typeof(int) == deserializedoptions["Port"].GetType())
                iPort = (int) deserializedoptions["Port"];
        }
        this.Port = iPort;
    }

    public string GetAsJSON()
    {
        JavaScriptSerializer jss = new JavaScriptSerializer();
        StringBuilder sb = new StringBuilder();
        // Built by hand so each value except the timestamp passes through the serializer and gets
        // JSON escaping; for example the port 8080 is emitted as "Port":8080.
        sb.Append("{");

        string s = jss.Serialize(this.ID);
        sb.AppendFormat("\"ID\":{0},", s);

        s = jss.Serialize(this.Author);
        sb.AppendFormat("\"Author\":{0},", s);

        s = jss.Serialize(this.Description);
        sb.AppendFormat("\"Description\":{0},", s);

        s = jss.Serialize(this.Host);
        sb.AppendFormat("\"Host\":{0},", s);

        s = jss.Serialize(this.HttpScheme);
        sb.AppendFormat("\"HttpScheme\":{0},", s);

        s = jss.Serialize(this.InternetHost);
        sb.AppendFormat("\"InternetHost\":{0},", s);

        // The timestamp is formatted with the current culture and quoted without escaping;
        // GetFromJSON parses it back with the same culture rules.
        s = Convert.ToString(this.LastModified);
        sb.AppendFormat("\"LastModified\":\"{0}\",", s);

        s = jss.Serialize(this.Name);
        sb.AppendFormat("\"Name\":{0},", s);

        s = jss.Serialize(this.Path);
        sb.AppendFormat("\"Path\":{0},", s);

        s = jss.Serialize(this.PhysicalPath);
        sb.AppendFormat("\"PhysicalPath\":{0},", s);

        s = jss.Serialize(this.Port);
        sb.AppendFormat("\"Port\":{0}", s);
        sb.Append("}");
        return sb.ToString();
    }

    #endregion

    #region IXmlSerializable Members

    public XmlSchema GetSchema()
    {
        return null;
    }

    public void ReadXml(XmlReader reader)
    {
        // Steps past the wrapper's start element; every ReadElementString then expects its element
        // next, in exactly the order WriteXml emits them, or an XmlException is thrown.
        reader.Read();
        this.ID = reader.ReadElementString("ID");
        this.Name = reader.ReadElementString("Name");
        this.Host = reader.ReadElementString("Host");
        // A non-numeric or empty Port element makes Convert.ToInt32 throw a FormatException.
        this.Port = Convert.ToInt32(reader.ReadElementString("Port"));
        this.HttpScheme = reader.ReadElementString("HttpScheme");
        this.Path = reader.ReadElementString("Path");
        this.PhysicalPath = reader.ReadElementString("PhysicalPath");
        this.Author = reader.ReadElementString("Author");
        string s = reader.ReadElementString("LastModified");
        // An empty element keeps the existing LastModified; text that fails to parse sets
        // DateTime.MinValue.
        if (!string.IsNullOrEmpty(s))
        {
            DateTime dt = DateTime.Now; ;
            DateTime.TryParse(s, out dt);
            this.LastModified = dt;
        }
        this.Description = reader.ReadElementString("Description");
        this.InternetHost = reader.ReadElementString("InternetHost");
        this.ADFVersion = reader.ReadElementString("ADFVersion");

        // Consumes the wrapper's end element so the reader is left after this object, as
        // XmlSerializer expects.
        reader.Read();
    }

    public void WriteXml(XmlWriter writer)
    {
        // The element order here is the contract ReadXml depends on; adding or moving an element
        // requires the same change there.
        writer.WriteElementString("ID", this.ID);
        writer.WriteElementString("Name", this.Name);
        writer.WriteElementString("Host", this.Host);
        writer.WriteElementString("Port", Convert.ToString(this.Port));
        writer.WriteElementString("HttpScheme", this.HttpScheme);
        writer.WriteElementString("Path", this.Path);
        writer.WriteElementString("PhysicalPath", this.PhysicalPath);
        writer.WriteElementString("Author", this.Author);
        // Written with the current culture's default format, so the XML is read back reliably only
        // under a culture that parses the same form.
        writer.WriteElementString("LastModified", this.LastModified.ToString());
        writer.WriteElementString("Description", this.Description);
        writer.WriteElementString("InternetHost", this.InternetHost);
        writer.WriteElementString("ADFVersion", this.ADFVersion);
    }

    #endregion

    #region ISerializable Members

    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        // Keys must match those read by the deserialization constructor; going through the ID
        // property stores a generated GUID if the field was empty.
        info.AddValue("ID", this.ID);
        info.AddValue("Name", this.Name);
        info.AddValue("Host", this.Host);
        info.AddValue("Port", this.Port);
        info.AddValue("HttpScheme", this.HttpScheme);
        info.AddValue("Path", this.Path);
        info.AddValue("PhysicalPath", this.PhysicalPath);
        info.AddValue("Author", this.Author);
        info.AddValue("LastModified", this.LastModified);
        info.AddValue("Description", this.Description);
        info.AddValue("InternetHost", this.InternetHost);
        info.AddValue("ADFVersion", this.ADFVersion);
    }

    #endregion
}
