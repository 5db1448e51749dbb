/// <summary>
/// Builds an IManagerModule from a module id and the module's path.
/// </summary>
public interface IManagerModuleProvider
{
	IManagerModule GetManagerModule(string moduleId, string pathOfModule);
}
