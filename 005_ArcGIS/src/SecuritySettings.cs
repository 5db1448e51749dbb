/*
 * Groups the authentication mode, the token flag and the membership, role and mail settings so
 * they can be read from and written to the security web configuration as one unit. Load fills the
 * object from the configuration, and Save hands the whole object back. The JSON constructor
 * rebuilds it from the text that ToJSON produces, passing each nested dictionary to that type's
 * own constructor.
 */
using System;
using System.Collections.Generic;
using System.Web.Security;
using System.Web;
using ESRI.ArcGIS.ADF.Web.Configuration;
using System.Web.UI;
using System.ComponentModel;
using System.Web.SessionState;
using System.Web.Configuration;
using System.Configuration.Provider;
using System.Web.Script.Serialization;
using ESRI.ArcGIS.ADF.Web.Resources;
using ESRI.ArcGIS.ADF.Web;

    public class SecuritySettings
    {
        MembershipInfo _membershipSettings;
        RoleInfo _roleSettings;
        SmtpInfo _smtpSettings;
        /// <summary>
        /// Defaults to Windows authentication with tokens off. The nested settings stay null until
        /// Load or the JSON constructor sets them.
        /// </summary>
        AuthenticationMode _authMode = AuthenticationMode.Windows;
        bool _useTokens = false;

        /// <summary>
        /// Default Constructor
        /// </summary>
        public SecuritySettings()
        {
            
        }

        /// <summary>
        /// Construct from JSON string
        /// </summary>
        public SecuritySettings(String json)
        {
            // All five keys must be present. The mode is compared numerically with the Windows
            // value, and any other number, such as that of None or Passport, becomes Forms.
            JavaScriptSerializer ser = new JavaScriptSerializer();
            Dictionary<string, object> dict = ser.DeserializeObject(json) as Dictionary<string, object>;

            // Create the settings
            AuthenticationMode = (AuthenticationMode)((Convert.ToInt16(dict["AuthenticationMode"]) == (Int16)AuthenticationMode.Windows) ? AuthenticationMode.Windows : AuthenticationMode.Forms);
            EnableTokens = Convert.ToBoolean(dict["EnableTokens"]);
            MembershipSettings = new MembershipInfo(dict["MembershipSettings"] as Dictionary<string, object>);
            RoleSettings = new RoleInfo(dict["RoleSettings"] as Dictionary<string, object>);
            SmtpSettings = new SmtpInfo(dict["SmtpSettings"] as Dictionary<string, object>);
        }


        /// <summary>
        /// Load from web.config/web.ags.config file
        /// </summary>
        public void Load()
        {
            // Reads from the web application returned for the security directory. EnableTokens is
            // not read here and keeps its current value.
            ISite site = AGSInstanceUtil.GetWebApplicationForSecurityDirectory();

            // Get AuthModes
            this.AuthenticationMode = (AuthenticationMode)(SecurityHelper.IsWindowsAuth() ? AuthenticationMode.Windows : AuthenticationMode.Forms);
            
            // Load Membership Settings
            this.MembershipSettings = WebConfigHelper.GetDefaultMembershipProvider(site);

            // Load Role Settings
            this.RoleSettings = WebConfigHelper.GetDefaultRoleProvider(site);

            // Load mail settings
            this.SmtpSettings = WebConfigHelper.GetSmtpSettings(site);
        }

        /// <summary>
        /// Writes membership, roles and authentication mode together, for the same web application
        /// that Load reads.
        /// </summary>
        public void Save()
        {
            ISite site = AGSInstanceUtil.GetWebApplicationForSecurityDirectory();

            WebConfigHelper.SaveMembershipRolesAndAuthInWebConfiguration(site, this);
        }

        /// <summary>
        /// Serializes all public properties by name, including the nested settings. The enum is
        /// written as a number, which matches the Convert.ToInt16 read in the JSON constructor.
        /// </summary>
        public String ToJSON()
        {
            JavaScriptSerializer ser = new JavaScriptSerializer();
            string jsonText = ser.Serialize(this);
            return jsonText;
        }

        #region Properties

        public MembershipInfo MembershipSettings
        {
            get
            {
                return _membershipSettings;
            }
            set
            {
                _membershipSettings = value;
            }
        }
        public RoleInfo RoleSettings
        {
            get
            {
                return _roleSettings;
            }
            set
            {
                _roleSettings = value;
            }
        }

        public SmtpInfo SmtpSettings
        {
            get
            {
                return _smtpSettings;
            }
            set
            {
                _smtpSettings = value;
            }
        }

        public bool EnableTokens
        {
            get
            {
                return _useTokens;
            }
            set
            {
                _useTokens = value;
            }
        }
        public AuthenticationMode AuthenticationMode
        {
            get
            {
                return _authMode;
            }
            set
            {
                _authMode = value;
            }
        }
        #endregion
    }
