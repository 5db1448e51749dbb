using System;
using System.Web;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.Web.Services;
using System.Web.Security;

using ESRI.ArcGIS.ADF.ApplicationBuilder;
using ESRI.ArcGIS.ADF.ComponentModel;


    
    /// <summary>
    /// Implements Impersonation for Windows Vista
    /// </summary>
    public class WindowsVistaImpersonation : System.IDisposable
    {
        private ESRI.ArcGIS.ADF.Impersonation impersonation = null;

        //default to get out the user's Server Processes settings
        private ESRI.ArcGIS.ADF.Impersonation.LogonSessionType _impersonateLogonType = ESRI.ArcGIS.ADF.Impersonation.LogonSessionType.Batch;

        /// <summary>
        /// constructor with default setting for ImpersonateLogonType
        /// </summary>
        public WindowsVistaImpersonation()
        {
        }

        /// <summary>
        /// constructor with parameter to decide the ImpersonateLogonType
        /// </summary>
        /// <param name="isRemoteOperation">a boolean value to decide the ImpersonateLogonType</param>
        public WindowsVistaImpersonation(bool isRemoteOperation)
        {
            if (isRemoteOperation)
                _impersonateLogonType = ESRI.ArcGIS.ADF.Impersonation.LogonSessionType.NewCredentials;
        }

        /// <summary>
        /// Gets or sets the logonType for Impersonate
        /// </summary>
        private ESRI.ArcGIS.ADF.Impersonation.LogonSessionType ImpersonateLogonType
        {
            get { return _impersonateLogonType; }
            set { _impersonateLogonType = value; }
        }

        /// <summary>
        /// Impersonates the user being managed, only if the server is vista and above
        /// </summary>
        public void Impersonate()
        {
            //OS version check. Check for Vista
            if (System.Environment.OSVersion.Platform == System.PlatformID.Win32NT &&
                System.Environment.OSVersion.Version.Major > 5)
            {
                impersonation = new ESRI.ArcGIS.ADF.Impersonation();

                MembershipUser user = Membership.GetUser();
                if (user != null)
                {
                    string providerKey = user.ProviderUserKey.ToString();
                    ESRI.ArcGIS.ADF.Identity identity = ESRI.ArcGIS.ADF.Identity.FromString(providerKey);
                    if (identity != null)
                    {
                        impersonation.Impersonate(identity.UserName,
                                                      identity.Password,
                                                      identity.Domain,
                                                      ImpersonateLogonType);
                    }
                }
            }
        }

        public void UndoImpersonation()
        {
            //OS version check. Check for Vista
            if (System.Environment.OSVersion.Platform == System.PlatformID.Win32NT &&
                System.Environment.OSVersion.Version.Major > 5)
            {
                if (impersonation != null && impersonation.IsImpersonating)
                    impersonation.UndoImpersonation();
            }
        }

        /// <summary>
        /// Implement the IDisposable interface
        /// </summary>
        public void Dispose()
        {
            UndoImpersonation();
        }

    }
