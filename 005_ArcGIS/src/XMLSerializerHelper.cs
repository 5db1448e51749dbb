using System;
using System.IO;
using System.Xml.Serialization;

/// <summary>
/// Stores objects as xml files in the data folder of the application (AppSettings.AppDataPath), one file per
/// type, named after the type (e.g. ApplicationBuilderConfigInfo.xml).
/// </summary>
public static class XMLSerializerHelper
{
    private static object lockObject = new object();

    /// <summary>
    /// Writes the object to the file of the type.
    /// </summary>
    public static void Serialize(object obj, Type type)
    {
        string path = GetFilePath(type);
        XmlSerializer serializer = new XmlSerializer(type);
        XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
        ns.Add("", "");
        lock (lockObject)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            using (StreamWriter writer = new StreamWriter(path))
            {
                serializer.Serialize(writer, obj, ns);
            }
        }
    }

    /// <summary>
    /// Reads the object from the file of the type; null when the file does not exist yet.
    /// </summary>
    public static object Deserialize(Type type)
    {
        string path = GetFilePath(type);
        lock (lockObject)
        {
            if (!File.Exists(path)) return null;
            using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read))
            {
                return new XmlSerializer(type).Deserialize(stream);
            }
        }
    }

    private static string GetFilePath(Type type)
    {
        return AppSettings.MapPath(string.Format("{0}/{1}.xml", AppSettings.AppDataPath.TrimEnd('/'), type.Name));
    }
}
