Option Strict On
Option Explicit On


Partial Public Class Modules_Applications_Wizard_SelectTasksStep

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btnLaunchTaskPanelPopup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchTaskPanelPopup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLaunchAvailableTasksPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchAvailableTasksPanel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLaunchConfirmDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchConfirmDelete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLaunchConfirmDeleteFolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchConfirmDeleteFolder As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblTaskTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblTaskTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlTaskConfigurator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected pnlTaskConfigurator As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''taskConfigurationPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected taskConfigurationPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''TaskPanelPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected TaskPanelPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''dataSourceDiscovery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected dataSourceDiscovery As Global.ASP.framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx

    '''<summary>
    '''lblTasksPrompt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblTasksPrompt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AvailableTasks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected AvailableTasks As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus

    '''<summary>
    '''btnAvailableTasksOk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnAvailableTasksOk As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAvailableTasksCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnAvailableTasksCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''AvailableTasksPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected AvailableTasksPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''LaunchAvailableTasksModalPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LaunchAvailableTasksModalPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''lblContents control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblContents As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Image1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''cmdAddService control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected cmdAddService As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Image9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image9 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''cmdDeleteService control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected cmdDeleteService As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''SelectedServicesTree control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected SelectedServicesTree As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus

    '''<summary>
    '''ServicesPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ServicesPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Label8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblMinCandidateScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblMinCandidateScore As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtMinCandidateScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected txtMinCandidateScore As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblMinMatchScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblMinMatchScore As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtMinMatchScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected txtMinMatchScore As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblShowAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblShowAll As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlShowAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ddlShowAll As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Label10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ServiceSettingsPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ServiceSettingsPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnSelectedTasksOk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSelectedTasksOk As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SelectedTasksPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected SelectedTasksPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''SelectedServicesModalPopup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected SelectedServicesModalPopup As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''lblRemoveTaskHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblRemoveTaskHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblConfirmDeleteTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblConfirmDeleteTask As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnRemoveTaskOK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveTaskOK As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnRemoveTaskCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveTaskCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ConfirmDeleteTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ConfirmDeleteTask As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ConfirmDeleteTaskPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ConfirmDeleteTaskPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''lblRemoveFolderHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblRemoveFolderHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblConfirmDeleteFolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblConfirmDeleteFolder As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnRemoveFolderOK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveFolderOK As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnRemoveFolderCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveFolderCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ConfirmDeleteFolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ConfirmDeleteFolder As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ConfirmDeleteFolderPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ConfirmDeleteFolderPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Label3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnInvalidTasksOk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnInvalidTasksOk As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''InvalidTaskConfigurationsPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected InvalidTaskConfigurationsPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''InvalidTaskConfigurationsPanelExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected InvalidTaskConfigurationsPanelExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''btnSetGeocodeServiceMinCandidateScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSetGeocodeServiceMinCandidateScore As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnSetGeocodeServiceMinMatchScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSetGeocodeServiceMinMatchScore As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnSetGeocodeServiceShowAllScore control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSetGeocodeServiceShowAllScore As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnResetGeocodeServiceSettings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnResetGeocodeServiceSettings As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnAddTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnAddTask As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnDeleteTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDeleteTask As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnRemoveSelectedService control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveSelectedService As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnLaunchInvalidTaskConfigurationsPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchInvalidTaskConfigurationsPanel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnValidateTaskConfigurations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnValidateTaskConfigurations As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''GeocodeResourceManager control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected GeocodeResourceManager As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.GeocodeResourceManager

    '''<summary>
    '''GeoprocessingResourceManager control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected GeoprocessingResourceManager As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.GeoprocessingResourceManager

    '''<summary>
    '''Label1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Image2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image2 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''LinkButton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LinkButton1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Image3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image3 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''LinkButton2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LinkButton2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Image4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image4 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''LinkButton3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LinkButton3 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnShowSelectedServices control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnShowSelectedServices As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Label2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NoTasksSelectedMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected NoTasksSelectedMsg As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''SelectedTasks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected SelectedTasks As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus

    '''<summary>
    '''btnEditPreviewNodeFinishCallback control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnEditPreviewNodeFinishCallback As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnConfigure control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnConfigure As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgProgressBarConfigure control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected imgProgressBarConfigure As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnConfigure2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnConfigure2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblConfigureMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblConfigureMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnReArrangeSelectedTasks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnReArrangeSelectedTasks As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnUp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnUp As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnDown control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDown As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnLeft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLeft As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnRight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRight As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnAddFolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnAddFolder As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnRemoveFolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveFolder As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btnPrevious control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnPrevious As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnNext control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnNext As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnFinish control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnFinish As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''visibleDialog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected visibleDialog As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''configuratorMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected configuratorMessage As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ExecuteJavascriptPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ExecuteJavascriptPanel As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
