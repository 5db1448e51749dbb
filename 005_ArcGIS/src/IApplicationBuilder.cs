/// <summary>
/// Summary description for IApplicationBuilder
/// </summary>
public interface IApplicationBuilder
{
	/// <summary>
	/// Returns success, with a message for the caller in status.
	/// </summary>
	bool CopyWebsiteContentFiles(string newSitePhysicalPath, string templatePhysDir, out string status);
	/// <summary>
	/// Copies one template file into the new site under newFileName.
	/// </summary>
	bool CopyWebsiteTemplateFile(string newSitePhysicalPath, string tempFileName, string newFileName, out string status);
}
