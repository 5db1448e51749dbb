/*
 * Builds new ASP.global_asax application objects through a static method, so callers never need an
 * instance of this class.
 */
namespace __ASP {
    using System.Web;
    using System.Web.Security;
    using System.Web.Caching;
    using System.Web.SessionState;
    using System.Web.Profile;
    using System.Xml.Xsl;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;
    using System.Web.UI.WebControls.WebParts;
    
    /// <summary>
    /// Used by App_global.asax.
    /// </summary>
    internal class FastObjectFactory_app_global_asax {
        /// <summary>
        /// The private constructor keeps outside code from creating instances.
        /// </summary>
        private FastObjectFactory_app_global_asax() {
        }
        
        /// <summary>
        /// Returns each new application object typed as object, so callers must cast it to reach
        /// its handlers.
        /// </summary>
        private static object Create_ASP_global_asax() {
            return new ASP.global_asax();
        }
    }
}
