using System.Runtime.InteropServices;
using System;
using System.Security.Principal;
using System.Security.Cryptography.X509Certificates;

public abstract class WindowsTokenProvider
{
    #region dll imports
    // from winbase.h
    private const int LOGON32_PROVIDER_DEFAULT = 0;
    private const int LOGON32_LOGON_INTERACTIVE = 2;
    private const int LOGON32_LOGON_NETWORK = 3;

    [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Auto)]
    private static extern int LogonUser(string lpszUserName,
        string lpszDomain,
        string lpszPassword,
        int dwLogonType,
        int dwLogonProvider,
        out IntPtr phToken);

    [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
    private static extern bool CloseHandle(IntPtr handle);
    #endregion

    /// <summary>
    /// Returns a windows token for a specified username, domain, and password and attempts to authenticate the user
    /// </summary>
    /// <param name="username">Username</param>
    /// <param name="domain">Domain Name</param>
    /// <param name="password">Password</param>
    /// <param name="isValid">out param indicating whether or not the username, domain, and password are valid</param>
    public static IntPtr GetWindowsTokenForUser(string username, string domain, string password, out bool isValid)
    {
        IntPtr token = IntPtr.Zero;

        int logonType = LOGON32_LOGON_INTERACTIVE;

        if (Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version.Major > 5)
        {
            logonType = LOGON32_LOGON_NETWORK;
        }
        isValid = (LogonUser(username, domain, password, logonType, LOGON32_PROVIDER_DEFAULT, out token) != 0);

        return token;
    }

    /// <summary>
    /// Releases an unmanaged windows token
    /// </summary>
    /// <param name="token">the windows identity token</param>
    public static void ReleaseWindowsToken(IntPtr token)
    {
        if (token != IntPtr.Zero)
        {
            CloseHandle(token);
        }
    }

}
