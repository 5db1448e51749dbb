/// <summary>
/// Node kinds for a services browser, from Root down to resources.
/// </summary>
public enum ServicesBrowserItemType
{
	Root,
	DataSource,
	Folder,
	MapResource,
	GeocodeResource,
	GeoprocessingResource
	,ImageMapResource
}
