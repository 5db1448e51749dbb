/// <summary>
/// Summary description for ISiteValidator
/// </summary>
public interface IWebSiteValidator
{
	/// <summary>
	/// Also hands back the site's physical path through websitePhyPath.
	/// </summary>
	bool CanSiteBeEdited(ISite site, out string status, out string websitePhyPath);
	bool ValidateSiteName(ISite site, out string status);
	/// <summary>
	/// Takes the same aspx and code-behind paths that HashWebPage is given.
	/// </summary>
	bool HasSiteBeenModifiedExternally(string aspxFilePath, string aspxCodeBehindFilePath, string hashFilePath);
	void HashWebPage(string aspxFilePath, string aspxCodeBehindFilePath, string newSitePhysicalPath);
}
