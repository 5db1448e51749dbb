using System;
using System.Collections.Generic;
using ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration;
using System.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;
using System.Configuration;
using System.IO;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
using System.Web.Configuration;
using System.DirectoryServices;
using System.Web.Security;
using System.Web.SessionState;

public abstract class WebConfigHelper
{
    #region Fields
    private static IWebConfigManager _remoteWebConfigManager = null;
    #endregion

    #region Methods

    /// <summary>
    /// Gets or sets the remote provider.
    /// </summary>
    /// <value>The remote provider.</value>
    private static IWebConfigManager remoteWebConfigManager
    {
        get
        {
            if (_remoteWebConfigManager == null)
                _remoteWebConfigManager = ApplicationBuilderFactory.GetWebConfigManager();
            return WebConfigHelper._remoteWebConfigManager;
        }
    }

    /// <summary>
    /// Save Authorize rules to service web.config file.
    /// </summary>
    /// <param name="servicesWebSite">Services web site.</param>
    /// <param name="locationSitePath">Location site path.</param>
    /// <param name="servicesWebConfigFilePath"></param>
    /// <param name="rules">The rules.</param>
    /// <returns></returns>
    public static bool SaveLocationsAndRulesToServicesWebConfigFile(ISite servicesWebSite, string locationSitePath, string servicesWebConfigFilePath, List<AuthorizationRule> rules)
    {
        List<SerializableAuthorizationRule> serializedRules = SerializationHelper.GetSerializedListOfAuthorizationRules(rules);
        return WebConfigHelper.remoteWebConfigManager.SaveLocationsAndRulesToWebConfigFile(servicesWebSite, locationSitePath, servicesWebConfigFilePath, serializedRules);
    }

    /// <summary>
    /// Save given rules to given web application's web.config file
    /// </summary>
    /// <param name="site">Site</param>
    /// <param name="rules">Authorization Rules</param>
    /// <returns></returns>
    public static bool SaveRulesForWebApplication(ISite site, List<AuthorizationRule> rules)
    {
        List<SerializableAuthorizationRule> serializedRules = SerializationHelper.GetSerializedListOfAuthorizationRules(rules);
        return WebConfigHelper.remoteWebConfigManager.SaveRulesForWebApplication(site, serializedRules);
    }

    /// <summary>
    /// Update permissions for the given principal on the location element in the web.config files of the given site and its descendants.
    /// </summary>
    /// <param name="principal">The user or role</param>
    /// <param name="website">ISite</param>
    /// <param name="action">The action to do for the "deny" verb; AuthorizationRuleAction.None to remove </param>
    public static void UpdatePermissions(string principal, ISite website, AuthorizationRuleAction action)
    {
        WebConfigHelper.remoteWebConfigManager.UpdatePermissions(principal, website, action);
    }

    /// <summary>
    /// Checks for descendants with different permissions than the one given for the given principal.
    /// </summary>
    /// <param name="principal">The user or role</param>
    /// <param name="site">ISite</param>
    /// <param name="action">The action to do for the "deny" verb;  AuthorizationRuleAction.None to check for permissions on the given principal</param>
    /// <returns>True if the given principal has a different permission than found deeper in the hierarchy, False otherwise</returns>
    public static bool CheckForDescendantsWithDifferentPermissions(string principal, ISite site, AuthorizationRuleAction action)
    {
        return WebConfigHelper.remoteWebConfigManager.CheckForDescendantsWithDifferentPermissions(principal, site, action);
    }

    /// <summary>
    /// Checks the permission.
    /// </summary>
    /// <param name="principal">The principal.</param>
    /// <param name="website">The website.</param>
    /// <param name="operation">The operation.</param>
    /// <returns></returns>
    public static bool CheckPermission(string principal, ISite website, string operation)
    {
        return WebConfigHelper.remoteWebConfigManager.CheckPermission(principal, website, operation);
    }

    /// <summary>
    /// Gets the rules for web application.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static List<AuthorizationRule> GetRulesForWebApplication(ISite site)
    {
         List<SerializableAuthorizationRule> ruleList = WebConfigHelper.remoteWebConfigManager.GetRulesForWebApplication(site);
         return SerializationHelper.GetDeserializedListOfAuthorizationRules(ruleList);
    }

    /// <summary>
    /// Gets the roles for web application.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <param name="action">The action.</param>
    /// <returns></returns>
    public static CommaDelimitedStringCollection GetRolesForWebApplication(ISite site, AuthorizationRuleAction action)
    {
        List<AuthorizationRule> ruleList = GetRulesForWebApplication(site);
        CommaDelimitedStringCollection roles = new CommaDelimitedStringCollection();
        foreach (AuthorizationRule rule in ruleList)
        {
            if (rule.Roles.Count <= 0)
                continue;

            if (rule.Action != action)
                continue;
            roles.AddRange(rule.Roles.ToString().Split(','));
        }
        return roles;
    }

    /// <summary>
    /// Gets the custom membership providers.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static List<ProviderListItem> GetCustomMembershipProviders(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.GetCustomMembershipProviders(site);
    }

    /// <summary>
    /// Gets the custom role providers.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static List<ProviderListItem> GetCustomRoleProviders(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.GetCustomRoleProviders(site);
    }

    /// <summary>
    /// Gets the default membership provider.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static MembershipInfo GetDefaultMembershipProvider(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.GetDefaultMembershipProvider(site);
    }

    /// <summary>
    /// Gets the SMTP settings.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static SmtpInfo GetSmtpSettings(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.GetSmtpSettings(site);
    }
    
    /// <summary>
    /// Gets the default role provider.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static RoleInfo GetDefaultRoleProvider(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.GetDefaultRoleProvider(site);
    }

    /// <summary>
    /// Determines whether the web.config of the given site can be edited.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static bool CanEditWebConfig(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.CanEditWebConfig(site);
    }

    /// <summary>
    /// Restarts the given site.
    /// </summary>
    /// <param name="site">The site.</param>
    public static void RestartSite(ISite site)
    {
        WebConfigHelper.remoteWebConfigManager.RestartSite(site);
    }

    /// <summary>
    /// Saves the membership roles and auth in web configuration.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <param name="settings">The settings.</param>
    /// <returns></returns>
    public static bool SaveMembershipRolesAndAuthInWebConfiguration(ISite site, SecuritySettings settings)
    {
        bool retVal = false;
        // write authentication settings
        bool winAuth = (settings.AuthenticationMode == AuthenticationMode.Windows);
        retVal = WebConfigHelper.remoteWebConfigManager.SetAuthenticationInConfig(site, winAuth);

        // write container membership settings

        if (settings.MembershipSettings.IsSql)
        {
            // create aspnet membership DB;
            WebConfigHelper.remoteWebConfigManager.CreateNewDB(settings.MembershipSettings.ConnectionStringInfo, System.Web.Management.SqlFeatures.Membership);
            retVal &= WebConfigHelper.remoteWebConfigManager.SetDefaultMembershipProvider(site, settings.MembershipSettings.Name, settings.MembershipSettings.ConnectionStringInfo.Name, settings.MembershipSettings.ConnectionStringInfo.ConnectionString);
        }
        else
        {
            retVal &= WebConfigHelper.remoteWebConfigManager.SetDefaultMembershipProvider(site, settings.MembershipSettings.Name, "", "");
        }

        if (settings.RoleSettings.IsEnabled)
        {
            if (settings.RoleSettings.IsSql)
            {
                // create aspnet roles DB;
                WebConfigHelper.remoteWebConfigManager.CreateNewDB(settings.RoleSettings.ConnectionStringInfo, System.Web.Management.SqlFeatures.RoleManager);
                retVal &= WebConfigHelper.remoteWebConfigManager.SetDefaultRoleProvider(site, settings.RoleSettings.Name, settings.RoleSettings.ConnectionStringInfo.Name, settings.RoleSettings.ConnectionStringInfo.ConnectionString);
            }
            else
                retVal &= WebConfigHelper.remoteWebConfigManager.SetDefaultRoleProvider(site, settings.RoleSettings.Name, "", "");
        }

        // write SMTP settings
        retVal &= WebConfigHelper.remoteWebConfigManager.SetSmtpSettings(site, settings.SmtpSettings);

        return retVal;
    }

    /// <summary>
    /// Checks if the site root directory is services whose path contains the 
    /// services virtual path.
    /// </summary>
    /// <param name="site"></param>
    /// <returns></returns>
    private static bool IsService(ISite site)
    {
        String virtualPath = AGSInstanceUtil.GetServicesVirtualPath().ToLower();
        if (string.IsNullOrEmpty(site.Path))
            return true;
        return site.Path.ToLower().Contains(virtualPath) || (site.Path.ToLower() == virtualPath);
    }

    /// <summary>
    /// Gets the application settings key from config.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <param name="key">The key.</param>
    public static string GetAppSettingsKeyFromConfig(ISite site, string key)
    {
        return WebConfigHelper.remoteWebConfigManager.GetAppSettingsKeyFromConfig(site, key);
    }

    /// <summary>
    /// Sets the application settings key in config.
    /// </summary>
    /// <param name="site">The site</param>
    /// <param name="key">The key.</param>
    /// <param name="value">The value.</param>
    public static bool SetAppSettingsKeyInConfig(ISite site, string key, string value)
    {
        return WebConfigHelper.remoteWebConfigManager.SetAppSettingsKeyInConfig(site, key, value);        
    }

    /// <summary>
    /// Determines whether [is role manager enabled].
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns>
    /// 	<c>true</c> if [is role manager enabled]; otherwise, <c>false</c>.
    /// </returns>
    public static bool IsRoleManagerEnabled(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.IsRoleManagerEnabled(site);
    }

    /// <summary>
    /// Sets the role manager enabled.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <param name="enabled">if set to <c>true</c> [enabled].</param>
    public static void SetRoleManagerEnabled(ISite site, bool enabled)
    {
        WebConfigHelper.remoteWebConfigManager.SetRoleManagerEnabled(site, enabled);
    }

    /// <summary>
    /// Removes all security settings.
    /// </summary>
    /// <param name="site">The site.</param>
    public static void RemoveAllSecuritySettings(ISite site)
    {
        WebConfigHelper.remoteWebConfigManager.RemoveAllSecuritySettings(site);
    }

    /// <summary>
    /// Copies the security settings from one site to a target site.
    /// </summary>
    /// <param name="fromSite">From site.</param>
    /// <param name="toSite">To site.</param>
    public static void CopySecuritySettings(ISite fromSite, ISite toSite)
    {
        WebConfigHelper.remoteWebConfigManager.CopySecuritySettings(fromSite,toSite);
    }

    /// <summary>
    /// Gets the default provider for roles.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static string GetDefaultProviderForRoles(ISite site)
    {        
        return WebConfigHelper.remoteWebConfigManager.GetDefaultProviderForRoles(site);
    }

    /// <summary>
    /// Gets the default provider for membership.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static string GetDefaultProviderForMembership(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.GetDefaultProviderForMembership(site);
    }

    /// <summary>
    /// Determines whether the specified site is in windows auth.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns>
    /// 	<c>true</c> if the specified site is in windows auth; otherwise, <c>false</c>.
    /// </returns>
    public static bool IsWindowsAuth(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.IsWindowsAuth(site);
    }

    /// <summary>
    /// Determines whether the provider is Active Directory provider.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns>
    /// 	<c>true</c> if [is active directory provider]; otherwise, <c>false</c>.
    /// </returns>
    public static bool IsActiveDirectoryProvider(ISite site)
    {        
        return  WebConfigHelper.remoteWebConfigManager.IsActiveDirectoryProvider(site);
    }    

    /// <summary>
    /// Determines whether the role provider is Sql server role provider.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns>
    /// 	<c>true</c> if [is sql server provider]; otherwise, <c>false</c>.
    /// </returns>
    public static bool IsSqlServerProvider(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.IsSqlServerProvider(site);
    }

    /// <summary>
    /// Determines whether windows roles is enabled for web application.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns>
    /// 	<c>true</c> if [is use windows roles]; otherwise, <c>false</c>.
    /// </returns>
    public static bool UseWindowsRoles(ISite site)
    {
        return WebConfigHelper.remoteWebConfigManager.UseWindowsRoles(site);
    }

    /// <summary>
    /// Determines whether security settings is enabled for web appplication.
    /// </summary>
    /// <param name="site">The site.</param>
    /// <returns></returns>
    public static bool HasPermissions(ISite site)
    {
        // if windows auth enabled, always return permission is enabled
        if (WebConfigHelper.IsWindowsAuth(site))
            return true;

        List<AuthorizationRule> rules = GetRulesForWebApplication(site);
        //if there is only one rule and it denies all users, return false
        if (rules.Count == 1 && rules[0].Action == AuthorizationRuleAction.Deny && rules[0].Users.Contains("*"))
            return false;

        return rules.Count > 0;
    }
    #endregion Methods
}
