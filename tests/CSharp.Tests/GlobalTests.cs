/*
 * One test puts a value in the wizard's state inside a session context and checks that
 * Global.asax's Session_End, run through reflection, leaves that state empty.
 */
using System.IO;
using System.Linq;
using System.Reflection;
using System.Web;
using System.Web.SessionState;
using ESRI.ArcGIS.ADF.ApplicationBuilder;
using Xunit;

namespace CSharp.Tests
{
    public class GlobalTests
    {
        // when a session ends, Global.asax disposes what the session holds, such as the wizard's state
        [Fact]
        public void SessionEndDisposesTheWizardStateKeptInTheSession()
        {
            HttpContext context = new HttpContext(new HttpRequest("WebApplicationWizard.aspx", "http://localhost/WebApplicationWizard.aspx", ""), new HttpResponse(new StringWriter()));
            // An in-process session container with a new item collection and a 20-minute timeout
            // gives the context a session for the wizard's state to live in.
            SessionStateUtility.AddHttpSessionStateToContext(context, new HttpSessionStateContainer("session", new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            HttpContext.Current = context;
            try
            {
                WizardState.Current.TempSettings["MapTitle"] = "Parcels";

                // the runtime hands the ending session to the application through its context
                ASP.global_asax application = new ASP.global_asax();
                // The context field is found as the first non-public instance field of type
                // HttpContext, not by its name.
                typeof(HttpApplication).GetFields(BindingFlags.NonPublic | BindingFlags.Instance).First(f => f.FieldType == typeof(HttpContext)).SetValue(application, context);
                typeof(ASP.global_asax).GetMethod("Session_End", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(application, new object[] { application, System.EventArgs.Empty });

                Assert.Empty(WizardState.Current.TempSettings);
            }
            finally
            {
                // This runs even when an assertion fails, so no later test sees this context.
                HttpContext.Current = null;
            }
        }
    }
}
