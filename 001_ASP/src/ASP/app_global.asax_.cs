namespace ASP {
    using System;
    using System.Collections;
    using System.Web;
    using System.Web.Caching;
    using System.Web.Profile;
    using System.Web.Security;
    using System.Web.SessionState;
    using System.Xml.Xsl;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Net.Sockets;
    using ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer;
    using Resources;
    
    
    public class global_asax : System.Web.HttpApplication {
        
        private static bool __initialized;
        
        private void Application_Start(object sender, EventArgs e) {
        }
        
        private void Application_End(object sender, EventArgs e) {
        }
        
        private void Application_Error(object sender, EventArgs e) {
            // Code that runs when an unhandled error occurs 
            Exception err = Server.GetLastError();
            
            // check if there is an error
            if (err != null) {
                // check the base exception, this will tell us the type of exeception
                // occured like socket etc
                err = err.GetBaseException();
                string errMsg = string.Empty;
                string detailedErrMsg = string.Empty;
                string errPath = "~/ErrorPage.aspx";
                
                if (err is SocketException) {
                    errMsg = detailedErrMsg = ManagerResources.NoConnectionToService;
                    errPath = "~/NotConnected.aspx";
                }
                else if (err is InsufficientLicenseLevelException) {
                    InsufficientLicenseLevelException ex2 = err as InsufficientLicenseLevelException;
                    errPath = "~/InsufficientLicenseLevel.aspx?message=" + ex2.Message;
                }
                else if (err is SessionExpiredException) {
                    Response.Redirect("~/Login.aspx", true);
                    return;
                } else {
                    errMsg = err.Message;
                    detailedErrMsg = "Error Caught in Application_Error event\n" + 
                        "Error in: " + Request.Url.ToString() + "\n" + 
                        "Error Message:" + err.Message.ToString() + "\n" + 
                        "Stack Trace:" + err.StackTrace.ToString();
                }
                
                // Log the exception.
                try {
                    // log the detailed message to event viewer
                    EventLog.WriteEntry("ArcIMS Web Manager", detailedErrMsg, EventLogEntryType.Error);
                }
                catch {
                }
                
                // check if there is a aspnet partial request
                bool isPartialPagePostBack = (Request != null) && !string.IsNullOrEmpty(Request.Headers["x-microsoftajax"]);
                
                if (isPartialPagePostBack) {
                    // get the javascript message to be sent back in response
                    string script = GetPartialPagePostBackMessage(err);
                    
                    // clear the response (the html)
                    Response.Clear();
                    
                    // send the javascript message as response
                    Response.Write(script);
                    
                    // The following is REQUIRED for IIS to pass the error on to its error mechanism.  If
                    // it's absence causes problems with current logging, revisit request for partial postback
                    // error handling specifically.
                    Server.ClearError();
                } else {
                    // Unknown error so pass on to the error page.  an error
                    // is passed to error page so that it can display the error
                    Context.Items["errMsg"] = errMsg;
                    Context.Items["exceptionJSON"] = Utility.GetExceptionAsJSON(err);
                    if ((Request != null) && (Request.Url != null)) {
                        Context.Items["errSource"] = Request.Url.ToString();
                    }
                    // cannot use reponse.direct because of the following error
                    // "Thread was being aborted"
                    Server.Transfer(errPath);
                }
            }
        }
        
        private string GetPartialPagePostBackMessage(Exception ex) {
            string exceptionJSON = Utility.GetExceptionAsJSON(ex);
            string eventTarget = ((Request["__EVENTTARGET"] == null) ? string.Empty : Request["__EVENTTARGET"]);
            string javascript = string.Format("var f = window.ClientSideMessageDisplay ? ClientSideMessageDisplay.OnServer_ApplicationError:alert;f('{0}',{1});", HttpUtility.JavaScriptStringEncode(ex.Message), exceptionJSON);
            const string errorFormat =
                     "{0}|dataItemJson|{3}|{1}|" + // return the error message and stack as json
                    "0|postBackControlIDs|||0|updatePanelIDs|||0|childUpdatePanelIDs|||0|panelsToRefreshIDs|||0|asyncPostBackTimeout|||" +
                    "{2}|asyncPostBackControlIDs||{3}|"; // return last postback ctl name so event handlers can be rewired.
            return string.Format(errorFormat, javascript.Length, javascript, eventTarget.Length, eventTarget);
        }
        
        private void Session_Start(object sender, EventArgs e) {
        }
        
        private void Session_End(object sender, EventArgs e) {
            try {
                GISDataSourceLocal.ReleaseNonPooledContexts(Session);
            }
            catch {
            }

            foreach (object key in Session.Keys) {
                object value = Session[key as string];
                if (value is IDisposable) {
                    (value as IDisposable).Dispose();
                }
            }
        }
    }
}
