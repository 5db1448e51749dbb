/// <summary>
/// Summary description for IHomePageLink
/// </summary>
public interface IHomePageLink
{
	string IconPath { get; }
	string OnClickMenuItem_id { get; }
	string Priority { get; }
	string DisplayText_resourceid { get; }
    bool SOMDependent { get; }
}
