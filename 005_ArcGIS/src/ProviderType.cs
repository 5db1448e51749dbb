/// <summary>
/// Summary description for ProviderType
/// </summary>
public enum ProviderType
{
	Sql, 
	Windows,
	Custom
}
