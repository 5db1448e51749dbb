using System;
using System.DirectoryServices;

/// <summary>
/// Checks the privileges of the current (impersonated) user on a web server.
/// </summary>
public static class AdminPrivilegeHelper
{
    /// <summary>
    /// Gets whether the current user can read the web server settings (IIS://host/W3SVC) of the host through
    /// Active Directory Service Interfaces.
    /// </summary>
    public static bool CanUserQueryIISServerViaActiveDirectory(string host)
    {
        try
        {
            using (DirectoryEntry webService = new DirectoryEntry(string.Format("IIS://{0}/W3SVC", host)))
            {
                // binds to the web service and reads its properties; fails when the user may not query them
                webService.RefreshCache();
            }
            return true;
        }
        catch (Exception)
        {
            return false;
        }
    }
}
