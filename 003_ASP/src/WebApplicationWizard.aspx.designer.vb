Partial Public Class Applications_WebApplicationWizard

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    Protected ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btnFinishWizardCallbackButton control.
    '''</summary>
    Protected btnFinishWizardCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnCancelWizardCallbackButton control.
    '''</summary>
    Protected btnCancelWizardCallbackButton As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''lblNewWebSiteHeader control.
    '''</summary>
    Protected lblNewWebSiteHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NewWebSiteTabPanel control.
    '''</summary>
    Protected NewWebSiteTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''lblLayersHeader control.
    '''</summary>
    Protected lblLayersHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LayersTabPanel control.
    '''</summary>
    Protected LayersTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''lblTasksHeader control.
    '''</summary>
    Protected lblTasksHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TasksTabPanel control.
    '''</summary>
    Protected TasksTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''lblMapElementsHeader control.
    '''</summary>
    Protected lblMapElementsHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MapElementsTabPanel control.
    '''</summary>
    Protected MapElementsTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''lblPagePropertiesHeader control.
    '''</summary>
    Protected lblPagePropertiesHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PagePropertiesTabPanel control.
    '''</summary>
    Protected PagePropertiesTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''lblLocalServersHeader control.
    '''</summary>
    Protected lblLocalServersHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LocalServersTabPanel control.
    '''</summary>
    Protected LocalServersTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''lblSummaryHeader control.
    '''</summary>
    Protected lblSummaryHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SummaryTabPanel control.
    '''</summary>
    Protected SummaryTabPanel As Global.AjaxControlToolkit.TabPanel

    '''<summary>
    '''TabContainer control.
    '''</summary>
    Protected TabContainer As Global.AjaxControlToolkit.TabContainer

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Returns a strongly typed context-specific property bag for web applications
    '''</summary>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Returns an application instance in the global.asax file
    '''</summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
