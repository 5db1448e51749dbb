/*
 * Ordered list of TagPrefix entries (name, namespace, assembly) with lookups by name, namespace
 * and assembly. AddTagPrefix skips entries whose name already exists, and
 * IncorporateAdditionalTagPrefixes merges another collection through it. The list can be written
 * and read as XML, with one TagPrefix element per entry, or as binary ISerializable data keyed by
 * index.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Schema;
using System.Runtime.Serialization;
using System.Xml.Serialization;

[Serializable()]
public class TagPrefixCollection : IXmlSerializable, ISerializable
{
    List<TagPrefix> _tagPrefixes;

    public TagPrefixCollection()
    {
        _tagPrefixes = new List<TagPrefix>();
    }

    public TagPrefixCollection(SerializationInfo info, StreamingContext context)
    {
        _tagPrefixes = new List<TagPrefix>();
        // Keys mirror GetObjectData. With two prefixes the info holds TagPrefixCount 2, then
        // Name0, Namespace0, Assembly0, Name1, Namespace1 and Assembly1.
        int count = info.GetInt32("TagPrefixCount");
        for (int i = 0; i < count; i++)
        {
            string name = info.GetString(string.Format("Name{0}", i));
            string nameSpace = info.GetString(string.Format("Namespace{0}", i));
            string assembly = info.GetString(string.Format("Assembly{0}", i));
            _tagPrefixes.Add(new TagPrefix(name, nameSpace, assembly));
        }
    }

    public void AddTagPrefix(TagPrefix tfx)
    {
        // The duplicate check uses the case-sensitive comparison of GetTagPrefixByName, so "esri"
        // and "ESRI" are both kept.
        TagPrefix t = GetTagPrefixByName(tfx.Name);
        if (t == null)
        {
            _tagPrefixes.Add(tfx);
        }
    }

    public void RemoveTagPrefix(TagPrefix tfx)
    {
        // Removes the first entry that List.Remove finds equal; an absent entry is ignored.
        _tagPrefixes.Remove(tfx);
    }

    public TagPrefix GetTagPrefixByName(string name)
    {
        TagPrefix ret = null;
        foreach (TagPrefix tfx in _tagPrefixes)
        {
            // Culture-aware and case-sensitive, unlike the other lookups, which ignore case.
            if (string.Compare(tfx.Name, name) == 0)
            {
                ret = tfx;
                break;
            }
        }
        return ret;
    }

    public TagPrefix GetTagPrefixByNamespace(string nameSpace)
    {
        TagPrefix ret = null;
        foreach (TagPrefix tfx in _tagPrefixes)
        {
            if (string.Compare(tfx.Namespace, nameSpace, true) == 0)
            {
                ret = tfx;
                break;
            }
        }
        return ret;
    }

    public TagPrefix GetTagPrefixByNameAndNamespace(string name, string nameSpace)
    {
        TagPrefix ret = null;
        foreach (TagPrefix tfx in _tagPrefixes)
        {
            if (string.Compare(tfx.Name, name, true) == 0 &&
                string.Compare(tfx.Namespace, nameSpace, true) == 0)
            {
                ret = tfx;
                break;
            }
        }
        return ret;
    }

    public TagPrefix GetTagPrefixByNamespaceAndAssembly(string nameSpace, string assembly)
    {
        TagPrefix ret = null;
        foreach (TagPrefix tfx in _tagPrefixes)
        {
            // Only the simple assembly name before the first comma is compared, ignoring case, so
            // "MyControls, Culture=neutral" matches "MyControls". A null stored Assembly counts as
            // empty, while a null assembly argument throws.
            if (string.Compare(tfx.Namespace, nameSpace, true) == 0 &&
                string.Compare((tfx.Assembly ?? string.Empty).Split(',')[0].Trim(), assembly.Split(',')[0].Trim(), true) == 0)
            {
                ret = tfx;
                break;
            }
        }
        return ret;
    }

    /// <summary>
    /// Utility function to incorporate additional custom TagPrefixCollections
    /// into the main Map TagPrefixCollection. If a name for a custom tagprefix
    /// is a duplicate of one that exists in the main Map's TagPrefixCollection,
    /// the name will not be added to the Collection.
    /// </summary>
    /// <param name="coll">TagPrefixCollection to add to the main TagPrefixCollection</param>
    public void IncorporateAdditionalTagPrefixes(TagPrefixCollection coll)
    {
        if (coll != null)
        {
            foreach (TagPrefix tfx in coll.GetTagPrefixCollection())
            {
                // The incoming TagPrefix objects are added by reference, so both collections share
                // them.
                this.AddTagPrefix(tfx);
            }
        }
    }

    public List<TagPrefix> GetTagPrefixCollection()
    {
        // Returns the live internal list, so changes made by callers alter this collection
        // directly.
        return _tagPrefixes;
    }

    public XmlSchema GetSchema()
    {
        // Returns null, as IXmlSerializable implementations conventionally do.
        return null;
    }

    public void ReadXml(XmlReader reader)
    {
        // Any earlier entries are discarded before reading.
        _tagPrefixes = new List<TagPrefix>();
        // An empty element has no children; reading past it leaves the list empty.
        if (reader.IsEmptyElement)
        {
            reader.Read();
            return;
        }
        while (reader.Read())
        {
            // Reaching the parent's end element means every child has been read; it is consumed
            // before returning.
            if (reader.NodeType == XmlNodeType.EndElement)
            {
                reader.Read();
                return;
            }
            TagPrefix tp = new TagPrefix();
            // Each node reached is parsed by TagPrefix.ReadXml and appended in order.
            tp.ReadXml(reader);
            _tagPrefixes.Add(tp);
        }
    }

    public void WriteXml(XmlWriter writer)
    {
        if (_tagPrefixes != null)
        {
            foreach (TagPrefix tp in _tagPrefixes)
            {
                // The caller writes the wrapping element, so this method writes only one TagPrefix
                // element per entry.
                writer.WriteStartElement("TagPrefix");
                tp.WriteXml(writer);
                writer.WriteEndElement();
            }
        }
    }

    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        // A null list is stored as count 0, so deserialization gives an empty collection.
        int count = (_tagPrefixes == null) ? 0 : _tagPrefixes.Count;
        info.AddValue("TagPrefixCount", count);
        if (_tagPrefixes != null)
        {
            int i = 0;
            foreach (TagPrefix tp in _tagPrefixes)
            {
                info.AddValue(string.Format("Name{0}", i), tp.Name);
                info.AddValue(string.Format("Namespace{0}", i), tp.Namespace);
                info.AddValue(string.Format("Assembly{0}", i), tp.Assembly);
                i++;
            }
        }
    }
}
