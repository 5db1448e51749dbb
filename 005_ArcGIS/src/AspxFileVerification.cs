using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

/// <summary>
/// Detects changes made to a web application's page outside of this application: a hash of the page (and of its
/// code behind file, when given) is kept in the App_Data folder of the web application each time the page is
/// written, and compared with the page as it is on disk.
/// </summary>
public static class AspxFileVerification
{
    /// <summary>
    /// Gets whether the page (or its code behind) differs from when it was last hashed; true when there is no hash.
    /// </summary>
    /// <param name="aspxFilePath">The physical path of the page.</param>
    /// <param name="aspxCodeBehindFilePath">The physical path of the code behind file, or empty.</param>
    /// <param name="websitePhysicalPath">The physical path of the web application, where the hash is kept.</param>
    public static bool HasAspxFilesModified(string aspxFilePath, string aspxCodeBehindFilePath, string websitePhysicalPath)
    {
        string hashFilePath = GetHashFilePath(aspxFilePath, websitePhysicalPath);
        if (!File.Exists(hashFilePath)) return true;

        return File.ReadAllText(hashFilePath) != ComputeHash(aspxFilePath, aspxCodeBehindFilePath);
    }

    /// <summary>
    /// Stores the hash of the page (and of its code behind) as it is now.
    /// </summary>
    public static void HashAspxFile(string aspxFilePath, string aspxCodeBehindFilePath, string websitePhysicalPath)
    {
        string hashFilePath = GetHashFilePath(aspxFilePath, websitePhysicalPath);
        Directory.CreateDirectory(Path.GetDirectoryName(hashFilePath));
        File.WriteAllText(hashFilePath, ComputeHash(aspxFilePath, aspxCodeBehindFilePath));
    }

    private static string GetHashFilePath(string aspxFilePath, string websitePhysicalPath)
    {
        // the page path may be joined with a backslash whatever the platform
        string aspxFileName = aspxFilePath.Substring(aspxFilePath.LastIndexOfAny(new char[] { '\\', '/' }) + 1);
        return Path.Combine(Path.Combine(websitePhysicalPath, "App_Data"), aspxFileName + ".hash");
    }

    private static string ComputeHash(string aspxFilePath, string aspxCodeBehindFilePath)
    {
        using (SHA256 sha = SHA256.Create())
        using (MemoryStream contents = new MemoryStream())
        {
            foreach (string file in new string[] { aspxFilePath, aspxCodeBehindFilePath })
            {
                if (string.IsNullOrEmpty(file)) continue;
                byte[] bytes = File.ReadAllBytes(file);
                contents.Write(bytes, 0, bytes.Length);
            }
            return Convert.ToBase64String(sha.ComputeHash(contents.ToArray()));
        }
    }
}
