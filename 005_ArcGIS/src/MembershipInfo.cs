/*
 * Holds the default membership provider's settings and converts them between three forms: a JSON
 * object or its dictionary, the system.web/membership section of a loaded web configuration, and
 * JSON text produced by ToJSON. The JSON and dictionary constructors share GetFromDictionary,
 * which reads the same keys that ToJSON writes. Any configuration lookup that fails leaves the
 * field defaults in place.
 */
using System;
using System.Configuration;
using System.Web.Configuration;
using System.Text;
using System.Web.Script.Serialization;
using System.Collections.Generic;

    [Serializable]
    public class MembershipInfo
    {
        /// <summary>
        /// Defaults: empty name, enabled, not SQL-backed, existing catalog used and no connection
        /// information.
        /// </summary>
        string _name = "";
        bool _isenabled = true;
        bool _issql = false;
        bool _useExisting = true;
        ConnectionStringInfo _sqlInfo = null;

        /// <summary>
        /// Default constructor which will create membershipinfo with default settings
        /// </summary>
        public MembershipInfo()
        {
        }

        /// <summary>
        /// Construct from JSON string
        /// </summary>
        public MembershipInfo(String json)
        {
            // If the text is valid JSON but not an object, the cast gives null and
            // GetFromDictionary then throws.
            JavaScriptSerializer ser = new JavaScriptSerializer();
            Dictionary<string, object> dict = ser.DeserializeObject(json) as Dictionary<string, object>;
            GetFromDictionary(dict);
        }

        /// <summary>
        /// Construct from Dictionary
        /// </summary>
        public MembershipInfo(Dictionary<string, object> dict)
        {
            GetFromDictionary(dict);
        }

        /// <summary>
        /// Fills the properties from provided dictionary object
        /// </summary>
        private void GetFromDictionary(Dictionary<string, object> dict)
        {
            // Four keys are required, and a missing one throws KeyNotFoundException.
            // Convert.ToBoolean accepts a JSON boolean as well as the strings "True" and "False".
            Name = dict["Name"] as String;
            IsEnabled = Convert.ToBoolean(dict["IsEnabled"]);
            IsSql = Convert.ToBoolean(dict["IsSql"]);
            UseExistingCatalog = Convert.ToBoolean(dict["UseExistingCatalog"]);
            // The connection information is optional. When present, its name is overwritten with
            // AgsUserStore, whatever name the dictionary carried.
            if (dict.ContainsKey("ConnectionStringInfo"))
            {
                this.ConnectionStringInfo = new ConnectionStringInfo(dict["ConnectionStringInfo"] as Dictionary<string, object>);
                this.ConnectionStringInfo.Name = "AgsUserStore";
            }

        }


        /// <summary>
        /// Construct from Web Configuration
        /// </summary>
        public MembershipInfo(Configuration config)
        {
            // Each early return below leaves the remaining properties at their defaults. IsEnabled
            // is never read from the configuration and stays true.
            if (config == null)
                return;

            ConfigurationSection section = config.GetSection("system.web/membership");
            MembershipSection memberSection = section as MembershipSection;
            if (memberSection == null)
                return;

            Name = memberSection.DefaultProvider;
            // The comparison ignores case, so "aspnetsqlmembershipprovider" also counts as SQL.
            IsSql = string.Compare(Name, "AspNetSqlMembershipProvider", true) == 0;
            ProviderSettings settings = memberSection.Providers[Name];
            if (settings == null)
                return;
            // Connection Strings
            ConnectionStringInfo = new ConnectionStringInfo();

            string connectionStringName = settings.Parameters["connectionStringName"] != null ? settings.Parameters["connectionStringName"].ToString() : "";
            // The named connection string is used only for the SQL provider, and the lookup gives
            // null if no entry has that name. In every other case an empty settings object is
            // assigned.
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
            // Each field is written with a trailing comma. The last comma either comes before
            // ConnectionStringInfo or is removed below. For example, provider Custom with no
            // connection information gives
            // {"Name":"Custom","IsEnabled":true,"IsSql":false,"UseExistingCatalog":true}.
            sb.Append("{");

            string jsonText = ser.Serialize(Name);
            sb.AppendFormat("\"Name\":{0},", jsonText);

            jsonText = ser.Serialize(IsEnabled);
            sb.AppendFormat("\"IsEnabled\":{0},", jsonText);

            jsonText = ser.Serialize(IsSql);
            sb.AppendFormat("\"IsSql\":{0},", jsonText);

            jsonText = ser.Serialize(UseExistingCatalog);
            sb.AppendFormat("\"UseExistingCatalog\":{0},", jsonText);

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
