using System;
using System.Collections.Generic;
using System.Web.Configuration;

/// <summary>
/// Converts authorization rules to and from a form that can be passed to the remote application builder.
/// </summary>
public static class SerializationHelper
{
    /// <summary>
    /// Converts authorization rules to serializable rules.
    /// </summary>
    public static List<SerializableAuthorizationRule> GetSerializedListOfAuthorizationRules(List<AuthorizationRule> rules)
    {
        List<SerializableAuthorizationRule> serializedRules = new List<SerializableAuthorizationRule>();
        foreach (AuthorizationRule rule in rules)
        {
            serializedRules.Add(new SerializableAuthorizationRule(rule));
        }
        return serializedRules;
    }

    /// <summary>
    /// Converts serializable rules back to authorization rules.
    /// </summary>
    public static List<AuthorizationRule> GetDeserializedListOfAuthorizationRules(List<SerializableAuthorizationRule> serializedRules)
    {
        List<AuthorizationRule> rules = new List<AuthorizationRule>();
        foreach (SerializableAuthorizationRule serializedRule in serializedRules)
        {
            rules.Add(serializedRule.GetAsAuthorizationRule());
        }
        return rules;
    }
}
