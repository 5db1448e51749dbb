/*
 * Base class for module pages shown inside a framed manager shell. On a full request, OnInit first
 * checks that the page's menu item is allowed by the server's license level and edition, and
 * throws if it is not. It then registers client scripts that send a stand-alone load to the home
 * page, update the shell's menu highlight and title, block backspace navigation, and apply image
 * and CSS fixes. Last, it records the page in session. ModuleId and MenuItemId both come from the
 * page's virtual path and feed the lookup, the scripts and the session record.
 */
namespace ESRI.ArcGIS.ADF.Manager.Framework
{
    using System;
    using System.Web;
    using System.Web.UI;
    using Resources;

    public abstract class ManagerWebPage : Page
    {
        /// <summary>
        /// Created and added in CreateChildControls, so it is null until child controls have been
        /// built.
        /// </summary>
        protected ClientSideMessageDisplay ClientSideMessageDisplay;

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);

            // Callbacks and partial postbacks skip everything below, so the license check, script
            // registration and session tracking happen only on full requests.
            if (!this.IsAsyncPostback)
            {
                // observes whether the menu Item page is allowed access
                var menuItem = ManagerApplication.FindMenuItem(this.ModuleId, this.MenuItemId);
                // Pages with no matching menu item, or whose item is not SOMDependent, skip the
                // license check.
                if (menuItem != null && menuItem.SOMDependent)
                {
                    // ensure when user is directly navigated to menu item page that it is accessible to license level
                    var somEdition = SOMStatusProviderFactory.GetSOMServerEdition();
                    var somLevel = SOMStatusProviderFactory.GetSOMServerLevel();
                    // Throws before any script is registered, so the request fails instead of
                    // rendering a page the license does not cover.
                    this.AssertServerLevelAndEditionForMenuItem(menuItem, somLevel, somEdition);
                }
                // Doubled braces are String.Format escapes, and {0} becomes the client URL of
                // ~/Default.aspx; the redirect fires only when the page is the top window rather
                // than a frame of the shell.
                string ensureMenuItemTemplate = @"
                                        if(top.location == self.location) //if current page ended up as the main window page
                                        {{
                                            // Redirect them to Home page
                                            var homePageUrl = '{0}';                                            
                                            top.location.href = homePageUrl;
                                        }}
                                        ";
                this.ClientScript.RegisterClientScriptBlock(this.GetType(), "ensureFramework", String.Format(ensureMenuItemTemplate, this.Page.ResolveClientUrl("~/Default.aspx")), true);

                // Both calls are guarded by top.ManagerApplication, so nothing happens when the
                // top window has no shell object; the ids are ModuleId and MenuItemId, e.g.
                // 'MyModule' and 'Default'.
                var selectorScriptTemplate = "if(top.ManagerApplication){{ top.ManagerApplication.StopModalPopUp();top.ManagerApplication.HighlightMenuItem('{0}','{1}');}}";

                string selectorScript =
                    String.Format(
                        selectorScriptTemplate, this.ModuleId, this.MenuItemId);

                // The base PageTitle returns null, so the title call is appended only when a
                // subclass overrides it.
                if (this.PageTitle != null)
                {
                    selectorScript += String.Format(
                        "if(top.ManagerApplication) top.ManagerApplication.SetPageTitle('{0}');",
                        this.PageTitle);
                }

                this.ClientScript.RegisterStartupScript(
                    this.GetType(), "NavPanelSynch",
                    selectorScript, true);

                // Cancels backspace unless the key event targets a text, textarea or password
                // input; it relies on the ASP.NET AJAX client library (Sys, $addHandler).
                string disableBackSpaceJS = @"
                                        function _disableBackSpace(event)
                                        {                                              
                                            var e = event ? event : window.event;
                                            var target = e.target ? e.target : e.srcElement;                                                      
                                            if(e.keyCode == Sys.UI.Key.backspace) {                                                                                                   
                                                if(!(target.type == 'text' || target.type == 'textarea' || target.type == 'password')) {
                                                    e.preventDefault();return false;
                                                }
                                            }                                            
                                        }                 
                                        var elem = (Sys.Browser.agent == Sys.Browser.Firefox) ? document.documentElement : document.body;                          
                                        $addHandler(elem,'keydown',_disableBackSpace);                                        
                                        ";

                ScriptManager.RegisterStartupScript(this, this.GetType(), "disableBackPress", disableBackSpaceJS, true);
                this.ClientScript.RegisterClientScriptInclude("pngfix", this.Page.ResolveUrl("~/Framework/javascript/pngfix.js"));
                this.ClientScript.RegisterStartupScript(this.GetType(), "CallPngFix", String.Format("pngFix(\"{0}\");", this.Page.ResolveUrl("~/Framework/images/blank.gif")), true);
                // The value is already a complete script tag, hence addScriptTags is false; the
                // next registration calls the cssFix function it loads.
                this.ClientScript.RegisterStartupScript(this.GetType(), "cssFix", String.Format("<script type='text/javascript'  src='{0}'></script>", this.Page.ResolveUrl("~/Framework/javascript/ie6CssFix.js")), false);
                this.ClientScript.RegisterStartupScript(this.GetType(), "CallCssFix", "cssFix();", true);
                this.TrackCurrentPageBeingViewed();
            }
        }

        private void AssertServerLevelAndEditionForMenuItem(IManagerMenuItem menuItem, ServerLevel somLevel, ServerEdition somEdition)
        {
            // The enums are compared by their underlying values, so access fails when either the
            // required level or the required edition is greater than the server's.
            if(menuItem.ServerLevel > somLevel || menuItem.ServerEdition > somEdition)
            {
                var templateMsg = HttpContext.GetGlobalResourceObject("ManagerResources", "InsufficientLicenseLevelMsg") as string;
                // The resource template receives the server's edition name as {0} and its level
                // name as {1}.
                var msg = String.Format(templateMsg, Enum.GetName(typeof(ServerEdition), somEdition), Enum.GetName(typeof(ServerLevel), somLevel));
                throw new InsufficientLicenseLevelException(msg);
            }
        }

        private bool IsAsyncPostback
        {
            get
            {
                // A page callback counts as async too; with no ScriptManager on the page, the
                // request is treated as a full one.
                if (this.Page.IsCallback)
                    return true;
                var manager = ScriptManager.GetCurrent(this);
                return manager != null && manager.IsInAsyncPostBack;
            }
        }

        protected override void CreateChildControls()
        {
            base.CreateChildControls();
            this.ClientSideMessageDisplay = new ClientSideMessageDisplay();
            this.Controls.Add(this.ClientSideMessageDisplay);
        }

        protected virtual string ModuleId
        {
            get
            {
                // assumes the page is located under the Modules folder and the second level folder 
                // is the module id. e.g ~/Modules/MyModule/Default.aspx
                var appRelativePath = this.Page.AppRelativeVirtualPath;
                var menuItemPath = appRelativePath.Replace("~/Modules/", "");
                int slaIndex = menuItemPath.IndexOf('/');
                // Needs a folder after ~/Modules/: for ~/Modules/MyModule/Default.aspx the prefix
                // removal leaves MyModule/Default.aspx, the first slash is at index 8, and the
                // result is MyModule; with no slash, IndexOf gives -1 and Substring throws.
                return menuItemPath.Substring(0, slaIndex);
            }
        }

        protected virtual string MenuItemId
        {
            get
            {
                int slaIndex = this.Page.AppRelativeVirtualPath.LastIndexOf('/');
                // Takes the file name after the last slash and removes .aspx, so
                // ~/Modules/MyModule/Default.aspx gives Default.
                return this.Page.AppRelativeVirtualPath.Substring(slaIndex + 1).Replace(".aspx", "");
            }
        }

        protected virtual string PageTitle
        {
            get
            {
                return null;
            }
        }

        private void TrackCurrentPageBeingViewed()
        {
            // Stores the two ids joined by a colon, e.g. MyModule:Default.
            this.Session["CurrentPageBeingViewed"] = String.Format("{0}:{1}", this.ModuleId, this.MenuItemId);
        }

        public override string StyleSheetTheme
        {
            // Only the getter is overridden, so every read of the theme goes to ThemeLocalizer.
            get { return ThemeLocalizer.GetTheme(); }
        }
    }
}
