Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Modules_Applications_Wizard_SelectLayersStep

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''dataSourceDiscovery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected dataSourceDiscovery As Global.ASP.framework_usercontrols_datasourcediscovery_datasourcediscovery_ascx

    '''<summary>
    '''btnLaunchCoOrdinateSystemWarning control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchCoOrdinateSystemWarning As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLaunchConfirmDeleteLayer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchConfirmDeleteLayer As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLaunchNoRemoveSubLayerMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchNoRemoveSubLayerMsg As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnWarningOk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnWarningOk As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CoOrdinateSystemChangedWarningPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected CoOrdinateSystemChangedWarningPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''LaunchCoOrdinateSystemWarning control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LaunchCoOrdinateSystemWarning As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''lblNoSubLayerHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblNoSubLayerHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNoRemoveLayer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblNoRemoveLayer As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnNoRemoveLayerOK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnNoRemoveLayerOK As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''NoRemoveSublayer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected NoRemoveSublayer As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''CantRemoveSubLayerPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected CantRemoveSubLayerPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''lblRemoveLayerHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblRemoveLayerHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblConfirmDeleteLayer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblConfirmDeleteLayer As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnRemoveLayerOK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveLayerOK As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnRemoveLayerCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnRemoveLayerCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ConfirmDeleteLayer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ConfirmDeleteLayer As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ConfirmDeleteLayerPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected ConfirmDeleteLayerPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''Navigation1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Navigation1 As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Navigation

    '''<summary>
    '''imgZoomSliderTop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected imgZoomSliderTop As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''imgZoomSliderBottom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected imgZoomSliderBottom As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Map2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Map2 As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.Map

    '''<summary>
    '''MapResourceManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected MapResourceManager1 As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.MapResourceManager

    '''<summary>
    '''Label4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtLeftX control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected txtLeftX As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLeftY control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected txtLeftY As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnResetMapExtent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnResetMapExtent As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''Label5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtRightX control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected txtRightX As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtRightY control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected txtRightY As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblRefreshingMap control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblRefreshingMap As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnSetMapExtent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSetMapExtent As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MapPreviewPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected MapPreviewPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''LaunchMapPreviewModalPopupExtender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LaunchMapPreviewModalPopupExtender As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''btnUpCallback control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnUpCallback As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnDownCallback control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDownCallback As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDelete As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnSetPrimaryMapResource control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSetPrimaryMapResource As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnSetMapCustomExtent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSetMapCustomExtent As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnClearMapExtent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnClearMapExtent As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnSaveLayerFormatBeforeFinish control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnSaveLayerFormatBeforeFinish As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''btnDisplayPreviewMap control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDisplayPreviewMap As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton

    '''<summary>
    '''Label1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Image1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''LinkButton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LinkButton1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Image9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Image9 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''LinkButton2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LinkButton2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblCurrent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblCurrent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NoLayersSelectedMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected NoLayersSelectedMsg As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''SelectedMapServicesTree control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected SelectedMapServicesTree As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.TreeViewPlus

    '''<summary>
    '''btnUp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnUp As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnDown control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnDown As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lblProperties control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblProperties As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MapServicePropertiesEditor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected MapServicePropertiesEditor As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''LayerFormatEditor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LayerFormatEditor As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.LayerFormatEditor

    '''<summary>
    '''LayerDefinitionEditorPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LayerDefinitionEditorPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Label7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NoPropertiesForLayerPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected NoPropertiesForLayerPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''LayerProperties control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected LayerProperties As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Label2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPrimaryMapResourcePrompt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lblPrimaryMapResourcePrompt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lstPrimaryMapResources control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected lstPrimaryMapResources As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Label3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''rdoUseDefaultExtent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rdoUseDefaultExtent As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rdoUseCustomExtent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected rdoUseCustomExtent As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''btnInitialExtentMapLaunch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnInitialExtentMapLaunch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLaunchMapDialog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnLaunchMapDialog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnPreviewMapDisplay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected btnPreviewMapDisplay As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgMapPreviewProgress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected imgMapPreviewProgress As Global.System.Web.UI.WebControls.Image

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
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
