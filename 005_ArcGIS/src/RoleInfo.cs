/*
 * Holds the default role provider's settings and converts them between a JSON object or its
 * dictionary, the system.web/roleManager section of a loaded web configuration, and JSON text from
 * ToJSON. The dictionary path reads the same keys that ToJSON writes. A configuration lookup that
 * fails leaves the field defaults in place.
 */
using System;
using System.Configuration;
using System.Collections.Generic;
using System.Linq;
using System.Web.Configuration;
using System.Text;
using System.Web.Script.Serialization;
using System.Web.Security;
using System.Web.UI;
using System.Web;
using System.Web.SessionState;

[Serializable]
public class RoleInfo
{
    /// <summary>
    /// Unlike the membership settings, SQL is assumed by default. Built-in roles are added by
    /// default.
    /// </summary>
    string _name = "";
    bool _isenabled = true;
    bool _issql = true;
    bool _addBuiltInRoles = true;
    bool _useExisting = true;
    ConnectionStringInfo _sqlInfo = null;

    /// <summary>
    /// Default constructor which will create RoleInfo with default settings
    /// </summary>
    public RoleInfo()
    {
    }

    /// <summary>
    /// Construct from JSON string
    /// </summary>
    public RoleInfo(String json)
    {
        // If the text is valid JSON but not an object, the cast gives null and GetFromDictionary
        // then throws.
        JavaScriptSerializer ser = new JavaScriptSerializer();
        Dictionary<string, object> dict = ser.DeserializeObject(json) as Dictionary<string, object>;
        GetFromDictionary(dict);
    }

    /// <summary>
    /// Construct from dictionary
    /// </summary>
    public RoleInfo(Dictionary<string, object> dict)
    {
        GetFromDictionary(dict);
    }

    /// <summary>
    /// Fills the properties from provided dictionary object
    /// </summary>
    private void GetFromDictionary(Dictionary<string, object> dict)
    {
        // Five keys are required, including AddBuiltInRoles, and a missing one throws
        // KeyNotFoundException.
        Name = dict["Name"] as string;
        IsEnabled = Convert.ToBoolean(dict["IsEnabled"]);
        IsSql = Convert.ToBoolean(dict["IsSql"]);
        UseExistingCatalog = Convert.ToBoolean(dict["UseExistingCatalog"]);
        AddBuiltInRoles = Convert.ToBoolean(dict["AddBuiltInRoles"]);

        // The connection information is optional. When present, its name is always overwritten
        // with AgsRoleStore.
        if (dict.ContainsKey("ConnectionStringInfo"))
        {
            this.ConnectionStringInfo = new ConnectionStringInfo(dict["ConnectionStringInfo"] as Dictionary<string, object>);
            this.ConnectionStringInfo.Name = "AgsRoleStore";
        }
    }

    /// <summary>
    /// Construct from Web Configuration
    /// </summary>
    public RoleInfo(Configuration config)
    {
        // Each early return below leaves the remaining properties at their defaults.
        if (config == null)
            return;

        ConfigurationSection section = config.GetSection("system.web/roleManager");
        RoleManagerSection roles = section as System.Web.Configuration.RoleManagerSection;
        if (roles == null)
            return;

        // The provider is looked up before Name is assigned. If the default provider is not in the
        // collection, Name stays empty.
        ProviderSettings settings = roles.Providers[roles.DefaultProvider];
        if (settings == null)
            return;

        Name = roles.DefaultProvider;
        // Unlike the membership settings, the enabled flag is read from the roleManager section.
        IsEnabled = roles.Enabled;
        // The comparison ignores case, so any casing of AspNetSqlRoleProvider counts as SQL.
        IsSql = string.Compare(Name, "AspNetSqlRoleProvider", true) == 0;

        ConnectionStringInfo = new ConnectionStringInfo();

        string connectionStringName = settings.Parameters["connectionStringName"] != null ? settings.Parameters["connectionStringName"].ToString() : "";
        // The named connection string is used only for the SQL provider, and the lookup gives null
        // if no entry has that name. Any other provider gets an empty settings object.
        if (!string.IsNullOrEmpty(connectionStringName) && IsSql)
        {
            this.ConnectionStringInfo.ConnectionStringSettings = config.ConnectionStrings.ConnectionStrings[connectionStringName];
        }
        else
        {
            this.ConnectionStringInfo.ConnectionStringSettings = new ConnectionStringSettings();
        }

    }

    public string ToJSON()
    {
        JavaScriptSerializer ser = new JavaScriptSerializer();

        StringBuilder sb = new StringBuilder();
        sb.Append("{");

        string jsonText = ser.Serialize(Name);
        sb.AppendFormat("\"Name\":{0},", jsonText);

        jsonText = ser.Serialize(IsEnabled);
        sb.AppendFormat("\"IsEnabled\":{0},", jsonText);

        jsonText = ser.Serialize(IsSql);
        sb.AppendFormat("\"IsSql\":{0},", jsonText);

        jsonText = ser.Serialize(UseExistingCatalog);
        sb.AppendFormat("\"UseExistingCatalog\":{0},", jsonText);

        jsonText = ser.Serialize(AddBuiltInRoles);
        sb.AppendFormat("\"AddBuiltInRoles\":{0},", jsonText);

        // The trailing comma after AddBuiltInRoles either comes before ConnectionStringInfo or is
        // removed. For example, with no connection information the output ends
        // {…,"AddBuiltInRoles":true}.
        if (_sqlInfo != null)
        {
            jsonText = ser.Serialize(ConnectionStringInfo);
            sb.AppendFormat("\"ConnectionStringInfo\":{0}", jsonText);
        }
        else
        {
            sb.Remove(sb.Length - 1, 1);
        }



        sb.Append("}");

        return sb.ToString();

    }

    #region Properties
    public string Name
    {
        get
        {
            return _name;
        }
        set
        {
            _name = value;
        }
    }

    public bool IsEnabled
    {
        get
        {
            return _isenabled;
        }
        set
        {
            _isenabled = value;
        }
    }


    public ConnectionStringInfo ConnectionStringInfo
    {
        get
        {
            return _sqlInfo;
        }
        set
        {
            _sqlInfo = value;
        }
    }

    public bool IsSql
    {
        get
        {
            return _issql;
        }
        set
        {
            _issql = value;
        }
    }

    public bool AddBuiltInRoles
    {
        get
        {
            return _addBuiltInRoles;
        }
        set
        {
            _addBuiltInRoles = value;
        }
    }

    public bool UseExistingCatalog
    {
        get
        {
            return _useExisting;
        }
        set
        {
            _useExisting = value;
        }
    }

    #endregion
}
