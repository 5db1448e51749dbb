/*
 * Describes a tag prefix by name, namespace and assembly. The same three strings are written as
 * child elements by XML serialization and as named values by runtime serialization. Instances sort
 * by Name through CompareTo, and GetTagPrefixAsType joins the three parts into a type string.
 */
using System;
using System.Text;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using System.Xml;
using System.Runtime.Serialization;
using System.Xml.Schema;

[Serializable]
public class TagPrefix : IComparable, IXmlSerializable, ISerializable
{
    private string _name;

    public string Name
    {
        get { return _name; }
        set { _name = value; }
    }

    private string _namespace;

    public string Namespace
    {
        get { return _namespace; }
        set { _namespace = value; }
    }

    private string _assembly;

    public string Assembly
    {
        get { return _assembly; }
        set { _assembly = value; }
    }
    public TagPrefix()
    {

    }
    public TagPrefix( SerializationInfo info, StreamingContext context)
    {
        this.Name = info.GetString("Name");
        this.Namespace = info.GetString("Namespace");
        this.Assembly = info.GetString("Assembly");
    }
    public TagPrefix(string name, string tagNamespace, string assembly)
    {
        Name = name;
        Namespace = tagNamespace;
        Assembly = assembly;
    }

    public string GetTagPrefixAsType()
    {
        // For example, Namespace "A.B", Name "C" and Assembly "D" give "A.B.C,D".
        return string.Format("{0}.{1},{2}", Namespace, Name, Assembly);
    }

	public int CompareTo(object obj)
    {
        // Uses culture-sensitive string comparison on Name, and the argument is expected to be a
        // TagPrefix.
        return Name.CompareTo((obj as TagPrefix).Name);
    }

    #region IXmlSerializable Members

    public XmlSchema GetSchema()
    {
        return null;
    }

    public void ReadXml(XmlReader reader)
    {
        // Read moves past the wrapper start element toward the Name child. The three elements must
        // then appear in the same order that WriteXml writes them.
        reader.Read();
        Name = reader.ReadElementString("Name");
        Namespace = reader.ReadElementString("Namespace");
        Assembly = reader.ReadElementString("Assembly");
    }

    public void WriteXml(XmlWriter writer)
    {
        writer.WriteElementString("Name", Name);
        writer.WriteElementString("Namespace", Namespace);
        writer.WriteElementString("Assembly", Assembly);
    }

    #endregion

    #region ISerializable Members

    /// <summary>
    /// Uses the same keys that the deserializing constructor reads, so renaming one side breaks the
    /// round trip.
    /// </summary>
    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        info.AddValue("Name", this.Name);
        info.AddValue("Namespace", this.Namespace);
        info.AddValue("Assembly", this.Assembly);
    }

    #endregion
}
