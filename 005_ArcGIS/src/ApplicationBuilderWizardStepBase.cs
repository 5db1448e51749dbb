/*
 * Base class for wizard step pages. On the first load, not on postbacks, it registers browser
 * scripts that send the step back to the home page when it is opened outside a frame or popup,
 * stop Backspace from navigating away, and tell the parent wizard that the step has finished
 * loading. Between registering those scripts it fills the step from the model held in
 * WizardState.Current. A subclass supplies only WizardStepID and LoadFromModel and inherits the
 * whole sequence.
 */
using System;
using System.Web.UI;
using ESRI.ArcGIS.ADF.ApplicationBuilder;

public abstract class ApplicationBuilderWizardStepBase : Page, IApplicationBuilderWizardStep
{
    #region IBuilderWizardStep Members

    /// <summary>
    /// Identifier passed to the parent window's NotifyWizardOfLoadFinish once this step has loaded.
    /// </summary>
    public abstract string WizardStepID
    {
        get;
    }
    public abstract void LoadFromModel(ADFWebApplication model);
    #endregion

    #region Page overrides

    protected override void OnLoad(EventArgs e)
    {
        base.OnLoad(e);
        
        // Postbacks skip this block, so the scripts and the model load run once per visit and
        // LoadFromModel does not overwrite values the user has since posted back.
        if (!this.IsPostBack)
        {
            // redirect to main page if its loaded in main window
            // NOTE: We are placing the code in every page load as this container may be a popup
            //If user goes to popup window this.top != this.self is true.

            string redirectMainWindowScript = String.Format(@"
                                        if(top.location == self.location) //if current page ended up as the main window page
                                        {{
                                            // Redirect them to Home page
                                            var homePageUrl = '{0}';                                            
                                            top.location.href = homePageUrl;
                                        }}                                        
                                        ", Page.ResolveClientUrl("~/Default.aspx"));
            
            // Resolving ~/Default.aspx on the server gives the browser a URL that works from
            // whatever folder the step page sits in.
            ClientScript.RegisterClientScriptBlock(GetType(), "ensureFramework", redirectMainWindowScript, true);
            
            string disableBackPressScript = @"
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
            
            // Backspace is blocked only outside text, textarea and password inputs, so editing
            // still works; the script needs the ASP.NET AJAX client library (Sys and $addHandler)
            // on the page.
            ScriptManager.RegisterStartupScript(this, GetType(), "disableBackPress", disableBackPressScript,true);

            // When the session has no wizard state yet, Current creates an empty one whose model
            // is null, and the step loads nothing.
            if(WizardState.Current.ApplicationModel!=null)
                LoadFromModel(WizardState.Current.ApplicationModel);

            // The parent.ApplicationBuilderWizard guard keeps this from failing when no wizard
            // hosts the page; the step ID is placed between single quotes, so it must not contain
            // one.
            ScriptManager.RegisterStartupScript(this, GetType(), "NotifyOfLoad",
                    string.Format("if(parent.ApplicationBuilderWizard)parent.ApplicationBuilderWizard.NotifyWizardOfLoadFinish('{0}');", WizardStepID), true);
        }
    }
    #endregion

    /// <summary>
    /// Both scripts end with return false so the clicked button does not also post back; subclasses
    /// may override either one.
    /// </summary>
    protected virtual string CancelButtonJavascript
    {
        get
        {
            return "parent.ApplicationBuilderWizard.CancelWizard();return false;";
        }
    }
    protected virtual string FinishButtonJavascript
    {
        get
        {
            return "parent.ApplicationBuilderWizard.FinishWizard(this);return false;";
        }
    }
}
