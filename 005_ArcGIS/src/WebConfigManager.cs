/*
 * Reads and rewrites a web site's ASP.NET configuration file: authorization rules, membership and
 * role providers, authentication mode, SMTP, process identity, appSettings and page theme. It also
 * installs the SQL provider schema and grants database access. Nearly every public method starts
 * from GetWebConfigurationForSite, which resolves the site's physical folder through IISHelper,
 * impersonating when the site's host differs from this machine, and opens that folder's
 * web.config. Changes are made on the returned Configuration object and written back with Save.
 * Sites under the services virtual path keep per-service settings in <location> elements keyed by
 * site name. FindLocation finds that element, and WriteLocationSetting adds a missing one by
 * editing the XML, after which the configuration must be reopened to see it.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Configuration;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.Net.Configuration;
using System.Resources;
using System.Security.Principal;
using System.Web;
using System.Web.Configuration;
using System.Web.Management;
using System.Xml;
using Configuration = System.Configuration.Configuration;
using ESRI.ArcGIS.ADF;

public class WebConfigManager : IWebConfigManager
{
  /// <summary>
  /// Section path used for every read and write of authorization rules in this class.
  /// </summary>
  private const string S_AuthorizationSection = "system.web/authorization";
  private string S_AddNetworkService = "IF NOT EXISTS (SELECT * FROM master.dbo.syslogins WHERE loginname = 'NT Authority\\Network Service')" + Environment.NewLine +
                                       " EXEC sp_grantlogin 'NT Authority\\Network Service'" + Environment.NewLine +
                                       "IF NOT EXISTS (SELECT * FROM dbo.sysusers WHERE name = 'NT Authority\\Network Service')" + Environment.NewLine +
                                       " EXEC sp_grantdbaccess 'NT Authority\\Network Service'" + Environment.NewLine +
                                       " GO";

    #region Singleton

    /// <summary>
    /// Holds the single instance; it is created on the first read of Instance, and the private
    /// constructor keeps other code from making more.
    /// </summary>
    private static IWebConfigManager _webConfigManager = null;

    private WebConfigManager() { }

    public static IWebConfigManager Instance
    {
        get
        {
            if (_webConfigManager == null) _webConfigManager = new WebConfigManager();
            return _webConfigManager;
        }
    }
    #endregion

    /// <summary>
    /// Deserializes the rules and replaces the authorization rules of the site or of its
    /// &lt;location&gt;. When SaveLocation reports a named service site without a &lt;location&gt;
    /// element, the element for locationSitePath is written into webConfigFilePath and the save is
    /// retried. Any exception, from deserializing through saving, turns into a false result.
    /// </summary>
    public bool SaveLocationsAndRulesToWebConfigFile(ISite webSite, string locationSitePath, string webConfigFilePath, List<SerializableAuthorizationRule> serializedRules)
    {
        bool result = true;
        try
        {
            List<AuthorizationRule> rulesList = SerializationHelper.GetDeserializedListOfAuthorizationRules(serializedRules);

            Configuration config = GetWebConfigurationForSite(webSite);
            ConfigurationLocationCollection locationsForSite = config.Locations;
            if (!SaveLocation(config.Locations, webSite, rulesList))
            {
                // The file is edited outside the Configuration object, so the configuration is
                // opened again; the earlier object would not list the new location.
                WriteLocationSetting(webConfigFilePath, locationSitePath);
                config = GetWebConfigurationForSite(webSite);
                SaveLocation(config.Locations, webSite, rulesList);
            }
        }
        catch (Exception)
        {
          result = false;
        }
        return result;
    }
    /// <summary>
    /// Probes write access by forcing a save: ForceSave makes Save write appSettings even though
    /// nothing changed. Any failure to open or write the file returns false.
    /// </summary>
    public bool CanEditWebConfig(ISite site)
    {
      try
      {
          Configuration config = GetWebConfigurationForSite(site);
          ConfigurationSection s = config.GetSection("appSettings");
          if (s != null) s.SectionInformation.ForceSave = true;
          config.Save();
          return true;
      }
      catch
      {

      }
      return false;
    }

    /// <summary>
    /// Rewrites web.config unchanged through a forced save of appSettings; ASP.NET restarts an
    /// application when its web.config changes on disk. Failures are ignored, so the caller gets no
    /// sign of them.
    /// </summary>
    public void RestartSite(ISite site)
    {
      try
      {
          Configuration config = GetWebConfigurationForSite(site);
          ConfigurationSection s = config.GetSection("appSettings");
          if (s != null) s.SectionInformation.ForceSave = true;
          config.Save();
      }
      catch { }
    }
    
    /// <summary>
    /// True only when the first rule that GetRule finds for the principal, or for all users ("*"),
    /// allows access. With no matching rule, GetRule returns a fresh Deny rule, so the answer is
    /// false.
    /// </summary>
    public bool CheckPermission(string principal, ISite site, string operation)
    {
        return GetRule(principal, site).Action == AuthorizationRuleAction.Allow;
    }

    /// <summary>
    /// Builds a one-role rule with the requested action and asks RuleUpdatesDescendants whether a
    /// child location already holds such a rule for this principal.
    /// </summary>
    public bool CheckForDescendantsWithDifferentPermissions(string principal, ISite site, AuthorizationRuleAction action) 
    {
        AuthorizationRule rule = new AuthorizationRule(action);
        rule.Roles.Add(principal);
        return RuleUpdatesDescendants(rule, site);
    }
    
    /// <summary>
    /// Changes nothing when the first matching rule already has the action and names the principal
    /// itself. Otherwise the principal's own rules are removed, and for services the "*" rules of
    /// descendant locations as well. A new rule is added only if the rule now in effect still
    /// differs. Example: the request is Deny for "editors", and the first match is &lt;deny
    /// users="*"/&gt;. The first check fails because "editors" is not named, cleanup runs, GetRule
    /// then returns the "*" deny rule, and no rule is added.
    /// </summary>
    public void UpdatePermissions(string principal, ISite site, AuthorizationRuleAction action)
    {
        AuthorizationRule rule = GetRule(principal, site);
        if (rule.Action == action && (rule.Users.Contains(principal) || rule.Roles.Contains(principal)))
            return;

        CleanUpRules(principal, site);
        rule = GetRule(principal, site);
        if (rule.Action == action)
            return;

        AddRule(principal, site, action);
    }

    
    #region Security Configuration in Services
   
    private bool RemoveServiceRulesForPrincipal(ISite website, string locationSitePath, string principal, bool descendantsOnly)
    {
      Configuration config = GetWebConfigurationForSite(website);
      ConfigurationLocationCollection locationsForSite = config.Locations;
      foreach (ConfigurationLocation configLocation in locationsForSite)
      {
        if (!configLocation.Path.Contains(locationSitePath)) continue;
        if (descendantsOnly && configLocation.Path == locationSitePath) continue; // exclude self
        Configuration curConfig = configLocation.OpenConfiguration();
        return RemoveRule(curConfig, principal);
      }
      return true;
    }
    
    /// <summary>
    /// For service sites, the descendant locations are first cleared of "*" rules (descendantsOnly
    /// true, so the site's own location keeps them). The principal's rules are then removed at the
    /// site itself. Returns true in all cases; failures surface as exceptions.
    /// </summary>
    private bool CleanUpRules(string principal, ISite site)
    {
      if (site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
      {
        RemoveRuleForPrincipal(site, "*", true);
      }
      RemoveRuleForPrincipal(site, principal, false);
      return true;
    }

    /// <summary>
    /// Searches the site's &lt;location&gt; elements, not the site's own one, for a rule declared
    /// in this file that matches the given rule. With an empty site name, which is the default
    /// site, every location is searched. Returns at the first match.
    /// </summary>
    private bool RuleUpdatesDescendants(AuthorizationRule rule, ISite site)
    {
      bool result = false;
      Configuration config = GetWebConfigurationForSite(site);
      
      bool isDefault = false;
      if (string.IsNullOrEmpty(site.Name)) isDefault = true;

      // Copies the rule with only its action, roles and users. Roles.ToString() joins the names
      // with commas, and splitting restores one entry per name: "a,b" becomes "a" and "b".
      AuthorizationRule lookupRule = new AuthorizationRule((rule.Action == AuthorizationRuleAction.Allow) ? AuthorizationRuleAction.Allow : AuthorizationRuleAction.Deny);
      if (rule.Roles.Count > 0)
        lookupRule.Roles.AddRange(rule.Roles.ToString().Split(",".ToCharArray()));
      if (rule.Users.Count > 0)
        lookupRule.Users.AddRange(rule.Users.ToString().Split(",".ToCharArray()));

      ConfigurationLocationCollection locationsForSite = config.Locations;
      foreach (ConfigurationLocation configLocation in locationsForSite)
      {
        // A match in an earlier location ends the search over the remaining locations.
        if (result)
        {
          break;
        }

        if (!configLocation.Path.EndsWith(site.Name) && !isDefault)
        {
          continue;
        }

        if (configLocation.Path == site.Name)  // exclude self
          continue;

        Configuration curConfig = configLocation.OpenConfiguration();
        AuthorizationSection section = (AuthorizationSection)curConfig.GetSection(S_AuthorizationSection);
        foreach (AuthorizationRule tmpRule in section.Rules)
        {
          // Rules that are not present come from parent configuration files rather than from this
          // location, so they are not considered.
          if (!tmpRule.ElementInformation.IsPresent)
          {
            continue;
          }

          if (tmpRule.GetHashCode() == lookupRule.GetHashCode())
          {
            result = true;
            break;
          }
        }
      }
      return result;
    }

    /// <summary>
    /// "*" (all users) and "?" (anonymous users) are user wildcards in ASP.NET authorization, so
    /// they go into Users; any other principal is treated as a role. A named service site gets the
    /// rule inside its &lt;location&gt; element of the services web.config. Other sites get it in
    /// their own file.
    /// </summary>
    private void AddRule(string principal, ISite site, AuthorizationRuleAction action)
    {
        AuthorizationRule rule = new AuthorizationRule(action);

        if (principal == "*" || principal == "?")
            rule.Users.Add(principal);
        else rule.Roles.Add(principal);

        Configuration config = null;
        if (!string.IsNullOrEmpty(site.Name) && site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
        {
            ConfigurationLocation location = FindLocation(site);
            if (location == null)
            {
                // The services web.config path comes from this application's folder, lowercased,
                // with every "manager" replaced by "services": "c:\web\manager\" gives
                // "c:\web\services\web.config".
                WriteLocationSetting(HttpRuntime.AppDomainAppPath.ToLower().Replace("manager", "services") + "web.config", site.Name);
                location = FindLocation(site);
            }
            config = location.OpenConfiguration();
        }
        else
        {
            config = GetWebConfigurationForSite(site);
        }

        AddRule(config, rule);

    }

    /// <summary>
    /// ASP.NET evaluates authorization rules from the top, and the first match decides. An Allow
    /// rule is therefore placed ahead of all rules declared in this file, while a Deny rule is
    /// appended at the end. Errors are rethrown as ApplicationException carrying only the original
    /// message.
    /// </summary>
    private void AddRule(Configuration config, AuthorizationRule rule)
    {
        try
        {
            AuthorizationSection authSec = (AuthorizationSection)config.GetSection(S_AuthorizationSection);
            if (rule.Action == AuthorizationRuleAction.Allow)
            {
                // put allow rules at the front
                AuthorizationRuleCollection tmpRules = new AuthorizationRuleCollection();
                tmpRules.Add(rule);

                // Only rules declared in this file are copied back after Clear; inherited rules
                // stay in the parent files and are not duplicated here.
                foreach (AuthorizationRule curRule in authSec.Rules)
                {
                    if (!curRule.ElementInformation.IsPresent)
                    {
                        continue;
                    }
                    tmpRules.Add(curRule);
                }
                authSec.Rules.Clear();
                foreach (AuthorizationRule curRule in tmpRules)
                    authSec.Rules.Add(curRule);
            }
            else
            {
                authSec.Rules.Add(rule);
            }
            config.Save();
        }
        catch (Exception e) { throw new ApplicationException(e.Message); }
    }
    #endregion

    /// <summary>
    /// Service sites can hold rules in several &lt;location&gt; elements; any other application has
    /// a single rule list in its own file.
    /// </summary>
    private bool RemoveRuleForPrincipal(ISite website, string principal, bool descendantsOnly)
    {
        if (website.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
            return RemoveServiceRulesForPrincipal(website, principal, descendantsOnly);
        else
            return RemoveApplicationRulesForPrincipal(website, principal);
    }

    private bool RemoveApplicationRulesForPrincipal(ISite website, string principal)
    {
        Configuration config = GetWebConfigurationForSite(website);
        return RemoveRule(config, principal);
    }

    /// <summary>
    /// For the default site (empty name), a named principal is first removed from the file's
    /// top-level rules, and every location is then visited. Otherwise only locations whose path
    /// ends with the site name are visited. With descendantsOnly, the location equal to the name is
    /// skipped. RemoveRule saves after each location, so a later failure leaves earlier removals
    /// written.
    /// </summary>
    private bool RemoveServiceRulesForPrincipal(ISite website, string principal, bool descendantsOnly)
    {
      Configuration config = GetWebConfigurationForSite(website);

      //  First, remove rule from the "/" settings
      bool isDefault = false;
      // For "*", the top-level rules of the default site are left as they are; only locations are
      // cleared.
      if (string.IsNullOrEmpty(website.Name) && principal != "*")
      {
        RemoveRule(config, principal); // remove the rule, works in both cases i.e. what was shared or denied
        isDefault = true;
      }

      // Check for the folder in <location> tags in the web config
      ConfigurationLocationCollection locations = config.Locations;

      foreach (ConfigurationLocation location in locations)
      {
        if (!location.Path.EndsWith(website.Name) && !isDefault)
          continue;

        if (descendantsOnly && location.Path == website.Name)  // exclude self
          continue;

        Configuration curConfig = location.OpenConfiguration();
        RemoveRule(curConfig, principal);
      }
      return true;
    }
    

    /// <summary>
    /// Replaces the site's whole authorization rule list with the deserialized rules; errors from
    /// opening or saving propagate to the caller.
    /// </summary>
    public bool SaveRulesForWebApplication(ISite site, List<SerializableAuthorizationRule> serializedRules)
    {
        List<AuthorizationRule> rulesList = SerializationHelper.GetDeserializedListOfAuthorizationRules(serializedRules);
        Configuration config = GetWebConfigurationForSite(site);
        SaveRules(config, rulesList);
        return true;
    }

    /// <summary>
    /// Returns the rules in effect for the site, including those inherited from parent files. A
    /// rule is left out when the list already holds an equal one under AuthorizationRule.Equals, so
    /// a rule repeated across configuration levels appears once.
    /// </summary>
    public List<SerializableAuthorizationRule> GetRulesForWebApplication(ISite site)
    {
        List<AuthorizationRule> rules = new List<AuthorizationRule>();

        AuthorizationRuleCollection searchRules = GetAuthorizationRules(site);
        AuthorizationRule rule = null;
        foreach (AuthorizationRule curRule in searchRules)
        {
            if (rules.Contains(curRule))
                continue;
            // Copy reduced to action, roles and users, with comma-joined names split back into
            // single entries, so the duplicate test ignores other attributes.
            rule = new AuthorizationRule((curRule.Action == AuthorizationRuleAction.Allow) ? AuthorizationRuleAction.Allow : AuthorizationRuleAction.Deny);
            if (curRule.Roles.Count > 0)
                rule.Roles.AddRange(curRule.Roles.ToString().Split(",".ToCharArray()));
            if (curRule.Users.Count > 0)
                rule.Users.AddRange(curRule.Users.ToString().Split(",".ToCharArray()));
            if (!rules.Contains(rule))
                rules.Add(curRule);
        }

        List<SerializableAuthorizationRule> serializableRules = SerializationHelper.GetSerializedListOfAuthorizationRules(rules);
        return serializableRules;
    }

    /// <summary>
    /// Lists membership providers declared in this file, skipping the built-in SQL provider by a
    /// case-insensitive name test. The description is null when the provider has no such parameter.
    /// </summary>
    public List<ProviderListItem> GetCustomMembershipProviders(ISite site)
    {
        Configuration config = GetWebConfigurationForSite(site);
        // Get the web.config, retrieve the "membership" section
        MembershipSection membershipSection = (MembershipSection)config.GetSection("system.web/membership");
        ProviderSettingsCollection oSettings = membershipSection.Providers;
        List<ProviderListItem> members = new List<ProviderListItem>();

        foreach (ProviderSettings settings in oSettings)
        {
            if (!settings.ElementInformation.IsPresent)
            {
                continue;
            }

            if (settings.Name.ToLower() == "aspnetsqlmembershipprovider") continue;

            members.Add(new ProviderListItem(settings.Name, settings.Parameters["description"], settings.Type));

        }

        return members;

    }

    /// <summary>
    /// The Info objects below read their values from the opened configuration in their
    /// constructors.
    /// </summary>
    public MembershipInfo GetDefaultMembershipProvider(ISite site)
    {
        return new MembershipInfo(GetWebConfigurationForSite(site));
    }

    public RoleInfo GetDefaultRoleProvider(ISite site)
    {
        return new RoleInfo(GetWebConfigurationForSite(site));
    }

    public SmtpInfo GetSmtpSettings(ISite site)
    {
        return new SmtpInfo(GetWebConfigurationForSite(site));
    }

    /// <summary>
    /// Installs the provider schema, then gives database access to the identity that will use it.
    /// For a trusted local connection, that is the Network Service account and MACHINE\ASPNET. For
    /// a trusted remote connection, it is the computer account, e.g. "CORP\WEB01$" for machine
    /// WEB01 in domain CORP. For SQL logins, it is the connection's user name. Any error is
    /// rethrown as ApplicationException with its message.
    /// </summary>
    public void CreateNewDB(ConnectionStringInfo connectionString, SqlFeatures features)
    {

        InstallProviderSchema(connectionString, features);

        using (SqlConnection conn = new SqlConnection())
        {
            try
            {
                conn.ConnectionString = connectionString.ConnectionString;
                conn.Open();

                if (connectionString.UseTrusted)
                {
                    if (connectionString.IsLocal)
                    {
                        // The account name is obtained from its well-known SID because the name
                        // text depends on the system language.
                        SecurityIdentifier networkServiceSID = new SecurityIdentifier(WellKnownSidType.NetworkServiceSid, null);
                        NTAccount networkServiceAccount = networkServiceSID.Translate(typeof(NTAccount)) as NTAccount;
                        ConfigureSchemaForUser(networkServiceAccount.Value, conn, features);
                        string aspnetUser = Environment.MachineName + "\\" + "ASPNET";
                        ConfigureSchemaForUser(aspnetUser, conn, features);
                    }
                    else if (!connectionString.IsLocal)
                    {
                        string domainName = GetDomainName(Environment.MachineName);
                        string userName = Environment.MachineName + "$";
                        // GetDomainName returns the machine name itself when no parent is found;
                        // the login then stays as "WEB01$" without a domain prefix.
                        if (domainName != Environment.MachineName)
                            userName = string.Format(@"{0}\{1}$", domainName, Environment.MachineName);
                        ConfigureSchemaForUser(userName, conn, features);
                    }
                }
                else
                {
                    ConfigureSchemaForUser(connectionString.Username, conn, features);
                }
            }
            catch (Exception e)
            {
                throw new ApplicationException(e.Message);
            }
            finally
            {
                conn.Close();
            }
        }
    }
    /// <summary>
    /// SqlServices.Install creates the tables and procedures of the requested features on the given
    /// server and catalog; failures are rethrown with the message only.
    /// </summary>
    private void InstallProviderSchema(ConnectionStringInfo connectionString, SqlFeatures features)
    {
        try
        {
            string datasource = connectionString.Server;
            string database = connectionString.Catalog;
            SqlServices.Install(datasource, database, features);
        }
        catch (Exception e)
        {
            throw new ApplicationException(e.Message);
        }
    }

    /// <summary>
    /// The user is created first because role membership requires an existing database user. The
    /// features value is compared with ==, so only exactly Membership or exactly RoleManager adds a
    /// role; any other value adds just the user.
    /// </summary>
    private void ConfigureSchemaForUser(string userName, SqlConnection conn, SqlFeatures features)
    {
        AddDBUser(userName, conn);
        if (features == SqlFeatures.Membership)
            AddToMembershipDBRole(userName, conn);
        else if (features == SqlFeatures.RoleManager)
            AddToRolesDBRole(userName, conn);
    }

    /// <summary>
    /// Adds the user to the database role that the membership schema creates; errors such as an
    /// existing membership are swallowed. The name is passed as a parameter, not spliced into the
    /// SQL text.
    /// </summary>
    private void AddToMembershipDBRole(string userName, SqlConnection conn)
    {
        try
        {
            if (conn.State != System.Data.ConnectionState.Open)
                conn.Open();
            SqlCommand cmd = conn.CreateCommand();
            cmd.CommandText = "exec sp_addrolemember N'aspnet_Membership_FullAccess', @userName";
            cmd.Parameters.AddWithValue("@userName", userName);
            cmd.ExecuteNonQuery();
        }
        catch
        {
        }

    }
    private void AddToRolesDBRole(string userName, SqlConnection conn)
    {
        try
        {
            if (conn.State != System.Data.ConnectionState.Open)
                conn.Open();
            SqlCommand cmd = conn.CreateCommand();
            cmd.CommandText = "exec sp_addrolemember N'aspnet_Roles_FullAccess', @userName";
            cmd.Parameters.AddWithValue("@userName", userName);
            cmd.ExecuteNonQuery();
        }
        catch
        {
        }
    }
  
    /// <summary>
    /// Creates a server login for the Windows account when none exists, then a database user for
    /// it. Any error is swallowed, for example when the user already exists in the database, so
    /// repeated runs go on. Both commands share one try block, so a failing first command skips the
    /// second.
    /// </summary>
    private void AddDBUser(string userName, SqlConnection conn)
    {
        try
        {
            if (conn.State != System.Data.ConnectionState.Open)
                conn.Open();
            SqlCommand cmd = conn.CreateCommand();
            cmd.CommandText = "if not exists (select * from master.dbo.syslogins where loginname = @userName) EXEC sp_grantlogin @userName";
            cmd.Parameters.AddWithValue("@userName", userName);
            cmd.ExecuteNonQuery();
            cmd = conn.CreateCommand();
            cmd.CommandText = "exec sp_grantdbaccess @userName";
            cmd.Parameters.AddWithValue("@userName", userName);
            cmd.ExecuteNonQuery();
        }
        catch
        {
        }
    }
    /// <summary>
    /// Lists role providers declared in this file, skipping the built-in Windows-token and SQL
    /// providers by case-insensitive name.
    /// </summary>
    public List<ProviderListItem> GetCustomRoleProviders(ISite site)
    {

        Configuration config = GetWebConfigurationForSite(site);
        // Get the web.config, retrieve the "roleManager" section
        RoleManagerSection roleManagerSettings = (RoleManagerSection)config.GetSection("system.web/roleManager");
        ProviderSettingsCollection oSettings = roleManagerSettings.Providers;
        List<ProviderListItem> roles = new List<ProviderListItem>();

        foreach (ProviderSettings settings in oSettings)
        {
            if (!settings.ElementInformation.IsPresent)
            {
                continue;
            }

            if (settings.Name.ToLower() == "aspnetwindowstokenroleprovider" || settings.Name.ToLower() == "aspnetsqlroleprovider") continue;

            roles.Add(new ProviderListItem(settings.Name, settings.Parameters["description"], settings.Type));

        }

        return roles;
    }

    /// <summary>
    /// Through the WinNT directory provider, a computer's parent entry is its domain or workgroup.
    /// The machine name is returned unchanged when there is no parent or its name is empty.
    /// </summary>
    private static string GetDomainName(string machineName)
    {
        string domainName = machineName;
        DirectoryEntry directoryEntry = new DirectoryEntry();
        directoryEntry.Path = "WinNT://" + machineName;
        if (directoryEntry.Parent != null && !string.IsNullOrEmpty(directoryEntry.Parent.Name))
            domainName = directoryEntry.Parent.Name;
        return domainName;
    }

    /// <summary>
    /// Makes defaultProvider the enabled role provider. If this file declares no custom role
    /// provider, the roleManager section is first removed so that only the new settings are
    /// written. The Windows-token provider needs no connection string, so the named one is deleted.
    /// When connectionString is given, the provider entry named defaultProvider must exist in the
    /// section; its parameters are pointed at the connection string and a fixed applicationName.
    /// </summary>
    public bool SetDefaultRoleProvider(ISite site, string defaultProvider, string connectionStringName, string connectionString)
    {

        Configuration config = GetWebConfigurationForSite(site);

        RoleManagerSection roleManagerSettings = (RoleManagerSection)config.GetSection("system.web/roleManager");
        bool results = false;
        foreach (ProviderSettings p in roleManagerSettings.Providers)
        {
            if (p.ElementInformation.IsPresent && p.Name.ToLower() != "aspnetwindowstokenroleprovider" && p.Name.ToLower() != "aspnetsqlroleprovider")
            {
                results = true;
                break;
            }
        }

        if (!results)
        { // we only want to clear the section if it did not already exist
            ClearSection(config, "system.web/roleManager");
            // The section object from before the removal no longer belongs to the configuration,
            // so it is fetched again.
            roleManagerSettings = (RoleManagerSection)config.GetSection("system.web/roleManager");
        }

        if (defaultProvider.ToLower().Contains("aspnetwindowstoken"))
            config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);

        roleManagerSettings.DefaultProvider = defaultProvider;
        roleManagerSettings.Enabled = true;
        if (!String.IsNullOrEmpty(connectionString))
        {
            roleManagerSettings.Providers[roleManagerSettings.DefaultProvider].Parameters["connectionStringName"] = connectionStringName;
            roleManagerSettings.Providers[roleManagerSettings.DefaultProvider].Parameters["applicationName"] = "esriags";
            // Removing before adding keeps the connection string collection from holding the name
            // twice.
            config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);
            config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings(connectionStringName, connectionString));
        }

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);

        return true;

    }

    /// <summary>
    /// When SMTP is disabled, the smtp section is removed from mailSettings and saved. Otherwise
    /// host, credentials, port and sender are written, and nothing changes when the section can't
    /// be read as an SmtpSection. Convert.ToInt32 throws on a non-numeric port, e.g. "25a", before
    /// anything is saved.
    /// </summary>
    public bool SetSmtpSettings(ISite site, SmtpInfo smtpInfo)
    {
        Configuration config = GetWebConfigurationForSite(site);
        if (!smtpInfo.Enabled)
        {
            ConfigurationSectionGroup mailGroup = config.GetSectionGroup("system.net/mailSettings");
            if (mailGroup != null)
                mailGroup.Sections.Remove("smtp");
            config.Save(System.Configuration.ConfigurationSaveMode.Modified);
            return true;
        }

        ConfigurationSection smtpSection = config.GetSection(@"system.net/mailSettings/smtp");
        SmtpSection section = smtpSection as SmtpSection;

        if (section == null)
            return true;

        section.Network.Host = smtpInfo.Server;
        section.Network.UserName = smtpInfo.Username;
        section.Network.Password = smtpInfo.Password;
        section.Network.Port = Convert.ToInt32(smtpInfo.Port);
        section.From = smtpInfo.FromAddress;

        // Encrypt
        smtpSection.SectionInformation.ProtectSection("DataProtectionConfigurationProvider");

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);
        return true;
    }

    /// <summary>
    /// Case-insensitive substring test of the site path against the services virtual path; an empty
    /// site path also counts as a match.
    /// </summary>
    private static bool IsService(ISite site)
    {
        string servicesDir = AGSInstanceUtil.GetServicesVirtualPath().ToLower();
        if (string.IsNullOrEmpty(site.Path))
            return true;
        return (site.Path.ToLower().Contains(servicesDir) || site.Path.ToLower() == servicesDir);
    }
    /// <summary>
    /// Same test against the REST virtual path; an empty path counts as a match.
    /// </summary>
    private static bool IsRest(ISite site)
    {
        string restDir = AGSInstanceUtil.GetRestVirtualPath().ToLower();
        if (string.IsNullOrEmpty(site.Path))
            return true;
        return (site.Path.ToLower().Contains(restDir) || site.Path.ToLower() == restDir);
    }
    /// <summary>
    /// Same test against the tokens virtual path; an empty path counts as a match.
    /// </summary>
    private static bool IsToken(ISite site)
    {
        string tokensDir = AGSInstanceUtil.GetTokensVirtualPath().ToLower();
        if (string.IsNullOrEmpty(site.Path))
            return true;
        return (site.Path.ToLower().Contains(tokensDir) || site.Path.ToLower() == tokensDir);
    }

    /// <summary>
    /// Removes the five security-related sections from the site's own file and saves them in a
    /// single call; settings inherited from parent files remain in effect.
    /// </summary>
    public bool RemoveAllSecuritySettings(ISite site)
    {
        Configuration config = GetWebConfigurationForSite(site);
   
        ClearSection(config, "connectionStrings");
        ClearSection(config, "system.web/membership");
        ClearSection(config, "system.web/roleManager");
        ClearSection(config, WebConfigManager.S_AuthorizationSection);
        ClearSection(config, "system.web/authentication");

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);
        return true;
    }
    /// <summary>
    /// Copies connection strings, membership and role manager sections into the target. Named
    /// service targets receive them in their &lt;location&gt; element through GetWebConfiguration.
    /// Service, REST and token targets get their authentication section removed instead of copied,
    /// and no SMTP settings. The save runs under impersonation when the target's host is not this
    /// machine.
    /// </summary>
    public bool CopySecuritySettings(ISite fromSite, ISite toSite)
    {
        Configuration config1 = GetWebConfigurationForSite(fromSite);
        Configuration config2 = GetWebConfiguration(toSite);

        CopySection(config1, config2, "connectionStrings");
        CopySection(config1, config2, "system.web/membership");
        CopySection(config1, config2, "system.web/roleManager");

        if (!IsService(toSite) && !IsRest(toSite) && !IsToken(toSite))
        {
            CopySection(config1, config2, "system.web/authentication");
            CopySection(config1, config2, "system.net/mailSettings/smtp");
        } else
        {
          ClearSection(config2, "system.web/authentication");
        }
        bool doImpersonate = string.Compare(toSite.Host, Environment.MachineName, true) != 0;
        using (WindowsVistaImpersonation impersonator = new WindowsVistaImpersonation(doImpersonate))
        {
            impersonator.Impersonate();
            config2.Save(System.Configuration.ConfigurationSaveMode.Modified);
        }
        return true;
    }

    /// <summary>
    /// The target section is removed first, so a section missing in the source also ends up missing
    /// in the target. The copy moves the source's raw XML, including any encrypted form of it. A
    /// read-only target section is left as it was after the removal.
    /// </summary>
    private void CopySection(Configuration fromCfg, Configuration toCfg, string sectionName)
    {
        if (fromCfg == null || toCfg == null)
            return;

        ClearSection(toCfg, sectionName);

        // get the section from the source
        ConfigurationSection fromSect = fromCfg.GetSection(sectionName);

        // if it doesn't exist, we're done
        if (fromSect == null)
            return;

        // get the section from the destination
        ConfigurationSection toSect = toCfg.GetSection(sectionName);

        // if it's read-only, we're done
        if (toSect.IsReadOnly())
            return;

        // copy the Raw XML from the source to the destination
        toSect.SectionInformation.SetRawXml(fromSect.SectionInformation.GetRawXml());
    }
    /// <summary>
    /// A name without "/" is removed from the top-level sections. Otherwise the first segment names
    /// the section group and the second the section inside it: "system.web/membership" removes
    /// "membership" from group "system.web". Removal drops the section from this file, so a later
    /// GetSection returns a fresh section object.
    /// </summary>
    private void ClearSection(Configuration cfg, string sectionName)
    {
        if (cfg == null)
            return;
        string[] sects = sectionName.Split("/".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
        if (sects.Length == 1)
        {
            ConfigurationSection toSect = cfg.GetSection(sectionName);
            if (toSect == null || toSect.IsReadOnly())
                return;

            cfg.Sections.Remove(toSect.SectionInformation.Name);
        }
        else
        {
            ConfigurationSectionGroup sectGrp = cfg.GetSectionGroup(sects[0]);
            if (sectGrp == null)
                return;
            sectGrp.Sections.Remove(sects[1]);
        }
        
    }

    /// <summary>
    /// Same flow as SetDefaultRoleProvider, for membership. The pseudo-name
    /// "WindowsAuthentication", matched case-insensitively, only deletes the named connection
    /// string and saves, without changing the provider. GetDefaultProviderForMembership returns
    /// this name when Windows authentication is on.
    /// </summary>
    public bool SetDefaultMembershipProvider(ISite site, string defaultProvider, string connectionStringName, string connectionString)
    {
        Configuration config = GetWebConfigurationForSite(site);
        MembershipSection membershipSettings = (MembershipSection)config.GetSection("system.web/membership");

        bool results = false;
        foreach (ProviderSettings p in membershipSettings.Providers)
        {
            if (p.ElementInformation.IsPresent && p.Name.ToLower() != "aspnetsqlmembershipprovider")
            {
                results = true;
                break;
            }
        }

        if (!results)
        { // we only want to clear the section if it did not already exist
            ClearSection(config, "system.web/membership");
            membershipSettings = (MembershipSection)config.GetSection("system.web/membership");
        }

        if (defaultProvider.ToLower() == "windowsauthentication")
        {
            config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);
            config.Save(System.Configuration.ConfigurationSaveMode.Modified);
            return true;
        }
        
        membershipSettings.DefaultProvider = defaultProvider;
         if (!String.IsNullOrEmpty(connectionString))
         {
           membershipSettings.Providers[membershipSettings.DefaultProvider].Parameters["connectionStringName"] = connectionStringName;
           membershipSettings.Providers[membershipSettings.DefaultProvider].Parameters["applicationName"] = "esriags";
           config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);
           config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings(connectionStringName, connectionString));
        }

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);

        return true;
    }

    /// <summary>
    /// The section is removed and fetched again so that the new mode starts with no leftover
    /// settings from the file. Forms mode gets cookie path "/" and login page "login.aspx".
    /// </summary>
    public bool SetAuthenticationInConfig(ISite site, bool isWindowsAuth)
    {
        Configuration config = GetWebConfigurationForSite(site);
        
        //  remove all auth settings
        ClearSection(config, "system.web/authentication");

        AuthenticationSection authSettings = (AuthenticationSection)config.GetSection("system.web/authentication");
        if (isWindowsAuth)
        {
            authSettings.Mode = AuthenticationMode.Windows;
        }
        else
        {
            //default to forms
            authSettings.Mode = AuthenticationMode.Forms;
            authSettings.Forms.Path = "/";
            authSettings.Forms.LoginUrl = "login.aspx";
        }

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);

        return true;
    }

    /// <summary>
    /// Returns an empty value if something went wrong
    /// </summary>
    public string GetAppSettingsKeyFromConfig(ISite site, string key)
    {
      try
      {
          Configuration config = GetWebConfigurationForSite(site);
          return config.AppSettings.Settings[key].Value;
      }
      catch 
      { 
        return string.Empty;
      }
    }

    /// <summary>
    /// Adds missing keys and overwrites existing ones, then saves once for all of them; null keys
    /// or site leave the file untouched. A key holding several values is stored as their
    /// comma-joined text, e.g. "1,2".
    /// </summary>
    public void SetAppSettingKeysInConfig(ISite site, System.Collections.Specialized.NameValueCollection keys) 
    {
        if ((keys == null) || (site == null))
            return;

        Configuration config = GetWebConfigurationForSite(site);
        string v;
        foreach (string sKey in keys.Keys)
        {
            v = keys[sKey];
            if (config.AppSettings.Settings[sKey] == null)
            {
                config.AppSettings.Settings.Add(sKey, v);
            }
            config.AppSettings.Settings[sKey].Value = v;
        }

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);
    }

    /// <summary>
    /// Adds the key if missing, sets its value, and saves; errors propagate.
    /// </summary>
    public bool SetAppSettingsKeyInConfig(ISite site, string key, string value)
    {
        Configuration config = GetWebConfigurationForSite(site);

        if (config.AppSettings.Settings[key] == null)
        {
            config.AppSettings.Settings.Add(key, value);
        }
        config.AppSettings.Settings[key].Value = value;

        config.Save(System.Configuration.ConfigurationSaveMode.Modified);
        return true;
    }

    /// <summary>
    /// Any failure to open the file or read the section returns false.
    /// </summary>
    public bool IsRoleManagerEnabled(ISite site)
    {
      try
      {
          Configuration config = GetWebConfigurationForSite(site);
          RoleManagerSection roleMgrConfig = (RoleManagerSection)config.GetSection("system.web/roleManager");
          return roleMgrConfig.Enabled;
      }
      catch 
      { 
          return false;
      }
    }

    /// <summary>
    /// Failures to open, change or save the configuration are swallowed.
    /// </summary>
    public void SetRoleManagerEnabled(ISite site, bool enabled)
    {
        try
        {
            Configuration config = GetWebConfigurationForSite(site);
            RoleManagerSection roleMgrConfig = (RoleManagerSection)config.GetSection("system.web/roleManager");
            roleMgrConfig.Enabled = enabled;
            config.Save(System.Configuration.ConfigurationSaveMode.Modified);
        }
        catch
        {
        }
    }

    /// <summary>
    /// Returns an empty string when the configuration or section can't be read.
    /// </summary>
    public string GetDefaultProviderForRoles(ISite site)
    {
      try
      {
          Configuration config = GetWebConfigurationForSite(site);
          RoleManagerSection roleMgrConfig = (RoleManagerSection)config.GetSection("system.web/roleManager");
          return roleMgrConfig.DefaultProvider;
      }
      catch { return string.Empty; }
    }

    /// <summary>
    /// Windows authentication takes precedence and returns the pseudo-name that
    /// SetDefaultMembershipProvider recognizes; otherwise the membership section's default provider
    /// name is returned.
    /// </summary>
    public string GetDefaultProviderForMembership(ISite site)
    {
        try
        {
            if (IsWindowsAuth(site))
                return "WindowsAuthentication";

            Configuration config = GetWebConfigurationForSite(site);
            MembershipSection section = (MembershipSection)config.GetSection("system.web/membership");
            return section.DefaultProvider;
        }
        catch { return string.Empty; }
    }

    public bool IsWindowsAuth(ISite site)
    {
        try
        {
            Configuration config = GetWebConfigurationForSite(site);
            AuthenticationSection section = (AuthenticationSection)config.GetSection("system.web/authentication");
            return (section.Mode == AuthenticationMode.Windows);
        }
        catch { return false; }
    }
  
    /// <summary>
    /// Case-insensitive substring test on the type name of the default membership provider; a
    /// missing provider entry raises inside the try and gives false.
    /// </summary>
    public bool IsActiveDirectoryProvider(ISite site)
    {
        try
        {
            Configuration config = GetWebConfigurationForSite(site);
            MembershipSection section = (MembershipSection)config.GetSection("system.web/membership");
            string type = section.Providers[section.DefaultProvider].Type;
            return type.ToLower().Contains("activedirectorymembershipprovider");
        }
        catch { return false; }
    }

    /// <summary>
    /// Same test as above, for the SQL membership provider type.
    /// </summary>
    public bool IsSqlServerProvider(ISite site)
    {
        try
        {
            Configuration config = GetWebConfigurationForSite(site);
            MembershipSection section = (MembershipSection)config.GetSection("system.web/membership");
            string type = section.Providers[section.DefaultProvider].Type;
            return type.ToLower().Contains("security.sqlmembershipprovider");
        }
        catch { return false; }
    }

    /// <summary>
    /// Compares the default role provider's name, case-insensitively, with the built-in
    /// Windows-token provider's name.
    /// </summary>
    public bool UseWindowsRoles(ISite site)
    {
        try
        {
            Configuration config = GetWebConfigurationForSite(site);
            RoleManagerSection section = (RoleManagerSection)config.GetSection("system.web/roleManager");
            return (section.DefaultProvider.ToLower() == "aspnetwindowstokenroleprovider");
        }
        catch { return false; }
    }

    /// <summary>
    /// For a value type, default(T) is not null and serves as the instance. For a reference type it
    /// is null, so a new T is created. The instance then fills itself from the opened
    /// configuration.
    /// </summary>
    public T GenerateObjectFromConfig<T>(ISite site) where T : IConfigInitializable, new()
    {
        Configuration config = GetWebConfigurationForSite(site);
        if (config == null)
            return default(T);

        T instance;
        if (default(T) != null)
            instance = default(T);
        else
            instance = new T();

        instance.LoadFromConfig(config);

        return instance;
    }

    /// <summary>
    /// Prefixes a missing leading slash, so "services" becomes "/services". The port becomes the
    /// ":80:" form that IIS server bindings use between address and host name. IISHelper supplies
    /// the physical folder under "/Root" of that site, and the folder's web.config is opened as a
    /// mapped file. Impersonation is undone in the finally block, whether or not opening succeeds.
    /// </summary>
    private Configuration GetWebConfigurationForSite(ISite site)
    {
        Configuration config = null;

        string path = site.Path;
        if (!path.StartsWith("/")) 
            path = string.Format("/{0}",path);
        bool doImpersonate = String.Compare(site.Host, Environment.MachineName, true) != 0;
        WindowsVistaImpersonation impersonator = new WindowsVistaImpersonation(doImpersonate);
        try
        {
            impersonator.Impersonate();
            string portString = string.Format(":{0}:", site.Port);
            // the configuration system cannot ask the web server (IISHelper's metabase) for the folder of the path, and
            // Mono's web configuration of another site is its own: the folder's web.config is opened as a file
            string physicalPath, status;
            if (!IISHelper.GetPhysicalPath(IISHelper.GetIISLocation(site.Host, portString, out status) + "/Root" + path, out physicalPath, out status))
                throw new ApplicationException(status);
            ExeConfigurationFileMap map = new ExeConfigurationFileMap();
            map.ExeConfigFilename = System.IO.Path.Combine(physicalPath, "web.config");
            config = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
        }
        catch (System.UnauthorizedAccessException ue) 
        {
          // When impersonating for another host, access failures are not retried. Locally, the
          // file is reopened through WebConfigurationManager for the virtual path.
          if (doImpersonate)
            throw new ApplicationException(ue.Message);
          try
          {
            config = WebConfigurationManager.OpenWebConfiguration(path); //using this for protected access on root directory web.config 
          }
          catch (Exception fe)
          {
            throw new ApplicationException(fe.Message);
          }
        }
        catch (Exception e)
        {
            throw new ApplicationException(e.Message);
        }
        finally
        {
            impersonator.UndoImpersonation();
        }
        
        return config;
    }
    
    /// <summary>
    /// Named service sites get the configuration of their &lt;location&gt; element when it exists;
    /// in all other cases, including a missing element, the site's whole file is returned.
    /// </summary>
    private Configuration GetWebConfiguration(ISite site)
    {
        bool doImpersonate = String.Compare(site.Host, Environment.MachineName, true) != 0;
        WindowsVistaImpersonation impersonator = new WindowsVistaImpersonation(doImpersonate);
        try
        {
            impersonator.Impersonate();
            
            if (site.Name != "" && site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
            {
                ConfigurationLocation location = FindLocation(site);
                if (location != null)
                    return location.OpenConfiguration();
            }
            return GetWebConfigurationForSite(site);
        }
        catch (Exception e)
        {
            throw new ApplicationException(e.Message);
        }
        finally
        {
            impersonator.UndoImpersonation();
        }
    }

    /// <summary>
    /// For service sites, the site name is appended to the path for the duration of the read, so
    /// the service's own folder is opened: "/services/" with name "Maps" becomes "/services/Maps".
    /// The returned collection includes rules inherited from parent files.
    /// </summary>
    private AuthorizationRuleCollection GetAuthorizationRules(ISite site)
    {
        string path = site.Path; //for restoring
        if (site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
            site.Path = site.Path + site.Name;

        Configuration config = GetWebConfigurationForSite(site);
        AuthorizationSection authSec = (AuthorizationSection)config.GetSection(S_AuthorizationSection);

        if (path != site.Path)
            site.Path = path;

        return authSec.Rules;

    }
    
    /// <summary>
    /// Rule order decides the result: the first rule naming all users ("*") or this principal as
    /// role or user wins. With no match, a new Deny rule that names nobody is returned; it is not
    /// part of any file.
    /// </summary>
    private AuthorizationRule GetRule(string principal, ISite site)
    {
      AuthorizationRuleCollection authRules = GetAuthorizationRules(site);
      foreach (AuthorizationRule rule in authRules)
      {
        if (rule.Users.Contains("*") || rule.Roles.Contains(principal) || rule.Users.Contains(principal))
          {
            return rule;
          }
      }
      return new AuthorizationRule(AuthorizationRuleAction.Deny);
    }
    
    /// <summary>
    /// Returns false only for a named service site whose &lt;location&gt; element is missing, so
    /// the caller can write it and retry; otherwise the rules are saved and true is returned.
    /// </summary>
    private bool SaveLocation(ConfigurationLocationCollection locations, ISite site, List<AuthorizationRule> rules)
    {
        if (site.Name != "" && site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()) && FindLocation(site) == null)
            return false;

        Configuration config = GetWebConfiguration(site);
        SaveRules(config, rules);

        return true;
    }

    /// <summary>
    /// First location whose path equals the site name under a case-sensitive String.Compare; null
    /// when none matches.
    /// </summary>
    private System.Configuration.ConfigurationLocation FindLocation(ISite site)
    {
        Configuration config = GetWebConfigurationForSite(site);
        ConfigurationLocationCollection locations = config.Locations;
        foreach (ConfigurationLocation loc in locations)
        {
            if (String.Compare(loc.Path, site.Name) != 0) continue;
            return loc;
        }

        return null;
    }
    
    /// <summary>
    /// A null list leaves the file untouched. Otherwise the rules are replaced in full, in the
    /// order given.
    /// </summary>
    private void SaveRules(Configuration cfg, List<AuthorizationRule> rules)
    {
        if (rules == null) return; // an empty list is saved too: the last rule removed
        AuthorizationSection authSection = (AuthorizationSection)cfg.GetSection(S_AuthorizationSection);

        // Mono: after Clear() of a collection that held rules, Add throws; rules are removed one by one
        while (authSection.Rules.Count > 0) authSection.Rules.RemoveAt(0);
        foreach (AuthorizationRule rule in rules)
        {
            authSection.Rules.Add(rule);
        }
        // Mono writes an emptied section only in full mode
        cfg.Save(rules.Count > 0 ? ConfigurationSaveMode.Modified : ConfigurationSaveMode.Full);
    }

    /// <summary>
    /// A present rule is dropped whole when it names the principal as a role or user, so &lt;allow
    /// roles="a,b"/&gt; disappears for "b" too when "a" is removed. Matches are collected first so
    /// the section's collection isn't changed while it is being enumerated. The file is saved even
    /// when nothing matched.
    /// </summary>
    private bool RemoveRule(Configuration config, string principal)
        {
            AuthorizationSection authSec = (AuthorizationSection)config.GetSection(S_AuthorizationSection);

            AuthorizationRuleCollection removeRules = new AuthorizationRuleCollection();
            foreach (AuthorizationRule rule in authSec.Rules)
            {
                if (!rule.ElementInformation.IsPresent)
                {
                    continue;
                }

                if (rule.Roles.Contains(principal) || rule.Users.Contains(principal))
                    removeRules.Add(rule);
            }

            foreach (AuthorizationRule rule in removeRules)
                authSec.Rules.Remove(rule);

            config.Save();

            return true;
        }
  
    /// <summary>
    /// Edits the file as XML and saves it directly, so Configuration objects opened earlier do not
    /// reflect the change. A &lt;location&gt; element with the given path is appended to the root
    /// when none exists. Each existing &lt;location&gt; child is expected to have a path attribute.
    /// </summary>
    private void WriteLocationSetting(string webConfigPath, string path)
    {
        XmlDocument xDoc = new XmlDocument();
        xDoc.Load(webConfigPath);

        XmlNode root = xDoc.SelectSingleNode("configuration");
        XmlNode locationNode = null;
        foreach (XmlNode node in root)
        {
            if (node.Name != "location") continue;
            if (node.Attributes["path"].Value == path)
            {
                locationNode = node;
                break;
            }
        }

        if (locationNode == null)
        {
            locationNode = xDoc.CreateElement("location");
            XmlAttribute att = xDoc.CreateAttribute("path");
            att.Value = path;
            locationNode.Attributes.Append(att);
            root.AppendChild(locationNode);
        }
        else
        {
            locationNode.Attributes["path"].Value = path;
        }

        xDoc.Save(webConfigPath);
    }


    /// <summary>
    /// Sets the section's impersonation flag and credentials; with encrypt, it is marked for
    /// protection by the DPAPI provider. WriteIdentitySection then writes it into the file. Write
    /// errors are returned through status with a false result, but errors from opening the
    /// configuration propagate.
    /// </summary>
    public bool SetIdentity(ISite site, bool isImpersonate, string userName, string password, bool encrypt, out string status)
    {
        Configuration config = GetWebConfigurationForSite(site);
        IdentitySection identity = (IdentitySection)config.GetSection("system.web/identity");

        identity.Impersonate = isImpersonate;
        identity.UserName = userName;
        identity.Password = password;

        if (encrypt)
        {
            if (!identity.SectionInformation.IsProtected)
                identity.SectionInformation.ProtectSection("DataProtectionConfigurationProvider");
        }
        bool result = true;
        status = string.Empty;
        try
        {
            // Mono saves none of the identity section's values (its IdentitySection.Unmerge does nothing) and fails on
            // the empty section it protects: the section is written into the file, encrypted by its provider
            WriteIdentitySection(config.FilePath, identity);
        }
        catch (Exception e)
        {
            status = e.Message;
            result = false;
        }

        return result;
    }

    /// <summary>
    /// Builds an &lt;identity&gt; element from the section's values. When the section has a
    /// protection provider, the element is encrypted and wrapped in a new &lt;identity&gt; carrying
    /// a configProtectionProvider attribute, which is the protected-section form the configuration
    /// system reads. The provider is set whenever the section is protected, so an identity already
    /// encrypted in the file is encrypted again even when encrypt is false. Any old
    /// &lt;identity&gt; under configuration/system.web is replaced; that element must exist.
    /// </summary>
    private void WriteIdentitySection(string webConfigPath, IdentitySection identity)
    {
        XmlDocument xDoc = new XmlDocument();
        xDoc.Load(webConfigPath);
        XmlElement section = xDoc.CreateElement("identity");
        section.SetAttribute("impersonate", identity.Impersonate ? "true" : "false");
        section.SetAttribute("userName", identity.UserName);
        section.SetAttribute("password", identity.Password);
        ProtectedConfigurationProvider provider = identity.SectionInformation.ProtectionProvider;
        if (provider != null)
        {
            XmlNode encrypted = provider.Encrypt(section);
            section = xDoc.CreateElement("identity");
            section.SetAttribute("configProtectionProvider", provider.Name);
            section.AppendChild(xDoc.ImportNode(encrypted, true));
        }

        XmlNode systemWeb = xDoc.SelectSingleNode("configuration/system.web");
        XmlNode oldSection = systemWeb.SelectSingleNode("identity");
        if (oldSection != null)
            systemWeb.RemoveChild(oldSection);
        systemWeb.AppendChild(section);
        xDoc.Save(webConfigPath);
    }

    /// <summary>
    /// Returns the values through the out parameters, decrypted by the configuration system when
    /// the section is protected. A failure to read or decrypt the section leaves the defaults and
    /// puts the message in status. Errors opening the configuration propagate.
    /// </summary>
    public bool GetIdentity(ISite site, out bool isImpersonate, out string username, out string password, out string status)
    {
        Configuration config = GetWebConfigurationForSite(site);
        isImpersonate = false;
        username = string.Empty;
        password = string.Empty;
        bool result = true;
        status = string.Empty;

        try
        {
            IdentitySection identity = (IdentitySection)config.GetSection("system.web/identity");
            isImpersonate = identity.Impersonate;
            username = identity.UserName;
            password = identity.Password;
        }
        catch (Exception e)
        {
            status = e.Message;
            result = false;
        }
        return result;
    }

    /// <summary>
    /// Empty when the pages section can't be obtained; otherwise the configured theme name, which
    /// may itself be empty.
    /// </summary>
    public string GetPageTheme(ISite site) {  
      Configuration config = GetWebConfigurationForSite(site);
      PagesSection pSection = (PagesSection)config.GetSection("system.web/pages");
      if (pSection != null) {
        return pSection.Theme;
      }
      return string.Empty;
    }// GetPageTheme

    /// <summary>
    /// The file is saved even when no pages section was found; Save with no argument writes only
    /// modified settings.
    /// </summary>
    public void SetPageTheme(ISite site, string themeName) { 
      Configuration config = GetWebConfigurationForSite(site);
      PagesSection pSection = (PagesSection)config.GetSection("system.web/pages");
      if (pSection != null) {
        pSection.Theme = themeName;
      }
      config.Save();
    } // SetPageTheme

}
