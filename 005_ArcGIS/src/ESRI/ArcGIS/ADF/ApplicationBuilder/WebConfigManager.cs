/*
 * Reads and rewrites the ASP.NET configuration of a site described by an ISite (host, port, path,
 * name): authorization rules, membership and role providers, authentication mode, SMTP,
 * appSettings, identity and page theme. It also installs a SQL provider schema and grants database
 * logins. Most methods open a fresh Configuration through GetWebConfigurationForSite, change one
 * section and save. Sites whose path contains the services virtual path share one web.config with
 * per-service location elements keyed by site name. WriteLocationSetting adds a missing location
 * element as raw XML, and FindLocation reopens the configuration so it can see it. Many getters
 * swallow exceptions and return false or an empty string.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices.ActiveDirectory;
using System.IO;
using System.Net.Configuration;
using System.Runtime.CompilerServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Web;
using System.Web.Configuration;
using System.Web.Management;
using System.Xml;
using Microsoft.Win32;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    /// <summary>
    /// Keeps no state between calls. Each operation reopens the configuration, so a change becomes
    /// visible to a later call only after it has been saved.
    /// </summary>
    class WebConfigManager : IWebConfigManager
    {
        #region IWebConfigManager Members

        /// <summary>
        /// Section path used with GetSection and ClearSection for the allow/deny rule list.
        /// </summary>
        private const string S_AuthorizationSection = "system.web/authorization";

        /// <summary>
        /// Deserializes the rules and tries to save them through SaveLocation. SaveLocation returns
        /// false only for a named service site that has no location element yet. In that case a
        /// location element for locationSitePath is written into webConfigFilePath and SaveLocation
        /// runs again, so the second call can find the new location and store the rules there. The
        /// second call's result is not checked. Any exception anywhere makes the method return
        /// false.
        /// </summary>
        public bool SaveLocationsAndRulesToWebConfigFile(ISite webSite, string locationSitePath, string webConfigFilePath, List<SerializableAuthorizationRule> serializedRules)
        {
            bool success = true;
            try
            {
                List<AuthorizationRule> rules = SerializationHelper.GetDeserializedListOfAuthorizationRules(serializedRules);
                Configuration config = GetWebConfigurationForSite(webSite);
                ConfigurationLocationCollection locations = config.Locations;
                if (!SaveLocation(config.Locations, webSite, rules))
                {
                    WriteLocationSetting(webConfigFilePath, locationSitePath);
                    config = GetWebConfigurationForSite(webSite);
                    SaveLocation(config.Locations, webSite, rules);
                }
            }
            catch (Exception)
            {
                success = false;
            }
            return success;
        }

        /// <summary>
        /// Probes write access by actually saving. ForceSave makes Save write appSettings even when
        /// nothing changed, so an access failure surfaces as an exception. A successful save
        /// returns true and any failure returns false.
        /// </summary>
        public bool CanEditWebConfig(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                ConfigurationSection section = config.GetSection("appSettings");
                if (section != null)
                    section.SectionInformation.ForceSave = true;
                config.Save();
                return true;
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Performs the same forced save of appSettings as CanEditWebConfig. Rewriting web.config
        /// causes ASP.NET to restart the application. Failures are ignored, so the caller gets no
        /// sign that the restart did not happen.
        /// </summary>
        public void RestartSite(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                ConfigurationSection section = config.GetSection("appSettings");
                if (section != null)
                    section.SectionInformation.ForceSave = true;
                config.Save();
            }
            catch { }
        }

        /// <summary>
        /// Returns true when the first rule GetRule finds is Allow. When no rule matches, GetRule
        /// returns a new Deny rule, so a principal that appears nowhere is reported as not
        /// permitted.
        /// </summary>
        public bool CheckPermission(string principal, ISite site, string operation)
        {
            return GetRule(principal, site).Action == AuthorizationRuleAction.Allow;
        }

        /// <summary>
        /// Wraps the principal as a role in a rule with the requested action.
        /// RuleUpdatesDescendants then reports whether some descendant location holds the opposite
        /// rule for it.
        /// </summary>
        public bool CheckForDescendantsWithDifferentPermissions(string principal, ISite site, AuthorizationRuleAction action)
        {
            AuthorizationRule rule = new AuthorizationRule(action);
            rule.Roles.Add(principal);
            return RuleUpdatesDescendants(rule, site);
        }

        /// <summary>
        /// Does nothing when the effective rule already has the requested action and names the
        /// principal explicitly. Otherwise the principal's own rules are removed, and for service
        /// sites so are "*" rules in descendant locations. After that the rule is evaluated again.
        /// Example: "editors" is covered only by a "*" Allow rule and Allow is requested. The first
        /// check fails because "editors" is not listed, cleanup runs, and GetRule again returns the
        /// "*" Allow rule, so no explicit rule is added.
        /// </summary>
        public void UpdatePermissions(string principal, ISite site, AuthorizationRuleAction action)
        {
            AuthorizationRule allowRule = GetRule(principal, site);
            if (allowRule.Action == action)
            {
                if ((allowRule.Users.Contains(principal) || allowRule.Roles.Contains(principal)))
                {
                    return;
                }
            }
            CleanUpRules(principal, site);
            AuthorizationRule updatedRule = GetRule(principal, site);
            if (updatedRule.Action == action)
            {
                return;
            }
            AddRule(principal, site, action);
        }

        /// <summary>
        /// Handles only the first location whose path contains locationSitePath, because the loop
        /// returns as soon as it reaches RemoveRule. When descendantsOnly is set, the location
        /// equal to locationSitePath is skipped. If no location qualifies, the method returns true
        /// without saving anything.
        /// </summary>
        private bool RemoveServiceRulesForPrincipal(ISite website, string locationSitePath, string principal, bool descendantsOnly)
        {
            Configuration configSite = GetWebConfigurationForSite(website);
            ConfigurationLocationCollection locations = configSite.Locations;
            foreach (ConfigurationLocation location in locations)
            {
                if (!location.Path.Contains(locationSitePath))
                    continue;
                if (descendantsOnly)
                {
                    if (location.Path == locationSitePath)
                        continue;
                }
                Configuration config = location.OpenConfiguration();
                return RemoveRule(config, principal);
            }
            return true;
        }

        #endregion

        /// <summary>
        /// The order matters. For a service site, "*" rules are first removed from descendant
        /// locations only, then the principal's own rules are removed. The method always returns
        /// true, whatever the removals did.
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
        /// Builds the rule with the opposite action and the same roles and users. It then looks for
        /// an identical rule declared in a descendant location. Example: Allow for roles "a,b"
        /// becomes Deny for roles "a" and "b". Roles.ToString() yields the comma-joined list, which
        /// Split turns back into single names. A rule counts as a match only when its GetHashCode
        /// equals that of the opposite rule.
        /// </summary>
        private bool RuleUpdatesDescendants(AuthorizationRule rule, ISite site)
        {
            bool isRuleUpdated = false;
            Configuration configSite = GetWebConfigurationForSite(site);
            bool descendantsCheckSite = false;
            // An empty name stands for the services root, so every location is treated as a
            // descendant.
            if (String.IsNullOrEmpty(site.Name)) descendantsCheckSite = true;
            AuthorizationRule newRule = new AuthorizationRule((AuthorizationRuleAction)(rule.Action == AuthorizationRuleAction.Allow ? AuthorizationRuleAction.Deny : AuthorizationRuleAction.Allow));
            if (rule.Roles.Count > 0)
                newRule.Roles.AddRange(rule.Roles.ToString().Split(',')); // Note: the Split method just creates an array, it does not change the state of the rule, or Add values directly to it.
            if (rule.Users.Count > 0)
                newRule.Users.AddRange(rule.Users.ToString().Split(','));
            ConfigurationLocationCollection locations = configSite.Locations;

            foreach (ConfigurationLocation location in locations)
            {
                // Stops scanning further locations as soon as one conflicting rule has been found.
                if (isRuleUpdated)
                {
                    break;
                }

                // Only locations whose path ends with the site name are checked. EndsWith with an
                // empty name is true for every path.
                if (!location.Path.EndsWith(site.Name) && !descendantsCheckSite)
                    continue;
                // The site's own location is not a descendant and is skipped.
                if (location.Path == site.Name)
                    continue;

                Configuration config = location.OpenConfiguration();
                AuthorizationSection authSection = (AuthorizationSection)config.GetSection(S_AuthorizationSection);
                foreach (AuthorizationRule r in authSection.Rules)
                {
                    // IsPresent is false for rules inherited from a parent configuration, so only
                    // rules written at this location are compared.
                    if (!r.ElementInformation.IsPresent)
                        continue;
                    if (r.GetHashCode() != newRule.GetHashCode())
                        continue;
                    isRuleUpdated = true;
                    break;
                }
            }

            return isRuleUpdated;
        }

        /// <summary>
        /// "*" (all users) and "?" (anonymous users) are user wildcards, so they go into Users. Any
        /// other principal is stored as a role.
        /// </summary>
        private void AddRule(string principal, ISite site, AuthorizationRuleAction action)
        {
            AuthorizationRule newRule = new AuthorizationRule(action);
            if (principal == "*" || principal == "?")
                newRule.Users.Add(principal);
            else
                newRule.Roles.Add(principal);

            Configuration configSite = null;
            // A named service site gets its rule inside its location element, not in the shared
            // root section of the services web.config.
            if (!string.IsNullOrEmpty(site.Name) && site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
            {
                ConfigurationLocation location = FindLocation(site);
                if (location == null)
                {
                    // Derives the services web.config path from the running application's folder
                    // by replacing every "manager" with "services" in the lowercased path.
                    // Example: "c:\sites\manager\" becomes "c:\sites\services\web.config". After
                    // writing, FindLocation reopens the configuration so the new element is
                    // visible.
                    WriteLocationSetting(HttpRuntime.AppDomainAppPath.ToLower().Replace("manager", "services") + "web.config", site.Name);
                    location = FindLocation(site);
                }
                configSite = location.OpenConfiguration();
            }
            else
            {
                configSite = GetWebConfigurationForSite(site);
            }
            AddRule(configSite, newRule);
        }

        /// <summary>
        /// Allow rules are placed in front of the existing rules and deny rules are appended at the
        /// end. This matters because ASP.NET applies the first rule that matches.
        /// </summary>
        private void AddRule(Configuration config, AuthorizationRule rule)
        {
            try
            {
                AuthorizationSection AuthSection = (AuthorizationSection)config.GetSection(S_AuthorizationSection);
                if (rule.Action == AuthorizationRuleAction.Allow)
                {
                    // insert allow elements before the existing elements
                    AuthorizationRuleCollection rules = new AuthorizationRuleCollection();
                    rules.Add(rule);
                    foreach (AuthorizationRule alreadyRule in AuthSection.Rules)
                    {
                        // Inherited rules are left out so they are not copied into this file as
                        // local rules.
                        if (!alreadyRule.ElementInformation.IsPresent)
                            continue;
                        rules.Add(alreadyRule);
                    }
                    AuthSection.Rules.Clear();
                    foreach (AuthorizationRule alreadyRule in rules)
                        AuthSection.Rules.Add(alreadyRule);
                }
                else
                {
                    AuthSection.Rules.Add(rule);
                }
                // Any failure, including during Save, is rethrown as an ApplicationException
                // carrying only the original message.
                config.Save();
            }
            catch (Exception ex) { throw new ApplicationException(ex.Message); }
        }

        /// <summary>
        /// Service sites keep their rules in location elements, while other applications keep them
        /// in their own web.config section, so each kind needs its own removal routine.
        /// </summary>
        private bool RemoveRuleForPrincipal(ISite website, string principal, bool descendantsOnly)
        {
            if (website.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
                return RemoveServiceRulesForPrincipal(website, principal, descendantsOnly);
            else
                return RemoveApplicationRulesForPrincipal(website, principal);
        }

        /// <summary>
        /// Removes every rule declared in the application's own file that names the principal.
        /// </summary>
        private bool RemoveApplicationRulesForPrincipal(ISite website, string principal)
        {
            Configuration configSite = GetWebConfigurationForSite(website);
            return RemoveRule(configSite, principal);
        }

        /// <summary>
        /// Removes the principal's rules from the locations that belong to the site. When the site
        /// name is empty (the services root) and the principal is not "*", the root section is
        /// cleaned first and every location is visited. For "*" with an empty name the root section
        /// is left alone. Locations are still all visited, because EndsWith("") is true for every
        /// path.
        /// </summary>
        private bool RemoveServiceRulesForPrincipal(ISite website, string principal, bool descendantsOnly)
        {
            Configuration configSite = GetWebConfigurationForSite(website);
            bool sitecheck = false;
            if (String.IsNullOrEmpty(website.Name) && principal != "*")
            {
                RemoveRule(configSite, principal);
                sitecheck = true;
            }
            ConfigurationLocationCollection locations = configSite.Locations;

            foreach (ConfigurationLocation location in locations)
            {
                if (!location.Path.EndsWith(website.Name) && !sitecheck)
                    continue;
                // With descendantsOnly set, the site's own location keeps its rules and only
                // deeper locations are cleaned.
                if (descendantsOnly)
                {
                    if (location.Path == website.Name)
                        continue;
                }
                Configuration config = location.OpenConfiguration();
                RemoveRule(config, principal);
            }

            return true;
        }

        /// <summary>
        /// Replaces the authorization rules declared in the site's own file with the given list. An
        /// empty or null list leaves the file unchanged because SaveRules returns early. The method
        /// always returns true.
        /// </summary>
        public bool SaveRulesForWebApplication(ISite site, List<SerializableAuthorizationRule> serializedRules)
        {
            List<AuthorizationRule> rules = SerializationHelper.GetDeserializedListOfAuthorizationRules(serializedRules);


            Configuration config = GetWebConfigurationForSite(site);
            SaveRules(config, rules);

            return true;
        }

        /// <summary>
        /// Returns the effective rules, inherited ones included, after dropping any rule that
        /// contradicts an earlier one for the same principals. This mirrors first-match evaluation.
        /// Example: "allow roles=a" followed by "deny roles=a". The deny rule's opposite is "allow
        /// roles=a", which is already in the list, so the deny rule is dropped. Both Contains
        /// checks rely on AuthorizationRule equality.
        /// </summary>
        public List<SerializableAuthorizationRule> GetRulesForWebApplication(ISite site)
        {

            List<AuthorizationRule> rules = new List<AuthorizationRule>();
            AuthorizationRuleCollection collection = GetAuthorizationRules(site);

            AuthorizationRule newRule = null;
            foreach (AuthorizationRule r in collection)
            {
                if (rules.Contains(r))
                    continue;
                newRule = new AuthorizationRule((AuthorizationRuleAction)(r.Action == AuthorizationRuleAction.Allow ? AuthorizationRuleAction.Deny : AuthorizationRuleAction.Allow));
                if (r.Roles.Count > 0)
                    newRule.Roles.AddRange(r.Roles.ToString().Split(','));
                if (r.Users.Count > 0)
                    newRule.Users.AddRange(r.Users.ToString().Split(','));
                if (!rules.Contains(newRule))
                    rules.Add(r);
            }

            List<SerializableAuthorizationRule> rulesAsText = SerializationHelper.GetSerializedListOfAuthorizationRules(rules);
            return rulesAsText;
        }

        /// <summary>
        /// Lists only providers declared at this level, and leaves out the built-in SQL membership
        /// provider by a case-insensitive name check. The description comes from the provider's
        /// "description" parameter and is null when that parameter is absent.
        /// </summary>
        public List<ProviderListItem> GetCustomMembershipProviders(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            MembershipSection membershipSection = (MembershipSection)config.GetSection("system.web/membership");
            ProviderSettingsCollection providers = membershipSection.Providers;
            List<ProviderListItem> result = new List<ProviderListItem>();
            foreach (ProviderSettings ps in providers)
            {
                if (!ps.ElementInformation.IsPresent)
                    continue;
                if (ps.Name.ToLower() == "aspnetsqlmembershipprovider")
                    continue;
                result.Add(new ProviderListItem(ps.Name, ps.Parameters["description"], ps.Type));
            }
            return result;
        }

        /// <summary>
        /// Hands the opened configuration to MembershipInfo, which reads the values it needs from
        /// it.
        /// </summary>
        public MembershipInfo GetDefaultMembershipProvider(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            MembershipInfo mInfo = new MembershipInfo(config);
            return mInfo;
        }

        /// <summary>
        /// Hands the opened configuration to RoleInfo, which reads the values it needs from it.
        /// </summary>
        public RoleInfo GetDefaultRoleProvider(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            RoleInfo rInfo = new RoleInfo(config);
            return rInfo;
        }

        /// <summary>
        /// Hands the opened configuration to SmtpInfo, which reads the values it needs from it.
        /// </summary>
        public SmtpInfo GetSmtpSettings(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            SmtpInfo smtp = new SmtpInfo(config);
            return smtp;
        }

        /// <summary>
        /// Installs the provider schema first. Only then does it connect with the full connection
        /// string and grant database access to the account that will use it. A schema install
        /// failure stops the method before any grants are made. Errors inside the individual grant
        /// helpers are swallowed, so only connection and setup failures reach the caller as
        /// ApplicationException.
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
                    if (connectionString.UseTrusted) //need to check if user uses Trusted connection, not just if he's on a local or remote machine.
                    {
                        // With a trusted connection to a local server, the web application
                        // connects as its own Windows account. Both the Network Service account
                        // and the local ASPNET account are granted access.
                        if (connectionString.IsLocal)
                        {
                            // this works for all types of NetworkService
                            SecurityIdentifier IDWellKnown = new SecurityIdentifier(WellKnownSidType.NetworkServiceSid, null);
                            // Translating the well-known SID gives the account name as the
                            // operating system spells it, rather than a hard-coded English name.
                            NTAccount NetworkServiceAccount = IDWellKnown.Translate(typeof(NTAccount)) as NTAccount;
                            string UserName = String.Format(@"{0}",
                                NetworkServiceAccount.Value);
                            ConfigureSchemaForUser(UserName, conn, features);
                            string accountName = Environment.MachineName + @"\ASPNET";
                            ConfigureSchemaForUser(accountName, conn, features);//this may not exist, ASPNET occasionally is one, Ok on Windows 7
                        }
                        else if (!connectionString.IsLocal)
                        {
                            // A service running as Network Service reaches a remote SQL Server as
                            // the computer account, written "MACHINE$". On a domain member it is
                            // "DOMAIN\MACHINE$". GetDomainName returns the machine name itself
                            // when no parent name is found, and then the short form is kept.
                            string domainName = GetDomainName(System.Environment.MachineName);
                            string accountName = System.Environment.MachineName + "$";
                            if (domainName != System.Environment.MachineName)
                                accountName = string.Format(@"{0}\{1}$", domainName, System.Environment.MachineName);

                            ConfigureSchemaForUser(accountName, conn, features);
                        }
                    }
                    else
                    {
                        // With SQL authentication, only the login named in the connection string
                        // is configured.
                        ConfigureSchemaForUser(connectionString.Username, conn, features);
                    }
                }
                catch (Exception ex)
                {
                    throw new ApplicationException(ex.Message);
                }
                finally
                {
                    conn.Close();
                }
            }
        }

        #region Private methods for CreateDB

        /// <summary>
        /// Installs the schema using only the server and catalog, not the rest of the connection
        /// string. Any failure is rethrown as ApplicationException with the original message.
        /// </summary>
        private void InstallProviderSchema(ConnectionStringInfo connectionString, SqlFeatures features)
        {
            try
            {
                string server = connectionString.Server;
                string catalog = connectionString.Catalog;
                SqlServices.Install(server, catalog, features);
            }
            catch (Exception ex)
            {
                throw new ApplicationException(ex.Message);
            }
        }

        /// <summary>
        /// Adds the database user, then a role membership matching the feature. Because the feature
        /// is compared with ==, a combined value such as Membership | RoleManager matches neither
        /// branch, and only the user is added.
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
        /// Gives the user full access to the membership schema objects through that schema's
        /// database role. The connection is reopened if it was closed, the user name is passed as a
        /// parameter, and errors are ignored.
        /// </summary>
        private void AddToMembershipDBRole(string userName, SqlConnection conn)
        {
            try
            {
                if (!(conn.State == ConnectionState.Open)) conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandText = "exec sp_addrolemember N'aspnet_Membership_FullAccess', @userName";
                cmd.Parameters.AddWithValue("@userName", userName);
                cmd.ExecuteNonQuery();
            }
            catch { }
        }

        /// <summary>
        /// Same as AddToMembershipDBRole, but for the role manager schema's full-access database
        /// role.
        /// </summary>
        private void AddToRolesDBRole(string userName, SqlConnection conn)
        {
            try
            {
                if (!(conn.State == ConnectionState.Open)) conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandText = "exec sp_addrolemember N'aspnet_Roles_FullAccess', @userName";
                cmd.Parameters.AddWithValue("@userName", userName);
                cmd.ExecuteNonQuery();
            }
            catch { }
        }

        /// <summary>
        /// Creates a Windows login only when syslogins has none with that name, then grants access
        /// to the current database. Both commands share one try block. If the first fails the
        /// second never runs, and any error, such as the user already existing in the database, is
        /// discarded.
        /// </summary>
        private void AddDBUser(string userName, SqlConnection conn)
        {
            try
            {
                if (!(conn.State == ConnectionState.Open)) conn.Open();
                SqlCommand cmd = conn.CreateCommand();
                cmd.CommandText = "if not exists (select * from master.dbo.syslogins where loginname = @userName) EXEC sp_grantlogin @userName";
                cmd.Parameters.AddWithValue("@userName", userName);
                cmd.ExecuteNonQuery();
                cmd = conn.CreateCommand();
                cmd.CommandText = "exec sp_grantdbaccess @userName";
                cmd.Parameters.AddWithValue("@userName", userName);
                cmd.ExecuteNonQuery();
            }
            catch { }
        }

        #endregion

        /// <summary>
        /// Lists role providers declared at this level, leaving out the built-in Windows token and
        /// SQL role providers by case-insensitive name.
        /// </summary>
        public List<ProviderListItem> GetCustomRoleProviders(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            RoleManagerSection roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");
            ProviderSettingsCollection providers = roleSection.Providers;
            List<ProviderListItem> result = new List<ProviderListItem>();

            foreach (ProviderSettings ps in providers)
            {
                if (!ps.ElementInformation.IsPresent)
                    continue;
                if (ps.Name.ToLower() == "aspnetwindowstokenroleprovider" || ps.Name.ToLower() == "aspnetsqlroleprovider")
                    continue;
                result.Add(new ProviderListItem(ps.Name, ps.Parameters["description"], ps.Type));
            }
            return result;
        }

        /// <summary>
        /// Binds to the computer through the WinNT directory provider and uses its parent's name,
        /// which is the domain or workgroup. It falls back to the machine name when the parent or
        /// its name is missing.
        /// </summary>
        private static string GetDomainName(string machineName)
        {
            string domainName = machineName;
            System.DirectoryServices.DirectoryEntry entry = new System.DirectoryServices.DirectoryEntry();
            entry.Path = "WinNT://" + machineName;
            if (entry.Parent != null && !string.IsNullOrEmpty(entry.Parent.Name))
                domainName = entry.Parent.Name;
            return domainName;
        }

        /// <summary>
        /// Selects the default role provider, enables the role manager and, when a connection
        /// string is given, points the provider at it. Example: defaultProvider
        /// "AspNetSqlRoleProvider" with a non-empty connection string sets that provider's
        /// connectionStringName and a fixed applicationName. The entry under connectionStringName
        /// is replaced, and then the file is saved. The provider entry must already exist in the
        /// effective Providers collection for these parameter writes to work.
        /// </summary>
        public bool SetDefaultRoleProvider(ISite site, string defaultProvider, string connectionStringName, string connectionString)
        {
            Configuration config = GetWebConfigurationForSite(site);

            RoleManagerSection roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");

            bool hasCustomRoleProvider = false;
            foreach (ProviderSettings ps in roleSection.Providers)
            {
                if (ps.ElementInformation.IsPresent && ps.Name.ToLower() != "aspnetwindowstokenroleprovider" && ps.Name.ToLower() != "aspnetsqlroleprovider")
                {
                    hasCustomRoleProvider = true;
                    break;
                }
            }
            // When the file declares no custom role provider, the local roleManager section is
            // removed and the section is fetched again. Later settings then start from the
            // inherited values instead of old local ones.
            if (!hasCustomRoleProvider)
            {
                ClearSection(config, "system.web/roleManager");
                roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");
            }

            // The Windows token provider needs no database, so its connection string entry is
            // dropped.
            if (defaultProvider.ToLower().Contains("aspnetwindowstoken"))
                config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);


            roleSection.DefaultProvider = defaultProvider;
            roleSection.Enabled = true;// set this as enabled by default, don't need to call 'SetRoleManagerEnabled'

            if (!String.IsNullOrEmpty(connectionString))
            {
                roleSection.Providers[roleSection.DefaultProvider].Parameters["connectionStringName"] = connectionStringName;
                roleSection.Providers[roleSection.DefaultProvider].Parameters["applicationName"] = "esriags";
                // Removing before adding replaces an existing entry with the same name instead of
                // creating a duplicate.
                config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);
                config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings(connectionStringName, connectionString));
            }

            config.Save(ConfigurationSaveMode.Modified);
            return true;
        }

        /// <summary>
        /// When SMTP is disabled, the local smtp element is removed from mailSettings. Otherwise
        /// the server, credentials, port and sender are written and the section is encrypted.
        /// Example: port "25" is converted to 25. A non-numeric port string makes Convert.ToInt32
        /// throw out of the method.
        /// </summary>
        public bool SetSmtpSettings(ISite site, SmtpInfo smtpInfo)
        {
            Configuration config = GetWebConfigurationForSite(site);

            if (!smtpInfo.Enabled)
            {
                ConfigurationSectionGroup mailGroup = config.GetSectionGroup("system.net/mailSettings");
                if (mailGroup != null)
                    mailGroup.Sections.Remove("smtp");
                config.Save(ConfigurationSaveMode.Modified);
                return true;
            }

            ConfigurationSection section = config.GetSection("system.net/mailSettings/smtp");
            SmtpSection smtp = section as SmtpSection; // cast will fail on access denied
            if (smtp == null) return true;

            smtp.Network.Host = smtpInfo.Server;
            smtp.Network.UserName = smtpInfo.Username;
            smtp.Network.Password = smtpInfo.Password;
            smtp.Network.Port = Convert.ToInt32(smtpInfo.Port);
            smtp.From = smtpInfo.FromAddress;
            // The DPAPI-based provider encrypts the section, password included, with keys tied to
            // this machine, so the saved file does not hold the credentials in plain text.
            section.SectionInformation.ProtectSection("DataProtectionConfigurationProvider");
            config.Save(ConfigurationSaveMode.Modified);
            return true;
        }

        /// <summary>
        /// Case-insensitive substring test against the services virtual path. An empty or null path
        /// also counts as a service site.
        /// </summary>
        private static bool IsService(ISite site)
        {
            string SitePath = AGSInstanceUtil.GetServicesVirtualPath().ToLower();
            if (String.IsNullOrEmpty(site.Path)) return true;
            return site.Path.ToLower().Contains(SitePath) ||
                                        site.Path.ToLower() == SitePath;
        }

        /// <summary>
        /// Case-insensitive substring test against the REST virtual path. An empty or null path
        /// also counts as a match.
        /// </summary>
        private static bool IsRest(ISite site)
        {
            string SitePath = AGSInstanceUtil.GetRestVirtualPath().ToLower();
            if (String.IsNullOrEmpty(site.Path)) return true;
            return site.Path.ToLower().Contains(SitePath) ||
                                        site.Path.ToLower() == SitePath;
        }

        /// <summary>
        /// Case-insensitive substring test against the tokens virtual path. An empty or null path
        /// also counts as a match.
        /// </summary>
        private static bool IsToken(ISite site)
        {
            string SitePath = AGSInstanceUtil.GetTokensVirtualPath().ToLower();
            if (String.IsNullOrEmpty(site.Path)) return true;
            return site.Path.ToLower().Contains(SitePath) ||
                                        site.Path.ToLower() == SitePath;
        }

        /// <summary>
        /// Removes the connection string, membership, role manager, authorization and
        /// authentication sections from the site's own file, so it falls back to inherited
        /// settings. Sections that are absent or read-only are skipped by ClearSection. The method
        /// always returns true.
        /// </summary>
        public bool RemoveAllSecuritySettings(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            ClearSection(config, "connectionStrings");
            ClearSection(config, "system.web/membership");
            ClearSection(config, "system.web/roleManager");
            ClearSection(config, S_AuthorizationSection);
            ClearSection(config, "system.web/authentication");
            config.Save(ConfigurationSaveMode.Modified);
            return true;
        }

        /// <summary>
        /// The target is opened through GetWebConfiguration, so a named service site with an
        /// existing location element receives the settings inside that location. Provider settings
        /// are always copied. Authentication and SMTP are copied only to ordinary applications.
        /// Service, REST and token sites instead get their local authentication section removed.
        /// </summary>
        public bool CopySecuritySettings(ISite fromSite, ISite toSite)
        {
            Configuration fromConfig = GetWebConfigurationForSite(fromSite);
            Configuration toConfig = GetWebConfiguration(toSite);
            CopySection(fromConfig, toConfig, "connectionStrings");
            CopySection(fromConfig, toConfig, "system.web/membership");
            CopySection(fromConfig, toConfig, "system.web/roleManager");

            if (!IsService(toSite) && !IsRest(toSite) && !IsToken(toSite))
            {
                CopySection(fromConfig, toConfig, "system.web/authentication");
                CopySection(fromConfig, toConfig, "system.net/mailSettings/smtp");
            }
            else
            {
                ClearSection(toConfig, "system.web/authentication");
            }
            // A host differing from the machine name, ignoring case, counts as remote. Example:
            // Host "localhost" on machine "WEB1" is treated as remote.
            bool isRemote = !(string.Compare(toSite.Host, System.Environment.MachineName, true) == 0);
            using (WindowsVistaImpersonation WindowsVistaImpersonation = new WindowsVistaImpersonation(isRemote))
            {
                WindowsVistaImpersonation.Impersonate();
                toConfig.Save(ConfigurationSaveMode.Modified);
            }
            return true;
        }

        /// <summary>
        /// Clears the target section first and then copies the source section's raw XML into it. If
        /// the source section is null or the target is read-only, the target stays cleared rather
        /// than keeping its old contents.
        /// </summary>
        private void CopySection(Configuration fromCfg, Configuration toCfg, string sectionName)
        {
            if (fromCfg == null || toCfg == null) return;
            ClearSection(toCfg, sectionName);

            ConfigurationSection fromSection = fromCfg.GetSection(sectionName);
            if (fromSection == null) return;

            ConfigurationSection toSection = toCfg.GetSection(sectionName);
            if (toSection.IsReadOnly()) return;

            toSection.SectionInformation.SetRawXml(fromSection.SectionInformation.GetRawXml());
        }

        /// <summary>
        /// Splits the path on "/". A single name removes a top-level section. Otherwise only the
        /// first two parts are used: the group, then the section inside it. Example:
        /// "system.web/membership" asks group "system.web" to remove "membership".
        /// "system.net/mailSettings/smtp" asks group "system.net" to remove "mailSettings".
        /// </summary>
        private void ClearSection(Configuration cfg, string sectionName)
        {
            if (cfg == null) return; // provide a bit of protection

            string[] nameArray = sectionName.Split("/".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

            if (nameArray.Length == 1) // not a section group 
            {
                ConfigurationSection section = cfg.GetSection(sectionName);
                if (section == null || section.IsReadOnly()) return;
                cfg.Sections.Remove(section.SectionInformation.Name);
            }
            else // a section group
            {
                ConfigurationSectionGroup group = cfg.GetSectionGroup(nameArray[0]);
                if (group == null) return;
                group.Sections.Remove(nameArray[1]);
            }
        }

        /// <summary>
        /// Works like SetDefaultRoleProvider for membership. The pseudo-provider
        /// "WindowsAuthentication", matched case-insensitively, is the name
        /// GetDefaultProviderForMembership reports under Windows authentication. For it, only the
        /// connection string is removed and the default provider is left unchanged.
        /// </summary>
        public bool SetDefaultMembershipProvider(ISite site, string defaultProvider, string connectionStringName, string connectionString)
        {
            Configuration config = GetWebConfigurationForSite(site);


            MembershipSection memberSection = (MembershipSection)config.GetSection("system.web/membership");

            bool hasCustomProvider = false;
            foreach (ProviderSettings ps in memberSection.Providers)
            {
                if (ps.ElementInformation.IsPresent && ps.Name.ToLower() != "aspnetsqlmembershipprovider")
                {
                    hasCustomProvider = true;
                    break;
                }
            }
            // With no custom provider declared locally, the local membership section is removed
            // and fetched again, so the new default is written over inherited values.
            if (!hasCustomProvider)
            {
                ClearSection(config, "system.web/membership");
                memberSection = (MembershipSection)config.GetSection("system.web/membership");
            }

            if (defaultProvider.ToLower() == "windowsauthentication")
            {
                config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);
                config.Save(ConfigurationSaveMode.Modified);
                return true;
            }
            memberSection.DefaultProvider = defaultProvider;
            if (!String.IsNullOrEmpty(connectionString))
            {
                memberSection.Providers[memberSection.DefaultProvider].Parameters["connectionStringName"] = connectionStringName;
                memberSection.Providers[memberSection.DefaultProvider].Parameters["applicationName"] = "esriags";
                config.ConnectionStrings.ConnectionStrings.Remove(connectionStringName);
                config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings(connectionStringName, connectionString));
            }

            config.Save(ConfigurationSaveMode.Modified);
            return true;
        }

        /// <summary>
        /// Removes the local authentication section and writes a fresh one. The mode is either
        /// Windows, or Forms with cookie path "/" and login page "login.aspx".
        /// </summary>
        public bool SetAuthenticationInConfig(ISite site, bool isWindowsAuth)
        {
            Configuration config = GetWebConfigurationForSite(site);
            ClearSection(config, "system.web/authentication");
            AuthenticationSection aSection = (AuthenticationSection)config.GetSection("system.web/authentication");
            if (isWindowsAuth)
            {
                aSection.Mode = AuthenticationMode.Windows;
            }
            else
            {
                aSection.Mode = AuthenticationMode.Forms;
                aSection.Forms.Path = "/";
                aSection.Forms.LoginUrl = "login.aspx";
            }
            config.Save(ConfigurationSaveMode.Modified);
            return true;
        }

        /// <summary>
        /// A missing key makes the indexer return null, so reading Value throws and the method
        /// returns an empty string. A configuration that cannot be opened gives the same result.
        /// </summary>
        public string GetAppSettingsKeyFromConfig(ISite site, string key)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                return config.AppSettings.Settings[key].Value;
            }
            catch { }
            return string.Empty;
        }

        /// <summary>
        /// Adds each missing key and overwrites existing ones, then saves once for the whole batch.
        /// A null collection or site makes the method return without touching the file.
        /// </summary>
        public void SetAppSettingKeysInConfig(ISite site, NameValueCollection keys)
        {
            if (keys == null || site == null)
                return;
            Configuration config = GetWebConfigurationForSite(site);
            string sVal;
            foreach (string sKeyName in keys.Keys)
            {
                sVal = keys[sKeyName];
                if (config.AppSettings.Settings[sKeyName] == null)
                {
                    config.AppSettings.Settings.Add(sKeyName, sVal);
                }
                config.AppSettings.Settings[sKeyName].Value = sVal;
            }
            config.Save(ConfigurationSaveMode.Modified);
        }

        /// <summary>
        /// Adds the key if missing, sets its value and saves. Unlike the batch version, open and
        /// save errors propagate to the caller.
        /// </summary>
        public bool SetAppSettingsKeyInConfig(ISite site, string key, string value)
        {
            Configuration config = GetWebConfigurationForSite(site);
            if (config.AppSettings.Settings[key] == null)
            {
                config.AppSettings.Settings.Add(key, value);
            }
            config.AppSettings.Settings[key].Value = value;
            config.Save(ConfigurationSaveMode.Modified);
            return true;
        }

        /// <summary>
        /// Reports the effective role manager flag, inherited values included. Any error reads as
        /// false.
        /// </summary>
        public bool IsRoleManagerEnabled(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                RoleManagerSection roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");
                return roleSection.Enabled;
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Sets the flag and saves. Failures are silently ignored.
        /// </summary>
        public void SetRoleManagerEnabled(ISite site, bool enabled)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                RoleManagerSection roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");
                roleSection.Enabled = enabled;
                config.Save(ConfigurationSaveMode.Modified);
            }
            catch { }
        }

        /// <summary>
        /// Returns the effective default role provider name, or an empty string on any error.
        /// </summary>
        public string GetDefaultProviderForRoles(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                RoleManagerSection roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");
                return roleSection.DefaultProvider;
            }
            catch { }
            return String.Empty;
        }

        /// <summary>
        /// Under Windows authentication it reports the pseudo-name "WindowsAuthentication" without
        /// reading the membership section. Otherwise it returns the section's default provider
        /// name, or an empty string on error.
        /// </summary>
        public string GetDefaultProviderForMembership(ISite site)
        {
            try
            {
                if (IsWindowsAuth(site))
                    return "WindowsAuthentication";

                Configuration config = GetWebConfigurationForSite(site);
                MembershipSection memberSection = (MembershipSection)config.GetSection("system.web/membership");
                return memberSection.DefaultProvider;
            }
            catch { }
            return String.Empty;
        }

        /// <summary>
        /// True only when the effective authentication mode is Windows. Errors read as false.
        /// </summary>
        public bool IsWindowsAuth(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                AuthenticationSection aSection = (AuthenticationSection)config.GetSection("system.web/authentication");
                return (aSection.Mode == AuthenticationMode.Windows);
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Looks up the type of the default membership provider and tests it by case-insensitive
        /// substring. A default provider not found in Providers causes an exception, which makes
        /// the result false.
        /// </summary>
        public bool IsActiveDirectoryProvider(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                MembershipSection memSection = (MembershipSection)config.GetSection("system.web/membership");
                string providerType = memSection.Providers[memSection.DefaultProvider].Type;
                return providerType.ToLower().Contains("activedirectorymembershipprovider");
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Same lookup as IsActiveDirectoryProvider, but tests for the SQL membership provider type
        /// fragment.
        /// </summary>
        public bool IsSqlServerProvider(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                MembershipSection memSection = (MembershipSection)config.GetSection("system.web/membership");
                string providerType = memSection.Providers[memSection.DefaultProvider].Type;
                return providerType.ToLower().Contains("security.sqlmembershipprovider");
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Compares the default role provider name, ignoring case, with the built-in Windows token
        /// role provider.
        /// </summary>
        public bool UseWindowsRoles(ISite site)
        {
            try
            {
                Configuration config = GetWebConfigurationForSite(site);
                RoleManagerSection roleSection = (RoleManagerSection)config.GetSection("system.web/roleManager");
                return (roleSection.DefaultProvider.ToLower() == "aspnetwindowstokenroleprovider");
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Opens the configuration for the site's path, adding a leading slash first, so "services"
        /// becomes "/services". The IIS site id is resolved from the host and a ":port:" binding
        /// fragment, for example ":80:" for port 80. All of this runs under impersonation. If
        /// access is denied on a remote host, the error is rethrown. On the local host, the default
        /// site's configuration for the path is opened instead. This retry still runs impersonated,
        /// because finally executes after the catch block.
        /// </summary>
        private Configuration GetWebConfigurationForSite(ISite site)
        {
            Configuration config = null;
            string sPath = site.Path;
            if (!sPath.StartsWith("/")) sPath = String.Format("/{0}", sPath);
            bool isRemote = !(string.Compare(site.Host, System.Environment.MachineName, true) == 0);
            WindowsVistaImpersonation WindowsVistaImpersonation = new WindowsVistaImpersonation(isRemote);
            try
            {
                WindowsVistaImpersonation.Impersonate();

                string strPort = string.Format(":{0}:", site.Port);
                string defWeb = string.Empty;
                string siteId = IISHelper.GetSiteIdentifier(site.Host, strPort, out defWeb);
                config = WebConfigurationManager.OpenWebConfiguration(sPath, siteId, null, site.Host);
            }
            catch (UnauthorizedAccessException uae) { if (isRemote) throw new ApplicationException(uae.Message); try { config = WebConfigurationManager.OpenWebConfiguration(sPath); } catch (Exception ex) { throw new ApplicationException(ex.Message); } }
            catch (Exception ex) { throw new ApplicationException(ex.Message); }
            finally { WindowsVistaImpersonation.UndoImpersonation(); }
            return config;
        }

        /// <summary>
        /// For a named service site whose location element already exists, returns that location's
        /// configuration. Otherwise it returns the site-level configuration from
        /// GetWebConfigurationForSite. Failures are rethrown as ApplicationException.
        /// </summary>
        private Configuration GetWebConfiguration(ISite site)
        {
            bool isRemote = !(string.Compare(site.Host, System.Environment.MachineName, true) == 0);
            WindowsVistaImpersonation WindowsVistaImpersonation = new WindowsVistaImpersonation(isRemote);
            try
            {
                WindowsVistaImpersonation.Impersonate();

                if (site.Name != "" && site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()))
                {
                    ConfigurationLocation location = FindLocation(site);
                    if (location != null)
                        return location.OpenConfiguration();
                }
                return GetWebConfigurationForSite(site);
            }
            catch (Exception ex)
            {
                throw new ApplicationException(ex.Message);
            }
            finally
            {
                WindowsVistaImpersonation.UndoImpersonation();
            }
        }

        /// <summary>
        /// For service sites, the caller's ISite is changed for the duration of the call. Path
        /// becomes Path + Name with no separator added, so the rules are read at the service's own
        /// path. Path is then restored. The returned collection includes inherited rules.
        /// </summary>
        private AuthorizationRuleCollection GetAuthorizationRules(ISite site)
        {
            string sPath = site.Path;
            if (site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath())) site.Path = site.Path + site.Name;
            Configuration config = GetWebConfigurationForSite(site);
            AuthorizationSection AuthSection = (AuthorizationSection)config.GetSection(S_AuthorizationSection);
            if (sPath != site.Path) site.Path = sPath;
            return AuthSection.Rules;
        }

        /// <summary>
        /// Returns the first rule in evaluation order that applies to the principal. A rule whose
        /// users include "*" applies to everyone and wins if it comes first. With no match, a new
        /// Deny rule naming nobody is returned, which callers treat as denied.
        /// </summary>
        private AuthorizationRule GetRule(string principal, ISite site)
        {
            AuthorizationRuleCollection rules = GetAuthorizationRules(site);
            foreach (AuthorizationRule r in rules)
            {
                if (r.Users.Contains("*") || r.Roles.Contains(principal) || r.Users.Contains(principal))
                {
                    return r;
                }
            }
            return new AuthorizationRule(AuthorizationRuleAction.Deny);
        }

        /// <summary>
        /// Returns false only when a named service site has no location element yet, so the caller
        /// can create one. Otherwise it saves the rules into the location or site configuration
        /// chosen by GetWebConfiguration and returns true.
        /// </summary>
        private bool SaveLocation(ConfigurationLocationCollection locations, ISite site, List<AuthorizationRule> rules)
        {
            if (!string.IsNullOrEmpty(site.Name) && site.Path.Contains(AGSInstanceUtil.GetServicesVirtualPath()) && FindLocation(site) == null)
                return false;
            Configuration config = GetWebConfiguration(site);
            SaveRules(config, rules);
            return true;
        }

        /// <summary>
        /// Reopens the site configuration on every call, so locations just written by
        /// WriteLocationSetting are found. A location matches only when its path equals the site
        /// name exactly, case included.
        /// </summary>
        private ConfigurationLocation FindLocation(ISite site)
        {
            Configuration configSite = GetWebConfigurationForSite(site);
            ConfigurationLocationCollection locations = configSite.Locations;
            foreach (ConfigurationLocation location in locations)
            {
                if (string.Compare(location.Path, site.Name) != 0)
                    continue;
                return location;
            }
            return null;
        }

        /// <summary>
        /// A null or empty list returns without saving. Otherwise the declared rules are replaced
        /// by the list in the given order, which is also the order ASP.NET evaluates them.
        /// </summary>
        private void SaveRules(Configuration cfg, List<AuthorizationRule> rules)
        {
            if (rules == null || rules.Count <= 0) return;

            AuthorizationSection AuthSection = (AuthorizationSection)cfg.GetSection(S_AuthorizationSection);
            AuthSection.Rules.Clear();
            foreach (AuthorizationRule r in rules)
            {
                AuthSection.Rules.Add(r);
            }
            cfg.Save();
        }

        /// <summary>
        /// Collects every rule declared in this file that names the principal as a role or user. A
        /// rule listing several principals is removed whole. Example: removing "a" from a rule for
        /// roles "a,b" also removes b's entry. The file is saved even when nothing was removed, and
        /// the method always returns true.
        /// </summary>
        private bool RemoveRule(Configuration config, string principal)
        {
            AuthorizationSection AuthSection = (AuthorizationSection)config.GetSection(S_AuthorizationSection);
            AuthorizationRuleCollection toDelete = new AuthorizationRuleCollection();
            AuthorizationRule rule;
            foreach (object ruleOrder in AuthSection.Rules)
            {
                rule = (AuthorizationRule)ruleOrder;
                if (!rule.ElementInformation.IsPresent)
                    continue;
                if (rule.Roles.Contains(principal) || rule.Users.Contains(principal))
                    toDelete.Add(rule);
            }
            // removed after the loop so the collection is not changed while it is enumerated
            foreach (object ruleOrder in toDelete)
            {
                rule = (AuthorizationRule)ruleOrder;
                AuthSection.Rules.Remove(rule);
            }
            config.Save();
            return true;
        }

        /// <summary>
        /// Edits the file as raw XML outside the Configuration API. It looks for a location element
        /// under the root element with the given path and appends an empty one if there is none.
        /// Configuration objects opened before this write do not see the new element, so it must be
        /// reopened afterwards.
        /// </summary>
        void WriteLocationSetting(string webConfigPath, string path)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(webConfigPath);
            XmlNode node = xmlDoc.SelectSingleNode("configuration");

            XmlNode locationNode = null;
            foreach (XmlNode childNode in node)
            {
                if (childNode.Name != "location")
                {
                    continue;
                }
                if (childNode.Attributes["path"].Value == path)
                {
                    locationNode = childNode;
                    break;
                }
            }
            if (locationNode == null)
            {
                locationNode = xmlDoc.CreateElement("location");
                XmlAttribute attribute = xmlDoc.CreateAttribute("path");
                attribute.Value = path;
                locationNode.Attributes.Append(attribute);

                node.AppendChild(locationNode);
            }
            else
                locationNode.Attributes["path"].Value = path;
            xmlDoc.Save(webConfigPath);
        }

        #region IWebConfigManager Members


        /// <summary>
        /// Writes impersonation settings and credentials. When encrypt is set, the section is
        /// protected with the machine-bound DPAPI provider unless it already is. Save failures are
        /// returned through status and false. Failures opening the configuration still throw,
        /// because GetWebConfigurationForSite rethrows them.
        /// </summary>
        public bool SetIdentity(ISite site, bool isImpersonate, string userName, string password, bool encrypt, out string status)
        {
            Configuration cfg = GetWebConfigurationForSite(site);
            IdentitySection section = (IdentitySection)cfg.GetSection("system.web/identity");
            section.Impersonate = isImpersonate;
            section.UserName = userName;
            section.Password = password;
            if (encrypt)
            {
                if (!section.SectionInformation.IsProtected)
                    section.SectionInformation.ProtectSection("DataProtectionConfigurationProvider");
            }

            bool retVal = true;
            status = string.Empty;
            // Save the changes back to the Web.config file
            try
            {
                cfg.Save();
            }
            catch (Exception e)
            {
                status = e.Message;
                retVal = false;
            }
            return retVal;
        }

        /// <summary>
        /// Every out value is given a default before reading, so callers get false and empty
        /// strings when reading the section fails. The error text is placed in status. The
        /// configuration API returns the password decrypted even when the section is protected.
        /// </summary>
        public bool GetIdentity(ISite site, out bool isImpersonate, out string username, out string password, out string status)
        {
            Configuration cfg = GetWebConfigurationForSite(site);
            isImpersonate = false;
            username = string.Empty;
            password = string.Empty;
            bool retVal = true;
            status = string.Empty;
            try
            {
                IdentitySection section = (IdentitySection)cfg.GetSection("system.web/identity");
                isImpersonate = section.Impersonate;
                username = section.UserName;
                password = section.Password;
            }
            catch (Exception e)
            {
                status = e.Message;
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Returns the effective theme name, or an empty string when the pages section cannot be
        /// obtained.
        /// </summary>
        public string GetPageTheme(ISite site)
        {
            Configuration config = GetWebConfigurationForSite(site);
            PagesSection pagesSection = (PagesSection)config.GetSection("system.web/pages");
            if (pagesSection != null)
            {
                return pagesSection.Theme;
            }
            return string.Empty;
        }

        /// <summary>
        /// Sets the theme when the pages section exists. The file is saved even when it does not
        /// exist.
        /// </summary>
        public void SetPageTheme(ISite site, string themeName)
        {
            Configuration config = GetWebConfigurationForSite(site);
            PagesSection pagesSection = (PagesSection)config.GetSection("system.web/pages");
            if (pagesSection != null)
            {
                pagesSection.Theme = themeName;
            }
            config.Save();
        }
        #endregion

        /// <summary>
        /// Script with two conditional grants for the fixed Network Service account. It checks
        /// syslogins before granting a login and sysusers before granting database access, the same
        /// pair of steps AddDBUser performs for any account.
        /// </summary>
        private string S_AddNetworkService =
            "IF NOT EXISTS (SELECT * FROM master.dbo.syslogins WHERE loginname = 'NT Authority\\Network Service')" + Environment.NewLine +
            " EXEC sp_grantlogin 'NT Authority\\Network Service'" + Environment.NewLine +
            "IF NOT EXISTS (SELECT * FROM dbo.sysusers WHERE name = 'NT Authority\\Network Service')" + Environment.NewLine +
            " EXEC sp_grantdbaccess 'NT Authority\\Network Service'" + Environment.NewLine +
            " GO";
    }
}
