/// <summary>
/// Summary description for IWebServerManager. Used by implementations to create/modify/remove websites 
/// and check some website related values that are required for other operations.
/// </summary>
public interface IWebServerManager
{
	bool CreateNewSite(ISite site, out string status);
	bool DeleteSite(ISite site, out string status);
	bool RestartSite(ISite site, out string status);
	bool RenameSite(ISite site, string oldSiteName, string newSiteName, out string newSitePhysPath, out string status);
	bool CopySite(ISite site, string newSiteName, out string newSitePhysPath, out string status);
	bool ValidateWebServerOnHost(string hostname, int port);
	string GetPhysicalPathForSite(ISite site, bool makeUNCPath, out string status);
}
