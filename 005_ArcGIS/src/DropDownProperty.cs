using System;
using System.Collections.Generic;
using System.Web;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;
using System.Text;

public class DropDownProperty : Property
{
    private string[] dropDownOptions;
    /// <summary>
    /// The list of options for the combo box.
    /// </summary>
    public string[] DropDownOptions
    {
        get { return dropDownOptions; }
        set { dropDownOptions = value; }
    }

    private string selectedOption;
    /// <summary>
    /// The selected option in the dropdownlist.
    /// </summary>
    public string SelectedOption
    {
        get { return selectedOption; }
        set { selectedOption = value; }
    }

    private int _dropDownWidth = 0;
    /// <summary>
    /// The dropdown width.
    /// </summary>
    public int DropDownWidth
    {
        get { return _dropDownWidth; }
        set { _dropDownWidth = value; }
    }

    private int _selectedIndex;
    public int SelectedIndex
    {
        get { return _selectedIndex; }
        set { _selectedIndex = value; }
    }

    public DropDownProperty()
    { }

    public DropDownProperty(string propertyID,
        string labelText,
        string[] options,
        string selectedOpt,
        string helpText,
        string width,
        int selIndex
      )
        : base(propertyID, labelText, String.Empty, helpText)
    {
        dropDownOptions = options;
        this.SelectedOption = selectedOpt;
        if (dropDownOptions != null)
        {
            for (int count = 0; count < dropDownOptions.Length; count++)
            {
                if (dropDownOptions[count] == selectedOption)
                {
                    _selectedIndex = count;
                    break;
                }
            }
        }
        else if (selIndex > -1)
            _selectedIndex = selIndex;
        if (!string.IsNullOrEmpty(width))
        {
            int n = 0;
            int.TryParse(width, out n);
            this.DropDownWidth = n;
        }
    }

    /// <summary>
    /// Gets the additional values for the DropDownProperty in JSON format.
    /// </summary>
    protected override string GetAdditionalJSON()
    {
        StringBuilder sb = new StringBuilder();


        sb.Append("\"DropDownOptions\":[");
        int i = 0;
        if (this.DropDownOptions != null)
        {
            int total = this.DropDownOptions.Length;
            foreach (string s in this.DropDownOptions)
            {
                sb.Append(serializer.Serialize(s));
                if (i != total - 1)
                {
                    sb.Append(",");
                }
                i++;
            }
        }
        sb.AppendFormat("],\"selectedIndex\":{0},", _selectedIndex);
        sb.AppendFormat("\"DropDownWidth\":{0},", DropDownWidth);
        return sb.ToString();
    }

    /// <summary>
    /// Gets the value of the DropDownProperty in JSON format.
    /// </summary>
    protected override string GetValueAsJSON()
    {
        String jsonStr = serializer.Serialize(this.SelectedOption);
        return String.Format("\"Value\":{0}", jsonStr);
    }

    /// <summary>
    /// Given a JSON string deserialized to a <code>Dictionary</code>, this method attempts to extract 
    /// the specific member variables corresponding to the derived object from the dictionary.
    /// 
    /// This method is used when parsing a JSON string to retrieve member variables for one of the derived Property
    /// objects.
    /// </summary>
    /// <param name="dict">The dictionary with the member variables.</param>
    protected override void GetAdditionalFromJSONDictionary(Dictionary<string, object> dict)
    {
        if (dict == null) return;

        if (dict.ContainsKey("DropDownOptions"))
        {
            // if the contained object is a non-generic array,
            // then we need to copy it to a string array
            Object[] obj = dict["DropDownOptions"] as Object[];
            if (obj != null)
            {
                this.dropDownOptions = new string[obj.Length];
                Array.Copy(obj, dropDownOptions, obj.Length);
            }
        }

        if (dict.ContainsKey("DropDownWidth"))
            this._dropDownWidth = Convert.ToInt32(dict["DropDownWidth"]);

        if (dict.ContainsKey("selectedIndex"))
            this._selectedIndex = Convert.ToInt32(dict["selectedIndex"]);
    }

    /// <summary>
    /// Given a JSON string deserialized to a <code>Dictionary</code>, this method attempts to extract 
    /// the Value and store it in this object instance's Value member variable (Object type).
    /// 
    /// This method should be overridden by classes requiring more specific handling of the
    /// Value member variable.
    /// </summary>
    /// <param name="dict">The dictionary with the member variables.</param>
    protected override void GetValueFromJSONDictionary(Dictionary<string, object> dict)
    {
        base.GetValueFromJSONDictionary(dict);
        if (dict != null &&
           dict.ContainsKey("Value"))
        {
            // In the string dropdown the value of the property is a string
            this.SelectedOption = dict["Value"] as String;
        }
    }
}
