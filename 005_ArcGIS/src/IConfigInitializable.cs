using System.Configuration;
/// <summary>
/// Summary description for IConfigInitializable
/// </summary>
public interface IConfigInitializable
{
	void LoadFromConfig(System.Configuration.Configuration config);
}
