/// <summary>
/// Summary description for IDiskOperationManager
/// </summary>
public interface IDiskOperationManager
{
	bool ReadFileContentsFromDiskFile(string filePath, out string fileContents);
	bool WriteFileContentsToDiskFile(string filePath, string fileContents, out string status);
}
