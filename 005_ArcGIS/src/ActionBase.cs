/*
 * Represents an executable action that carries an ActionType and can be saved through either XML
 * serialization or runtime serialization. Both paths store only the ActionType, under the name
 * "ActionType", so a subclass that overrides ReadXml, WriteXml or GetObjectData must call the base
 * method to keep that value.
 */
using System;
using System.Xml.Serialization;
using System.Xml;
using System.Runtime.Serialization;
using System.Xml.Schema;

[Serializable()]
public abstract class ActionBase : IXmlSerializable, ISerializable
{
    /// <summary>
    /// ActionType is parsed with Enum.Parse, so it is an enum, and new gives its zero value until a
    /// reader or subclass assigns one.
    /// </summary>
    protected ActionType _actionType = new ActionType();

    public ActionType ActionType
    {
        get { return _actionType; }
    }

    public abstract bool Execute(string websitePath, out string  message);

    #region IXmlSerializable Members

    public ActionBase()
    {

    }
    public ActionBase(SerializationInfo info, StreamingContext context)
    {
        this._actionType = (ActionType)info.GetValue("ActionType", typeof(ActionType));
    }
    public XmlSchema GetSchema()
    {
        return null;
    }

    public virtual void ReadXml(XmlReader reader)
    {
        // The attribute text must be an ActionType member name: a missing attribute or an unknown
        // name makes Enum.Parse throw.
        this._actionType = (ActionType)Enum.Parse(typeof(ActionType), reader.GetAttribute("ActionType"));
        
    }

    public virtual void WriteXml(XmlWriter writer)
    {
        writer.WriteAttributeString("ActionType", this._actionType.ToString());
        
    }

    #endregion

    #region ISerializable Members

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        info.AddValue("ActionType", this._actionType);
    }

    #endregion
}
