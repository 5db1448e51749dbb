using System;
using ESRI.ArcGIS.ADF;

/// <summary>
/// Checks the privileges of the current (impersonated) user on a web server.
/// </summary>
public static class AdminPrivilegeHelper
{
    /// <summary>
    /// Gets whether the current user can read the web server settings of the host: the metabase that IISHelper
    /// reads (an unreadable one throws).
    /// </summary>
    public static bool CanUserQueryIISServerViaActiveDirectory(string host)
    {
        try
        {
            string instanceName;
            IISHelper.GetSiteIdentifier(host, "::", out instanceName);
            return true;
        }
        catch (Exception)
        {
            return false;
        }
    }
}
