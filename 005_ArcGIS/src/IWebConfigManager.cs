/*
 * Contract for reading and changing a web application's configuration, where each site-scoped
 * method takes an ISite to pick the application. It covers app settings, identity impersonation,
 * authentication mode, membership and role providers, authorization rules, SMTP settings, page
 * theme, restarts, and copying or removing security settings between sites. Authorization rules
 * cross the interface as SerializableAuthorizationRule lists rather than configuration elements.
 * Many methods report success as a bool, and several also pass a message back through an out
 * status string.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Web.Configuration;
using System.Web.Management;
/// <summary>
/// Summary description for IWebConfigManager
/// </summary>
public interface IWebConfigManager
{
	string GetAppSettingsKeyFromConfig(ISite site, string key);
	bool SetAppSettingsKeyInConfig(ISite site, string key, string value);
	/// <summary>
	/// Sets several keys at once and, unlike the single-key setter, returns nothing.
	/// </summary>
	void SetAppSettingKeysInConfig(ISite site, NameValueCollection keys);
	bool GetIdentity(ISite site, out Boolean isImpersonate,out string username, out string password, out string status);
	bool SetIdentity(ISite site, Boolean isImpersonate, string username, string password, Boolean encrypt, out string status);

	bool SaveLocationsAndRulesToWebConfigFile(ISite webSite, string locationSitePath, string webConfigFilePath, List<SerializableAuthorizationRule> serializedRules);
	bool CheckPermission(string principal, ISite site, string operation);
	bool CheckForDescendantsWithDifferentPermissions(string principal, ISite site, AuthorizationRuleAction action);
	void UpdatePermissions(string principal, ISite site, AuthorizationRuleAction action);
    
	bool SetDefaultRoleProvider(ISite site, string defaultProvider, string connectionStringName, string connectionString);
	bool SetDefaultMembershipProvider(ISite site, string defaultProvider, string connectionStringName, string connectionString);
	bool SetAuthenticationInConfig(ISite site, bool isWindowsAuth); 	

	bool SaveRulesForWebApplication(ISite site, List<SerializableAuthorizationRule> rules);
	List<SerializableAuthorizationRule> GetRulesForWebApplication(ISite site); 

	List<ProviderListItem> GetCustomMembershipProviders(ISite site);
	List<ProviderListItem> GetCustomRoleProviders(ISite site);
	MembershipInfo GetDefaultMembershipProvider(ISite site);
	RoleInfo GetDefaultRoleProvider(ISite site);
	SmtpInfo GetSmtpSettings(ISite site);
	bool IsRoleManagerEnabled(ISite site);
	void SetRoleManagerEnabled(ISite site, bool enabled);
	string GetDefaultProviderForRoles(ISite site);
	string GetDefaultProviderForMembership(ISite site);

	/// <summary>
	/// The constraint lets an implementation create T with its parameterless constructor and fill
	/// it through LoadFromConfig from the site's Configuration.
	/// </summary>
	T GenerateObjectFromConfig<T>(ISite site) where T : IConfigInitializable, new();

	bool SetSmtpSettings(ISite site, SmtpInfo info);
	bool IsWindowsAuth(ISite site);
	bool IsActiveDirectoryProvider(ISite site);
	bool IsSqlServerProvider(ISite site);
	bool UseWindowsRoles(ISite site);
	bool CanEditWebConfig(ISite site);
	void RestartSite(ISite site);

	//Remove any Security settins from the Config.
	bool RemoveAllSecuritySettings(ISite site);
	bool CopySecuritySettings(ISite fromSite, ISite toSite);
	void CreateNewDB(ConnectionStringInfo connectionString, SqlFeatures features);
    

	 string GetPageTheme(ISite site);
	void SetPageTheme(ISite site, string themeName);
}
