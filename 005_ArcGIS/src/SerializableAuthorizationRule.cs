/*
 * Holds an ASP.NET AuthorizationRule as plain serializable fields: an allow flag and string
 * collections of roles, users and verbs. GetFromAuthorizationRule overwrites this object from a
 * rule, and GetAsAuthorizationRule builds a fresh rule from it, so the two round-trip the same
 * values. The configuration manager interface saves and reads rules as lists of these objects.
 */
using System;
using System.Web;
using System.Web.Configuration;
using System.Collections.Specialized;

/// <summary>
/// Summary description for SerializableAuthorizationRule
/// </summary>
[Serializable]
public class SerializableAuthorizationRule
{
	private System.Collections.Specialized.StringCollection _Roles = new StringCollection();
	private System.Collections.Specialized.StringCollection _Users = new StringCollection();
	private System.Collections.Specialized.StringCollection _Verbs = new StringCollection();
	/// <summary>
	/// False by default, so a new object converts to a Deny rule.
	/// </summary>
	private bool _IsAllowRuleAction = false;

	/// <summary>
	/// Default constructor
	/// </summary>
	public SerializableAuthorizationRule()
	{
	}

	// Constructor that takes an AuthorizationRule to initialize values
	public SerializableAuthorizationRule(AuthorizationRule rule)
	{
		GetFromAuthorizationRule(rule);
	}


	public bool IsAllowRuleAction
	{
		get { return _IsAllowRuleAction; }
		set { _IsAllowRuleAction = value; }
	}
	public StringCollection Roles
	{
		get { return _Roles; }
		set { _Roles = value; }
	}
	public System.Collections.Specialized.StringCollection Users
	{
		get { return _Users; }
		set { _Users = value; }
	}
	public System.Collections.Specialized.StringCollection Verbs
	{
		get { return _Verbs; }
		set { _Verbs = value; }
	}

	public AuthorizationRule GetAsAuthorizationRule()
	{
		AuthorizationRule rule = null;


		if (IsAllowRuleAction)
			rule = new AuthorizationRule(AuthorizationRuleAction.Allow);
		else
			rule = new AuthorizationRule(AuthorizationRuleAction.Deny);

		foreach (string role in Roles)
		{
			rule.Roles.Add(role);
		}
		foreach (string user in Users)
		{
			rule.Users.Add(user);
		}
		foreach (string verb in Verbs)
		{
			rule.Verbs.Add(verb);
		}
		return rule;
	}

	public SerializableAuthorizationRule GetFromAuthorizationRule(AuthorizationRule rule)
	{
		// Deny, the only other action, maps to false.
		if (rule.Action == AuthorizationRuleAction.Allow)
			IsAllowRuleAction = true;
		else
			IsAllowRuleAction = false;

		// Clearing first makes each call replace earlier contents instead of appending, so one
		// object can be refilled.
		Roles.Clear();
		foreach (string role in rule.Roles)
		{
			Roles.Add(role);
		}
		Users.Clear();
		foreach (string user in rule.Users)
		{
			Users.Add(user);
		}
		Verbs.Clear();
		foreach (string verb in rule.Verbs)
		{
			Verbs.Add(verb);
		}
		// Returning this lets calls be chained; the constructor ignores it.
		return this;
	}

}
