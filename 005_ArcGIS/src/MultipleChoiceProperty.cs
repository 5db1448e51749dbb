/*
 * Serializable Property that carries a selected index and a list of PropertyGroup choices, adding
 * both to its JSON output and reading them back from a parsed dictionary.
 */
using System;
using System.Collections.Generic;
using System.Text;


    [Serializable]
    public class MultipleChoiceProperty : Property
    { 
        /// <summary>
        /// Index into PropertyGroups; nothing here checks that it is within range.
        /// </summary>
        private int selectedIndex;

        private List<PropertyGroup> propertyGroups = new List<PropertyGroup>();

        public MultipleChoiceProperty()
        { 
        }

        public MultipleChoiceProperty(string propertyId, string labelText, string helpText, int selIndex)
        {
            this.PropertyID = propertyId;
            LabelText = labelText;
            HelpText = helpText;
            this.selectedIndex = selIndex;
        }

        public List<PropertyGroup> PropertyGroups
        {
            get { return propertyGroups; }
            set { propertyGroups = value; }
        }

        public int SelectedIndex
        {
            get { return selectedIndex; }
            set { selectedIndex = value; }
        }

        /// <summary>
        /// Writes the index, then each group's ToJSON separated by commas, then a trailing comma
        /// after the bracket; a null list gives empty brackets. For index 1 and two groups the
        /// result is "selectedIndex":1,"PropertyGroups":[{...},{...}], with the final comma.
        /// </summary>
        protected override string GetAdditionalJSON()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("\"selectedIndex\":{0}", this.selectedIndex.ToString());

            sb.Append(",\"PropertyGroups\":[");
            if (propertyGroups != null)
            {
                int count = propertyGroups.Count;
                for (int i = 0; i < count; i++)
                {
                    sb.Append(propertyGroups[i].ToJSON());
                    if (i != (count - 1)) sb.Append(",");
                }
            }
            sb.Append("],");            
            
            return sb.ToString();
        }

        protected override void GetAdditionalFromJSONDictionary(Dictionary<string, object> dict)
        {
            // Convert.ToInt32 accepts any numeric value the parser produced.
            if (dict.ContainsKey("selectedIndex")) selectedIndex = Convert.ToInt32(dict["selectedIndex"]);
            if (dict.ContainsKey("PropertyGroups"))
            {
                // Groups are appended to any already in the list, not swapped in; a value that is
                // not an object array is ignored.
                object[] propGroups = dict["PropertyGroups"] as object[];
                if (propGroups != null)
                {
                    foreach (object item in propGroups)
                    {
                        PropertyGroup pg = new PropertyGroup();
                        pg.FromJSON(item as Dictionary<string, object>);
                        propertyGroups.Add(pg);
                    }
                }
            }
        }
    }
