/*
 * Holds a list of ActionBase objects and saves or restores them in two ways. For XML, each item
 * becomes an "Action" element that records its type name, so ReadXml can create the right type
 * before the item reads its own content. For ISerializable, GetObjectData stores a count plus
 * entries keyed Action0, Action1 and so on, which the serialization constructor reads back in
 * order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Runtime.Serialization;


[Serializable]   
public class ActionList : List<ActionBase>, IXmlSerializable,ISerializable
{
    public ActionList():base()
    {
    }

    /// <summary>
    /// Rebuilds the list from the count and indexed entries written by GetObjectData, skipping
    /// entries that come back null.
    /// </summary>
    public ActionList(SerializationInfo info, StreamingContext context)
    {
        int count = info.GetInt32("ActionsCount");
        for (int i = 0; i < count; i++)
        {
            ActionBase action = (ActionBase)info.GetValue(string.Format("Action{0}", i), typeof(ActionBase));
            if (action != null)
                Add(action);
        }
    }


    #region IXmlSerializable Members

    public XmlSchema GetSchema()
    {
        return null;
    }

    public void ReadXml(XmlReader reader)
    {
        //Read ActionList information from single node in xml file
        if (!reader.IsEmptyElement)
        {
            reader.ReadStartElement("Actions");

            ActionBase action = null;
            while (reader.Name == "Action")
            {
                // WriteXml stores the assembly-qualified name, so types from other assemblies can
                // be resolved.
                Type type = Type.GetType(reader.GetAttribute("Type"));
                if (type != null && !typeof(ActionBase).IsAssignableFrom(type))
                    throw new XmlException(string.Format("Type '{0}' is not an action type.", type.FullName));
                action = (ActionBase)Activator.CreateInstance(type);
                action.ReadXml(reader);
                if (action != null)
                {
                    this.Add(action);
                }
                // Steps past the current Action element so the loop test sees the next sibling or
                // the closing Actions tag.
                reader.Read();

            }
        }
        // Consumes either the closing Actions tag or the empty element itself.
        reader.Read();

    }

    public void WriteXml(XmlWriter writer)
    {
        //Write information for ActionList to xml file as a single node
        if (writer != null)
        {
            writer.WriteStartElement("Actions");
            foreach(ActionBase action in this)
            {
                writer.WriteStartElement("Action");
                
                writer.WriteAttributeString("Type", action.GetType().AssemblyQualifiedName);
                action.WriteXml(writer);
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }
    }

    #endregion

    #region ISerializable Members

    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        int i = 0;
        info.AddValue("ActionsCount", this.Count);
        foreach (ActionBase action in this)
        {
            // Keys are zero-based, so three actions give Action0 to Action2 with ActionsCount 3.
            info.AddValue(string.Format("Action{0}", i), action);
            i++;
        }
    }

    #endregion
}
