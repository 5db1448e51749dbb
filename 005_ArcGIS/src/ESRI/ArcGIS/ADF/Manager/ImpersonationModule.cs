/*
 * HTTP module that runs each request's handler under a Windows identity tied to the signed-in
 * membership user. Before the handler runs, it reads the user, turns the provider user key into an
 * Identity and starts an Impersonation, which it parks in HttpContext.Items. After the handler,
 * and again at the end of the request, it undoes that impersonation and removes it.
 */
using System;
using System.Web;

namespace ESRI.ArcGIS.ADF.Manager
{
    public class ImpersonationModule : IHttpModule
    {
        #region IHttpModule Members

        public void Init(HttpApplication context)
        {
            context.PreRequestHandlerExecute += new EventHandler(Application_PreRequestHandlerExecute);
            context.PostRequestHandlerExecute += new EventHandler(Application_PostRequestHandlerExecute);
            // EndRequest reuses the undo handler so impersonation is reverted even when the
            // request ends without reaching PostRequestHandlerExecute; a second run does nothing
            // because the first run removed the item.
            context.EndRequest += new EventHandler(Application_PostRequestHandlerExecute);
        }

        public void Dispose()
        {
        }
        #endregion

        #region Application Events
        private void Application_PreRequestHandlerExecute(object source, EventArgs e)
        {
            HttpApplication application = (HttpApplication)source;
            HttpContext context = application.Context;
            

            System.Web.Security.MembershipUser membershipUser = null;
            try
            {
                // A failure to read the user is written to the console and treated as no user, so
                // the request runs without impersonation.
                membershipUser = System.Web.Security.Membership.GetUser();
            }
            catch (Exception ex)
            {
                Console.Write(ex.Message + "\r\n" + ex.StackTrace);
            }

            if (membershipUser != null)
            {
                // Find the identity from the membership provider
                string identityKey = membershipUser.ProviderUserKey.ToString();
                // A key that yields no Identity also leaves the request running under its normal
                // account.
                Identity identity = Identity.FromString(identityKey);

                if (identity != null)
                {
                    // Store the Impersonation object in the Request for disposal later
                    Impersonation impersonation = new Impersonation();
                    impersonation.Impersonate(identity.UserName, identity.Password, identity.Domain);

                    context.Items[Key_Impersonation] = impersonation;
                }
            }
        }

        private void Application_PostRequestHandlerExecute(object source, EventArgs e)
        {
            HttpApplication application = (HttpApplication)source;
            HttpContext context = application.Context;
            Impersonation impersonation = context.Items[Key_Impersonation] as Impersonation;

            if (impersonation != null && impersonation.IsImpersonating)
            {
                impersonation.UndoImpersonation();
                context.Items.Remove(Key_Impersonation);
            }
        }
        #endregion

        private const string Key_Impersonation = "ESRI.ArcGIS.Manager.ImpersonationModule.Impersonation";
    }
}
