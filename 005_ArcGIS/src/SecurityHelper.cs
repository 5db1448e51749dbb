/// <summary>
/// Manager Security helper class.
/// </summary>
public class SecurityHelper
{
    /// <summary>
    /// Every check here returns false regardless of its arguments, so callers always see security
    /// disabled and no permissions.
    /// </summary>
    public static bool IsSecurityEnabled() { return false; }
    public static bool IsSecurityEnabled(ISite site) { return false; }
    public static bool HasPermissions(string serviceName, string serviceType) { return false; }
    public static bool HasPermissions(ISite site) { return false; }
    public static bool IsWindowsAuth() { return false; }
}
