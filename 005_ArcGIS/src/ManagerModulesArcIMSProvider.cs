/*
 * Inherits GetManagerModule from ManagerModuleDefaultProvider and adds only an empty constructor.
 */
using System.Web;

public class ManagerModulesArcIMSProvider : ManagerModuleDefaultProvider
{
    public ManagerModulesArcIMSProvider()
    {
    }
}
