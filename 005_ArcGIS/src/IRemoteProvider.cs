/*
 * Declares a contract for calling helper methods and reading helper properties by name, for an
 * application identified by a virtual path and an application path.
 */
using System;

/// <summary>
/// Interface for Remote Data Provider
/// </summary>
public interface IRemoteProvider
{
    object CallWebAdminHelperMethod(string virtualPath, string appPath, bool isMembership, string methodName, object[] parameters, Type[] paramTypes);

     /// <summary>
     /// This variant returns an object array instead of a single object.
     /// </summary>
     object[] CallWebAdminHelperMethodOutParams(string virtualPath, string appPath, bool isMembership, string methodName, object[] parameters, Type[] paramTypes);

    object GetWebAdminHelperProperty(string virtualPath, string appPath, bool isMembership, string propertyName);
}
