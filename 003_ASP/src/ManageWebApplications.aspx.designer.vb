Partial Public Class Applications_ManageWebApplications

    '''<summary>
    '''Head1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btnSwitchPageNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSwitchPageNumber As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnRenameSite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRenameSite As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnValidateSiteBeforeEdit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnValidateSiteBeforeEdit As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnValidateSiteBeforeSecuring control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnValidateSiteBeforeSecuring As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnDeleteSite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDeleteSite As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnRestartSite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRestartSite As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnCopySite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnCopySite As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnUpgradeSite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnUpgradeSite As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnMigrateAllSites control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnMigrateAllSites As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''Label1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblErrorInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblErrorInfo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnYes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnYes As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnNo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''WarnBeforeEditingPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WarnBeforeEditingPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnModalWarning control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnModalWarning As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''WarnAboutEditExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WarnAboutEditExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Label2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''desc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected desc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label15 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Literal2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Literal2 As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''lstAvailableTemplates control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lstAvailableTemplates As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgUgradeMigrateProgressBar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected imgUgradeMigrateProgressBar As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnUpgradeApp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnUpgradeApp As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnIncompatibleCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnIncompatibleCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''IncompatibleWebApplicacationDialog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected IncompatibleWebApplicacationDialog As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Image12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image12 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Image2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image2 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Image3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image3 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Image5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image5 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''imgLockIcon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected imgLockIcon As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''editPermissionsRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected editPermissionsRow As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''Image4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image4 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ApplicationsContextMenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ApplicationsContextMenu As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnShowIncompatibleDialog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnShowIncompatibleDialog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''IncompatibleAppDialogExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected IncompatibleAppDialogExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Label6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''copyProgressBar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected copyProgressBar As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnCopyOk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnCopyOk As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCopyCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnCopyCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CopyWebApplicationDialogPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected CopyWebApplicationDialogPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnCopyWebApplicationDialogLaunch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnCopyWebApplicationDialogLaunch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CopyWebApplicationDialogExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected CopyWebApplicationDialogExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''permissionDialogPlaceHolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected permissionDialogPlaceHolder As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Label12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label14 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''migrateAppsProgress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected migrateAppsProgress As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lnkViewMigrateReport control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lnkViewMigrateReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnMigrateAllApps control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnMigrateAllApps As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UnMigratedApplicationsDialog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected UnMigratedApplicationsDialog As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnMigrateApplicationsDialogLaunch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnMigrateApplicationsDialogLaunch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MigrateApplicationsLaunch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected MigrateApplicationsLaunch As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''lblVerifyingSite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblVerifyingSite As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblDeletingSite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblDeletingSite As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ProgressBarPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ProgressBarPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnProgressBarDialogLaunch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnProgressBarDialogLaunch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ProgressBarDialogLaunch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ProgressBarDialogLaunch As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Image1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''cmdCreateApplication control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected cmdCreateApplication As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''dtlSites control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected dtlSites As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''SitesListingPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected SitesListingPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblErrMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblErrMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
