/*
 * Node in a tree of settings with an ID, a label, a list of Property items and nested groups,
 * converting itself to and from JSON. ToJSON and FromJSON use the same keys (properties,
 * PropertyID, label and subproperties), so a group one writes can be read by the other, and both
 * recurse into subgroups. Both lists start null and are created by the Add methods on first use.
 */
using System;
using System.Collections.Generic;
using System.Text;


    public class PropertyGroup
    { 
        private string _propertyID;
        /// <summary>
        /// Null until AddProperty or the setter fills it; ToJSON writes an empty array for null.
        /// </summary>
        private List<Property> properties;
        private List<PropertyGroup> subProperties;
        string label;

        public PropertyGroup()
        { 
        }

        public PropertyGroup(string propertyId, string labelText)
        {
            this.label = labelText;
            this._propertyID = propertyId;
        }

        public string PropertyID
        {
            get { return _propertyID; }
            set { _propertyID = value; }
        }

        public List<Property> Properties
        {
            get { return properties; }
            set { properties = value; }
        }

        public List<PropertyGroup> SubProperties
        {
            get { return subProperties; }
            set { subProperties = value; }
        }

        public string Label
        {
            get { return label; }
            set { label = value; }
        }

        public void AddProperty(Property property)
        {
            // Creating the list here means callers need not set it up first.
            if (properties == null) properties = new List<Property>();
            properties.Add(property);
        }

        public void AddPropertyGroup(PropertyGroup propertyGroup)
        {
            if (subProperties == null) subProperties = new List<PropertyGroup>();
            subProperties.Add(propertyGroup);
        }

        public string ToJSON()
        {
            // Produces
            // {"properties":[...],"PropertyID":"...","label":"...","subproperties":[...]}, with
            // each property from GetAsJSON and each subgroup from a recursive ToJSON; a group with
            // ID a, label A and no lists gives
            // {"properties":[],"PropertyID":"a","label":"A","subproperties":[]}.
            StringBuilder sb = new StringBuilder("{\"properties\":[");
            int count;
            int i = 0;
            if (properties != null)
            {
                count = properties.Count;
                for (; i < count; i++)
                {
                    sb.Append(properties[i].GetAsJSON());
                    if (i != (count - 1)) sb.Append(",");
                }
            }
            sb.Append("]");
            // ID and label pass through Utility.MakeStringJavascriptSafe before being quoted.
            sb.AppendFormat(",\"PropertyID\":\"{0}\"", Utility.MakeStringJavascriptSafe(_propertyID));
            sb.AppendFormat(",\"label\":\"{0}\"", Utility.MakeStringJavascriptSafe(label));
            sb.Append(",\"subproperties\":[");

            if (subProperties != null)
            {
                count = subProperties.Count;
                for (i = 0; i < count; i++)
                {
                    sb.Append(subProperties[i].ToJSON());
                    if (i != (count - 1)) sb.Append(",");
                }
            }
            sb.Append("]}");

            return sb.ToString();
        }

        public void FromJSON(Dictionary<string, object> dict)
        {
            // A null dictionary leaves the group unchanged; read items are appended to any
            // existing lists.
            if (dict == null) return;
            if (dict.ContainsKey("properties"))
            {
                object[] props = dict["properties"] as object[];
                if (props != null)
                {
                    foreach (object item in props)
                    {

                        Dictionary<string, object> itemDict = item as  Dictionary<string, object>;
                        if (itemDict != null && itemDict.ContainsKey("Type"))
                        {
                            // Each entry names its own class in Type. Entries with no Type, a name
                            // Type.GetType cannot resolve, or a type not derived from Property are
                            // skipped.
                            string typeName = itemDict["Type"] as string;

                            Type type = Type.GetType(typeName);

                            if (type != null && typeof(Property).IsAssignableFrom(type))
                            {
                                // Creating the object by name from the type's assembly calls its
                                // public parameterless constructor, and GetFromJSONDictionary then
                                // fills it from the same dictionary.
                                Property prop = type.Assembly.CreateInstance(typeName) as Property;

                                if (prop != null)
                                {
                                    prop.GetFromJSONDictionary(itemDict);

                                    AddProperty(prop);
                                }
                            }
                        }
                    }
                }
            }
            if (dict.ContainsKey("PropertyID")) _propertyID = dict["PropertyID"] as string;
            if (dict.ContainsKey("label")) label = dict["label"] as string;
            if (dict.ContainsKey("subproperties"))
            {
                object[] subprops = dict["subproperties"] as object[];
                if (subprops != null) 
                {
                    foreach (object item in subprops)
                    {
                        PropertyGroup pg = new PropertyGroup();
                        // A non-dictionary entry becomes an empty group, because FromJSON returns
                        // at once on null and the group is still added.
                        pg.FromJSON(item as Dictionary<string, object>);
                        AddPropertyGroup(pg);
                    }
                }
            }
            
        }
    }
