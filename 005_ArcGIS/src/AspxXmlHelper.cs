/*
 * Converts an .aspx page to and from an XML document of its form section, and moves values between
 * XML elements and live web control objects. ConvertAspxFileToValidXml reads the page and cuts out
 * the text from the first <form through the last </form>. It scrubs that text and wraps it in an
 * html root that declares the XHTML namespace and one xmlns prefix per registered tag prefix.
 * MergeXmlToAspxFile reverses this by de-scrubbing the root's inner text and splicing it between
 * the page's text before and after the form. CreateInstanceOfWebControl records which properties
 * it sets in a ControlPropertiesCollection, and SerializeWebControlToXml can use those records to
 * write only those properties back; the remaining methods wrap or unwrap nodes in marker elements
 * that IsManagerSpecialNode recognises.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Xml;

public abstract class AspxXmlHelper
{
    /// <summary>
    /// Serves as the root's default namespace and as the namespace of the wrapper elements, so
    /// wrappers created here match elements parsed from the generated XML.
    /// </summary>
    public static string DefaultNamespace = "http://www.w3.org/1999/xhtml";

    public static string ConvertAspxFileToValidXml(string filePath, TagPrefixCollection webConfigPrefixes)
    {
        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(filePath);
        // The slice keeps the form tags themselves, and the tags are found ignoring case. If
        // either tag is missing, the result is empty text.
        string webTextContainedWithinFormTags = AspxXmlHelper.GetWebFormOfAspxFileContents(aspxFileContents);


        //Scrub the aspx text so that we can actually get the contents to validate as proper XML
        webTextContainedWithinFormTags = AspxFileScrubber.ScrubWebFormText(webTextContainedWithinFormTags);

        // Prefixes registered in the page are combined with those passed in, so control prefixes
        // used in the form can be declared on the root; an undeclared prefix would stop the XML
        // from parsing.
        TagPrefixCollection aspxPrefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspxFileContents);
        aspxPrefixes.IncorporateAdditionalTagPrefixes(webConfigPrefixes);

        // The root is named html, has no extra attributes and is preceded by a DOCTYPE line, so
        // this call needs a current HTTP request for the path mapping.
        return AspxXmlHelper.GetValidXmlStringForWebFormText(webTextContainedWithinFormTags, aspxPrefixes, "html", null, true);
    }

    /// <summary>
    /// Reads the whole file with StreamReader's default decoding, which is UTF-8 unless a byte
    /// order mark says otherwise. A missing file raises FileNotFoundException before any open.
    /// </summary>
    public static string GetAspxFileContents(string filePath)
    {
        if (!File.Exists(filePath))
        {
            throw new FileNotFoundException("File " + filePath + " not found.");
        }

        TextReader reader = new StreamReader(filePath);
        string aspxFileContents = reader.ReadToEnd();
        reader.Close();
        reader.Dispose();
        return (aspxFileContents);
    }

    /// <summary>
    /// Only an existing file is overwritten; a missing path throws rather than creating the file.
    /// Append is false, so the old text is replaced, and the text is written as UTF-8 with a byte
    /// order mark.
    /// </summary>
    public static void SaveAspxFileContents(string filePath, string fileContents)
    {
        if (!File.Exists(filePath))
        {
            throw new FileNotFoundException("File " + filePath + " not found.");
        }

        TextWriter writer = new StreamWriter(filePath, false, System.Text.Encoding.UTF8);
        writer.Write(fileContents);
        writer.Flush();
        writer.Close();
        writer.Dispose();
    }

    /// <summary>
    /// Expects XML with an html root, as produced by ConvertAspxFileToValidXml. Its inner text
    /// replaces everything from the first &lt;form to the end of the last &lt;/form&gt; in the
    /// page, so the form tags must be inside the XML text.
    /// </summary>
    public static void MergeXmlToAspxFile(string filePath, string xmlContent)
    {
        string webTextContainedWithinFormTags = AspxXmlHelper.GetWebFormTextFromXmlString(xmlContent);
        webTextContainedWithinFormTags = AspxFileScrubber.DeScrubWebFormText(webTextContainedWithinFormTags);


        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(filePath);

        int indexOF = aspxFileContents.IndexOf("<form");
        // A page without <form is left untouched and nothing is saved.
        if (indexOF == -1) return;

        string preFormTags = aspxFileContents.Substring(0, indexOF);


        indexOF = aspxFileContents.LastIndexOf("</form>");
        // Skips the 7 characters of </form>, so the page's closing tag is replaced by the one
        // carried in the XML text.
        string postFormTags = aspxFileContents.Substring(indexOF + 7);


        StringBuilder builder = new StringBuilder();
        builder.Append(preFormTags);
        builder.Append(webTextContainedWithinFormTags);
        builder.Append(postFormTags);

        AspxXmlHelper.SaveAspxFileContents(filePath, builder.ToString());
    }

    /// <summary>
    /// Builds the document by plain string concatenation, so attribute values and the form text go
    /// in unescaped and must already be valid XML text. With root html and prefix asp mapped to
    /// System.Web.UI.WebControls, the result is &lt;html xmlns="…xhtml"
    /// xmlns:asp="System.Web.UI.WebControls" &gt;, then the form text, then &lt;/html&gt;, with
    /// extra spaces between attributes.
    /// </summary>
    public static string GetValidXmlStringForWebFormText(string webFormText, TagPrefixCollection tagPrefixes, string documentElementName, NameValueCollection docElementAttribs, bool includeDocType)
    {
        StringBuilder builder = new StringBuilder("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\r\n");
        if(includeDocType)
        {
            // MapPath turns the app-relative DTD path into a physical path, so HttpContext.Current
            // must be set. The DOCTYPE names the root element and uses that path as its SYSTEM id.
            string dtdPath = System.Web.HttpContext.Current.Server.MapPath("~/App_Data/DTD/ApplicationBuilder.dtd");
            builder.AppendFormat("<!DOCTYPE {0} SYSTEM \"{1}\">", documentElementName, dtdPath);  
        }

        string strDocElement = string.Format("<{0} xmlns=\"{1}\"  ", documentElementName, AspxXmlHelper.DefaultNamespace);
        builder.Append(strDocElement);
        if (docElementAttribs != null)
        {
            string key, value;
            foreach (string keyStr in docElementAttribs.Keys)
            {
                key = keyStr;
                value = docElementAttribs[keyStr];
                builder.Append(string.Format(" {0}=\"{1}\" ", key, value));
            }
        }

        // Each prefix becomes an xmlns:prefix declaration, so a prefixed element such as
        // asp:Button parses into that namespace.
        if (tagPrefixes != null)
        {
            foreach (TagPrefix tagPrefix in tagPrefixes.GetTagPrefixCollection())
            {
                builder.Append(string.Format(" xmlns:{0}=\"{1}\" ", tagPrefix.Name, tagPrefix.Namespace));
            }
        }

        builder.Append(" >");
        builder.Append(webFormText);
        builder.Append(string.Format("</{0}>", documentElementName));

        return (builder.ToString());
    }

    /// <summary>
    /// Returns what lies between the end of the first &lt;html start tag and the last
    /// &lt;/html&gt;; anything before the root, such as the XML declaration and DOCTYPE, is
    /// dropped. For &lt;html a="1"&gt;X&lt;/html&gt;, the first &gt; at or after index 4 is at 11,
    /// so the slice starts at 12, ends at 13 and gives X.
    /// </summary>
    public static string GetWebFormTextFromXmlString(string xmlString)
    {
        int indexOf = xmlString.IndexOf("<html");
        indexOf = xmlString.IndexOf(">", indexOf + 4);

        int lastIndexOf = xmlString.LastIndexOf("</html>");

        indexOf++;
        int lengthOfString = lastIndexOf - indexOf;
        return (xmlString.Substring(indexOf, lengthOfString));
    }

    public static string GetWebFormOfAspxFileContents(string fileContents)
    {
        int indexOf = fileContents.IndexOf("<form", StringComparison.InvariantCultureIgnoreCase);
        if (indexOf == -1) return string.Empty;

        int lastIndexOf = fileContents.LastIndexOf("</form>", StringComparison.InvariantCultureIgnoreCase);
        if (lastIndexOf == -1) return string.Empty;

        // The +7 keeps the closing tag in the slice. For <form>a</form>, indexOf is 0 and
        // lastIndexOf is 7, so the length is 14 and the whole string is returned.
        int lengthOfString = lastIndexOf - indexOf + 7;

        return (fileContents.Substring(indexOf, lengthOfString));
    }

    /// <summary>
    /// Registers each xmlns:prefix declaration on the root element under its prefix, so XPath
    /// queries can use the same prefixes. The default xmlns attribute has an empty Prefix and is
    /// not added, so unprefixed XHTML elements cannot be matched by a prefix from this manager.
    /// </summary>
    public static XmlNamespaceManager CreateNsMgr(XmlDocument doc)
    {
        XmlNamespaceManager nsMgr = new XmlNamespaceManager(doc.NameTable);
        foreach (XmlAttribute attrib in doc.DocumentElement.Attributes)
            if (attrib.Prefix == "xmlns")
                nsMgr.AddNamespace(attrib.LocalName, attrib.Value);
        return nsMgr;
    }

    /// <summary>
    /// Resolves the element to a type name from its prefix: a prefix mapped to namespace N and
    /// assembly A, on element Map, gives N.Map,A, while an unregistered prefix uses the bare local
    /// name. The control is created through its parameterless constructor, and then each attribute
    /// whose name matches a public property is converted and assigned.
    /// </summary>
    public static object CreateInstanceOfWebControl(XmlNode node, int controlInstance, TagPrefixCollection tagPrefixes, ControlPropertiesCollection SetProperties)
    {
        TagPrefix tagPrefix = tagPrefixes.GetTagPrefixByName(node.Prefix);

        string controlNamespace = string.Empty;
        if (tagPrefix != null)
        {
            controlNamespace = tagPrefix.Namespace + "." + node.LocalName + "," + tagPrefix.Assembly;
        }
        else
            controlNamespace = node.LocalName;


        Type type = Type.GetType(controlNamespace);
        // A type that cannot be resolved is written to the event log with the type name and then
        // thrown as IncompatibleADFVersionException.
        if (type == null)
        {
            string message = "Incompatible version of ADF being used in template/web application directory.";
            System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", message + "\r\n" + controlNamespace);
            throw new IncompatibleADFVersionException(message);
        }

        object obj = type.Assembly.CreateInstance(type.FullName);
        if (obj != null)
        {

            foreach (XmlAttribute attrib in node.Attributes)
            {
                string attribName = attrib.Name;
                string attribValue = attrib.Value;

                // The pattern is a verbatim string, so only the literal four characters backslash
                // r backslash n are stripped, not real line breaks.
                if (attribValue.Contains(@"\r\n"))
                {
                    attribValue = attribValue.Replace(@"\r\n", string.Empty);
                }

                // GetProperty matches names case-sensitively. Attributes without a matching public
                // property are ignored.
                PropertyInfo propInfo = obj.GetType().GetProperty(attribName);
                if (propInfo != null)
                {
                    // A failed conversion or setter is swallowed. That property keeps its default,
                    // is not recorded, and the loop moves to the next attribute.
                    try
                    {
                        // Conversion order is: string as is, enum by name, a type with a static
                        // Parse(string), then a TypeConverter. True for a bool goes through
                        // bool.Parse, and Red for an enum Color goes through Enum.Parse, which is
                        // case-sensitive.
                        bool setProperty = false;
                        if (propInfo.PropertyType.Equals(typeof(string)))
                        {
                            propInfo.SetValue(obj, attribValue, null);
                            setProperty = true;
                        }
                        else if (propInfo.PropertyType.IsEnum)
                        {
                            object valAsEnum = Enum.Parse(propInfo.PropertyType, attribValue);
                            propInfo.SetValue(obj, valAsEnum, null);
                            setProperty = true;
                        }
                        else
                        {
                            MethodInfo method = propInfo.PropertyType.GetMethod("Parse", BindingFlags.Public | BindingFlags.Static, null, new Type[] { typeof(string) }, null);
                            if (method != null)
                            {
                                object attribValObj = method.Invoke(null, new object[] { attribValue });
                                propInfo.SetValue(obj, attribValObj, null);
                                setProperty = true;
                            }
                            else
                            {
                                object[] objs = propInfo.GetCustomAttributes(typeof(TypeConverterAttribute), true); //Check if Property has a typeconverter
                                // A TypeConverterAttribute on the property wins over one on the
                                // property's type. Only the first attribute found is used.
                                if (objs == null || objs.Length == 0) //Check if property type has a typeconverter
                                    objs = propInfo.PropertyType.GetCustomAttributes(typeof(TypeConverterAttribute), true);


                                if (objs != null && objs.Length > 0) //use the typeconverter to read the value
                                {
                                    TypeConverterAttribute attrib2 = (TypeConverterAttribute)objs[0];
                                    string converterName = attrib2.ConverterTypeName;
                                    // The converter is loaded from the attribute's type name and
                                    // built through its parameterless constructor. The text is
                                    // read in invariant culture, so 1.5 must use a dot whatever
                                    // the server culture.
                                    Type converterType = Type.GetType(converterName);
                                    TypeConverter converter = (TypeConverter)converterType.Assembly.CreateInstance(converterType.FullName);
                                    object attribValObj = converter.ConvertFromInvariantString(attribValue);
                                    propInfo.SetValue(obj, attribValObj, null);
                                    setProperty = true;
                                }
                            }
                        }
                        // Only successful assignments for an instance number of 0 or above are
                        // recorded, keyed by control type, instance and attribute name. These
                        // records later decide which properties SerializeWebControlToXml may write
                        // back.
                        if (setProperty && controlInstance > -1 && SetProperties != null) //Keep track of which properties have been set
                        {
                            SetProperties.AddADFWebControlProperty(type, controlInstance, attribName);
                        }
                    }
                    catch
                    {
                    }
                }
            }
        }
        return (obj);
    }

    /// <summary>
    /// Writes a control's properties back as attributes on node, the reverse of
    /// CreateInstanceOfWebControl. Each public property is read, filtered by
    /// CanPropertyBeSerialized and converted to text, and a failure for one property only skips
    /// that property.
    /// </summary>
    public static void SerializeWebControlToXml(XmlDocument xDoc, XmlNode node, object obj, int controlInstance, bool SerializeAllProperties, ControlPropertiesCollection setProperties)
    {
        // A null object or node returns without doing anything.
        if (obj == null || node == null) return;

        Type type = obj.GetType();
        PropertyInfo[] props = type.GetProperties();
        for (int i = 0; i < props.Length; i++)
        {
            PropertyInfo propInfo = props[i];
            Type propertyType = propInfo.PropertyType;

            string attriName = propInfo.Name;
            string attribValue = null;
            object tmpObj = null;
            try
            {
                // A write-only property leaves tmpObj null and is skipped. A getter that throws is
                // swallowed by the catch below.
                if (propInfo.CanRead) tmpObj = propInfo.GetValue(obj, null);

                if (tmpObj != null && CanPropertyBeSerialized(propInfo, propertyType, type, controlInstance, attriName, SerializeAllProperties, setProperties))
                {
                    if (propInfo.PropertyType.Equals(typeof(string)))
                    {
                        attribValue = tmpObj as string;
                    }
                    else if (propInfo.PropertyType.IsEnum || propInfo.PropertyType.IsPrimitive)
                    {
                        // Enums give their name. Primitives use Convert.ToString, which formats
                        // numbers such as double in the current culture, unlike the invariant
                        // TypeConverter path.
                        attribValue = Convert.ToString(tmpObj);
                    }
                    else
                    {
                        // For a type with Parse, the value is turned into text, parsed back and
                        // turned into text again, so the written text is whatever that round trip
                        // yields.
                        MethodInfo method = propInfo.PropertyType.GetMethod("Parse", BindingFlags.Public | BindingFlags.Static, null, new Type[] { typeof(string) }, null);
                        if (method != null)
                        {
                            object attribValObj   = method.Invoke(null, new object[] { Convert.ToString(tmpObj) });
                            attribValue           = Convert.ToString(attribValObj);
                        }
                        else
                        {
                            // The converter is found the same way as when reading, and the value
                            // is written in invariant culture.
                            object[] objs = propInfo.GetCustomAttributes(typeof(TypeConverterAttribute), true); //Check if Property has a typeconverter
                            if (objs == null || objs.Length == 0) //Check if property type has a typeconverter
                                objs = propInfo.PropertyType.GetCustomAttributes(typeof(TypeConverterAttribute), true);


                            if (objs != null && objs.Length > 0) //use the typeconverter to read the value
                            {
                                TypeConverterAttribute attrib = (TypeConverterAttribute)objs[0];
                                string converterName = attrib.ConverterTypeName;
                                Type converterType = Type.GetType(converterName);
                                TypeConverter converter = (TypeConverter)converterType.Assembly.CreateInstance(converterType.FullName);
                                attribValue = converter.ConvertToInvariantString(tmpObj);
                            }
                        }
                    }
                }
            }
            catch
            {
            }

            if (attribValue != null)
            {
                PersistenceMode persistence = GetPersistenceOfProperty(propInfo);
                // Properties persisted as inner content are not written even when converted. Text
                // is the exception and always becomes an attribute.
                if (persistence == PersistenceMode.Attribute || attriName.Equals("Text")) //We don't have to handle ineer text right now, get it out of here
                {
                    // The attribute is created without a namespace, and SetNamedItem replaces an
                    // existing attribute of the same name.
                    XmlNode attNode = xDoc.CreateNode(XmlNodeType.Attribute, attriName, null);
                    attNode.Value = attribValue;
                    node.Attributes.SetNamedItem(attNode);
                }
            }
        }
    }

    /// <summary>
    /// Every condition must hold: a setter, a property type that is public and serializable,
    /// Browsable not false, designer visibility Visible, and, unless SerializeAllProperties is set,
    /// a record that the property was set. A read-only property such as ClientID fails at CanWrite.
    /// </summary>
    private static bool CanPropertyBeSerialized(PropertyInfo pi, Type propertyType, Type objectType, int controlCtr, string propertyName, bool SerializeAllProperties, ControlPropertiesCollection setProperties)
    {
        bool canWrite = pi.CanWrite;
        bool isTypePublic = propertyType.IsPublic;
        bool isSerializable = propertyType.IsSerializable;
        return canWrite && isTypePublic && isSerializable && IsPropertyBrowsable(pi) && IsProperty_DesignerSerializable(pi) && CanPropertyBeSerialzedByManager(SerializeAllProperties, objectType , controlCtr, propertyName, setProperties);
    }

    /// <summary>
    /// When SerializeAllProperties is false, setProperties must be non-null. Only properties
    /// recorded for this control type and instance number pass.
    /// </summary>
    private static bool CanPropertyBeSerialzedByManager(bool SerializeAllProperties, Type _type, int controlCtr, string propertyName, ControlPropertiesCollection setProperties)
    {
        if (SerializeAllProperties) return true;

        return setProperties.HasADFWebControlPropertyBeenSet(_type, controlCtr, propertyName);
    }

    /// <summary>
    /// Hidden and Content visibility both exclude the property. The property's own attribute wins
    /// over one on its type, and having no attribute counts as visible.
    /// </summary>
    private static bool IsProperty_DesignerSerializable(PropertyInfo pi)
    {
        object[] objs = pi.GetCustomAttributes(typeof(DesignerSerializationVisibilityAttribute), true); //Check if Property has an attribute
        if (objs == null || objs.Length == 0) //Check if property type has an attribute
            objs = pi.PropertyType.GetCustomAttributes(typeof(DesignerSerializationVisibilityAttribute), true);

        if (objs != null && objs.Length > 0) //read the attribute
        {
            DesignerSerializationVisibilityAttribute attrib = (DesignerSerializationVisibilityAttribute)objs[0];
            if (attrib.Visibility == DesignerSerializationVisibility.Hidden || attrib.Visibility == DesignerSerializationVisibility.Content)
                return false;
        }
        return true;
    }

    /// <summary>
    /// Returns Attribute when neither the property nor its type has a PersistenceModeAttribute, and
    /// the property's attribute wins over its type's.
    /// </summary>
    private static PersistenceMode GetPersistenceOfProperty(PropertyInfo pi)
    {
        object[] objs = pi.GetCustomAttributes(typeof(PersistenceModeAttribute), true); //Check if Property has an attribute
        if (objs == null || objs.Length == 0) //Check if property type has an attribute
            objs = pi.PropertyType.GetCustomAttributes(typeof(PersistenceModeAttribute), true);

        if (objs != null && objs.Length > 0) //read the attribute
        {
            PersistenceModeAttribute attrib = (PersistenceModeAttribute)objs[0];
            return attrib.Mode;
        }
        return PersistenceMode.Attribute;
    }

    /// <summary>
    /// Uses the Browsable flag from the property, else from its type, else true.
    /// </summary>
    private static bool IsPropertyBrowsable(PropertyInfo pi)
    {
        object[] objs = pi.GetCustomAttributes(typeof(BrowsableAttribute), true); //Check if Property has an attribute
        if (objs == null || objs.Length == 0) //Check if property type has an attribute
            objs = pi.PropertyType.GetCustomAttributes(typeof(BrowsableAttribute), true);

        if (objs != null && objs.Length > 0) //read the attribute
        {
            BrowsableAttribute attrib = (BrowsableAttribute)objs[0];
            return attrib.Browsable;
        }
        return true;
    }

    public static void SetXmlAttribute(XmlDocument xDoc, XmlNode node, string attributeName, string attributeValue, string namespaceURI)
    {
        XmlNode attNode = xDoc.CreateNode(XmlNodeType.Attribute, attributeName, null);
        attNode.Value = attributeValue;
        // Replaces any existing attribute of the same name on node.
        node.Attributes.SetNamedItem(attNode);
    }

    /// <summary>
    /// Moves node into a new wrapper element at its old position. The next sibling is saved before
    /// removal so that InsertBefore puts the wrapper back in the same place; a null sibling appends
    /// it at the end. A node with no parent, or already inside such a wrapper, is left as it is, so
    /// a second call does not nest wrappers.
    /// </summary>
    public static void InsertSimpleXmlCommentAroundNode(XmlDocument xDoc, XmlNode node)
    {
        XmlNode comment = xDoc.CreateNode(XmlNodeType.Element, "esriXmlComment", AspxXmlHelper.DefaultNamespace);

        XmlNode parenNode = node.ParentNode;
        if (parenNode != null && !parenNode.LocalName.Equals("esriXmlComment"))
        {
            XmlNode nextSibiling = node.NextSibling;
            XmlNode removedNode = parenNode.RemoveChild(node);
            XmlNode appendedNode = parenNode.InsertBefore(comment, nextSibiling);
            appendedNode.AppendChild(removedNode);
        }
    }

    /// <summary>
    /// Undoes the wrap by putting the node in place of its wrapper in the grandparent, so it keeps
    /// its position. The wrapper name is matched ignoring case, and any other children of the
    /// wrapper are removed along with it.
    /// </summary>
    public static void RemoveSimpleXmlCommentAroundNode(XmlDocument xDoc, XmlNode node)
    {
        XmlNode parent = node.ParentNode;
        if (parent != null && string.Compare(parent.Name, "esriXmlComment", true) == 0)
        {
            XmlNode grandParent = parent.ParentNode;
            if (grandParent != null)
            {
                XmlNode removedNode = parent.RemoveChild(node);
                grandParent.ReplaceChild(removedNode, parent);
            }
        }
    }

    /// <summary>
    /// Builds a two-level wrapper, an outer element holding an inner one, and moves node into the
    /// inner element at node's old position. A node already inside an inner wrapper is not wrapped
    /// again.
    /// </summary>
    public static void InsertCommentNodeAroundNode(XmlDocument xDoc, XmlNode node)
    {
        XmlNode comment = xDoc.CreateNode(XmlNodeType.Element, "esriComment", AspxXmlHelper.DefaultNamespace);
        XmlNode mapCommentElmnent = xDoc.CreateNode(XmlNodeType.Element, "esriMapElementComment", AspxXmlHelper.DefaultNamespace);
        comment.AppendChild(mapCommentElmnent);

        XmlNode parenNode = node.ParentNode;
        if (parenNode != null && !parenNode.LocalName.Equals("esriMapElementComment"))
        {
            XmlNode nextSibiling = node.NextSibling;
            XmlNode removedNode = parenNode.RemoveChild(node);
            XmlNode appendedNode = parenNode.InsertBefore(comment, nextSibiling);
            mapCommentElmnent.AppendChild(removedNode);
        }
    }

    /// <summary>
    /// Unwraps only when both wrapper levels are present with matching names, ignoring case. The
    /// node then replaces the outer element in its parent, so both levels disappear at once.
    /// </summary>
    public static void RemoveCommentNodeAroundNode(XmlDocument xDoc, XmlNode node)
    {
        XmlNode parent = node.ParentNode;
        if (parent != null && string.Compare(parent.Name, "esriMapElementComment", true) == 0)
        {
            XmlNode grandParent = parent.ParentNode;
            if (grandParent != null && string.Compare(grandParent.Name, "esriComment", true) == 0)
            {
                XmlNode grand_grandParent = grandParent.ParentNode;
                if (grand_grandParent != null)
                {
                    XmlNode removedNode = parent.RemoveChild(node);
                    grand_grandParent.ReplaceChild(removedNode, grandParent);
                }
            }
        }
    }

    /// <summary>
    /// Appends a text node holding CRLF as node's last child, so the written XML gets a line break
    /// there.
    /// </summary>
    public static void AppendNewLineFormattingNode(XmlDocument xDoc, XmlNode node)
    {
        XmlNode newlineNode = xDoc.CreateNode(XmlNodeType.Text, string.Empty, string.Empty);
        newlineNode.Value = "\r\n";
        node.AppendChild(newlineNode);
    }

    /// <summary>
    /// Recognises the wrapper and expression elements by local name only, ignoring namespace; null
    /// gives false.
    /// </summary>
    public static bool IsManagerSpecialNode(XmlNode node)
    {
        if (node == null) return false;
        return (node.LocalName.Equals("esriComment") || node.LocalName.Equals("esriMapElementComment") || node.LocalName.Equals("esriXmlComment") || node.LocalName.Equals("esriExpression") || node.LocalName.Equals("esriDataEvalExpression") || node.LocalName.Equals("esriDataBindindExpression"));
    }


}
