using System;
using System.Collections.Generic;
using System.Web.Security;

/// <summary>
/// Keeps the membership users validated by the WindowsAuthenticationMembershipProvider, by user name
/// (case insensitive, as Windows user names are), for the lifetime of the application.
/// </summary>
public static class MembershipUserDataStore
{
    private static Dictionary<string, MembershipUser> _users = new Dictionary<string, MembershipUser>(StringComparer.OrdinalIgnoreCase);

    /// <summary>
    /// Gets the stored user with the given name, or null.
    /// </summary>
    public static MembershipUser GetMembershipUser(string userName)
    {
        MembershipUser user;
        lock (_users)
        {
            _users.TryGetValue(userName, out user);
        }
        return user;
    }

    /// <summary>
    /// Stores (or replaces) the user with the given name.
    /// </summary>
    public static void AddMembershipUser(string userName, MembershipUser user)
    {
        lock (_users)
        {
            _users[userName] = user;
        }
    }
}
