/*
 * Reaches the framework's internal WebAdminConfigurationHelper type by reflection and runs
 * membership and role provider calls inside a hosted instance of the target web application. Each
 * public method follows the same path. GetConfigurationHelper creates or reuses the helper through
 * ApplicationManager, and isMembership chooses which helper method to call. That method is then
 * looked up and invoked, and any exception from the call is unwrapped and rethrown. A null helper
 * or a helper method that cannot be found gives an empty result instead of an exception.
 */
using System;
using System.Web;
using System.Web.Hosting;
using System.Reflection;
using System.Globalization;

    /// <summary>
    /// This class allows us to remote the WebAdminConfigurationHelper calls across app domains
    /// This is necessary for the way that the Admin Directory is currently configured because 
    /// the administrative directory runs as an application in the parent site in a different app 
    /// domain.  This means that we cannot use any of the WebConfigurationHelper classes to 
    /// modify configuration properties or even to retrieve configuration settings.
    /// </summary>
    class RemoteProvider : IRemoteProvider
    {
        /// <summary>
        /// The helper method receives the provider method name, its argument array and the
        /// parameter types. It returns an object array whose first element is passed back. The
        /// result is null when the helper or the method is unavailable, or when the helper returns
        /// null.
        /// </summary>
        public object CallWebAdminHelperMethod(String virtualPath, String appPath, bool isMembership, string methodName, object[] parameters, Type[] paramTypes)
        {
            // Get the provider
            object ret = null;

            object helper = GetConfigurationHelper(virtualPath, appPath);
            if (helper == null)
                return ret;

            string helperMethodName = string.Empty;
            if (isMembership)
                helperMethodName = "CallMembershipProviderMethod";
            else
                helperMethodName = "CallRoleProviderMethod";

            Type webAdminType = Type.GetType(AssemblyVersionString);

            // NonPublic is included so the lookup also finds non-public helper methods. Instance
            // is needed because the method is invoked on the helper object.
            BindingFlags flags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
            MethodInfo miCallMethod = webAdminType.GetMethod(helperMethodName, flags);
            if (miCallMethod == null)
                return ret;

            object[] callParams = new object[] { methodName, parameters,paramTypes };
            try
            {
                object[] outParam = (object[])miCallMethod.Invoke(helper, callParams);

                if (outParam != null)
                {
                    ret = outParam[0];
                }
            }
            catch (Exception ex)
            {
                // Invoke wraps exceptions thrown inside the called method. One further level of
                // wrapping is also peeled off, so the innermost exception object, with its own
                // type, reaches the caller. With no inner exception, only the message survives.
                if (ex.InnerException != null)
                {
                    if (ex.InnerException.InnerException != null)
                    {
                        throw ex.InnerException.InnerException;
                    }
                    else
                    {
                        throw ex.InnerException;
                    }
                }
                else
                {
                    throw new Exception(ex.Message);
                }
            }

            return ret;


        }

        /// <summary>
        /// Follows the same path as CallWebAdminHelperMethod but returns the helper's whole result
        /// array rather than its first element. Returns an empty array when the helper or the
        /// method is unavailable, or when the helper returns null.
        /// </summary>
        public object[] CallWebAdminHelperMethodOutParams(String virtualPath, String appPath, bool isMembership, string methodName, object[] parameters, Type[] paramTypes)
        {
             // Get the provider
            object[] ret = new object[0];
            object helper = GetConfigurationHelper(virtualPath, appPath);
            if (helper == null)
                return ret;

            string helperMethodName = string.Empty;
            if (isMembership)
                helperMethodName = "CallMembershipProviderMethod";
            else
                helperMethodName = "CallRoleProviderMethod";

            Type webAdminType = Type.GetType(AssemblyVersionString);

            BindingFlags flags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
            MethodInfo miCallMethod = webAdminType.GetMethod(helperMethodName, flags);
            if (miCallMethod == null)
                return ret;

            object[] callParams = new object[] { methodName, parameters, paramTypes };
            try
            {
                object[] outParam = (object[])miCallMethod.Invoke(helper, callParams);

                if (outParam != null)
                    ret = outParam;
            }
            catch (Exception ex)
            {
                // Unlike CallWebAdminHelperMethod, this keeps only the inner message. Callers
                // always receive a plain Exception, whatever the original type was.
                if (ex.InnerException != null)
                {
                    if(ex.InnerException.InnerException!=null)
                        throw new Exception(ex.InnerException.InnerException.Message);
                    else if (ex.InnerException != null)
                        throw new Exception(ex.InnerException.Message);
                }
                else
                {
                    throw new Exception(ex.Message);
                }

            }

            return ret;
        }

        /// <summary>
        /// Passes only the property name to the helper and returns its result unchanged. Returns
        /// null when the helper or the method is unavailable.
        /// </summary>
        public object GetWebAdminHelperProperty(String virtualPath,String appPath,bool isMembership, string propertyName)
        {
            // Get the provider
            object ret = null;

            object helper = GetConfigurationHelper(virtualPath, appPath);
            if (helper == null)
                return ret;

            string helperMethodName = string.Empty;
            if (isMembership)
                helperMethodName = "GetMembershipProviderProperty";
            else
                helperMethodName = "GetRoleProviderProperty";

            Type webAdminType = Type.GetType(AssemblyVersionString);

            BindingFlags flags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
            MethodInfo miCallMethod = webAdminType.GetMethod(helperMethodName, flags);
            if (miCallMethod == null)
                return ret;

     
            object[] callParams = new object[] { propertyName };
            try
            {
                ret = miCallMethod.Invoke(helper, callParams);
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null)
                {
                    if(ex.InnerException.InnerException!=null)
                        throw new Exception(ex.InnerException.InnerException.Message);
                    else if (ex.InnerException != null)
                        throw new Exception(ex.InnerException.Message);
                }
                else
                {
                    throw new Exception(ex.Message);
           
                }

            }

            return ret;
        }


        /// <summary>
        /// Builds an assembly-qualified type name from the full name of the loaded System.Web
        /// assembly. Type.GetType therefore resolves the helper against the same version, culture
        /// and key as the running System.Web.
        /// </summary>
        private string AssemblyVersionString
        {
            get
            {
                return "System.Web.Administration.WebAdminConfigurationHelper, " + typeof(HttpRequest).Assembly.GetName().ToString();
            }
        }


        /// <summary>
        /// This gets the configuration helper that we need to modify configuration settings.
        /// We have to use this because we cannot modify the provider properties using 
        /// typical static approach as the object is stored in the application state.
        /// </summary>
        private object GetConfigurationHelper(string virtualPath, string filePath)
        {
            string assemblyName = AssemblyVersionString;

            Type type = Type.GetType(assemblyName);

            // The key is the hexadecimal hash of the two paths joined together. The same pair
            // gives the same application ID, so repeated calls reach the same hosted application.
            // Passing failIfExists as false lets CreateObject return an existing object, and
            // passing throwOnError as true makes failures throw.
            string key = (virtualPath + filePath).GetHashCode().ToString("x", CultureInfo.InvariantCulture);
            object helper = ApplicationManager.GetApplicationManager().CreateObject(key, type, virtualPath, filePath, false, true);
            return helper;
        }
    }
