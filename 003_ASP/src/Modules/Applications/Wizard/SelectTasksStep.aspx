<%@ Page language="vb" Codebehind="SelectTasksStep.aspx.vb" EnableEventValidation="false" AutoEventWireup="false" Inherits="Modules_Applications_Wizard_SelectTasksStep" Theme="SiteBuilder" Culture="auto" meta:resourcekey="PageResource1" UICulture="auto" %>
<%@ Register TagPrefix="esriADF" Namespace="ESRI.ArcGIS.ADF.Web.UI.WebControls" Assembly="ESRI.ArcGIS.ADF.Web, Version=9.3.1, Culture=neutral, PublicKeyToken=8fc3cc631e44ad86"%>
<%@ Register Src="../../../Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx" TagName="DataSourceDiscovery"
    TagPrefix="uc1" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head runat="server" >
    <title runat="server" meta:resourcekey="TitleResource1">Select Tasks</title>
    
    <script type="text/javascript" src="../javascript/SelectTasksStep.js"></script>       
</head>
    <body onload="CheckForDataSourcesChanged(document);$get('form1').setAttribute('autocomplete', 'off');">
    <form id="form1" runat="server">
    <asp:ScriptManager id="ScriptManager1" AsyncPostBackTimeout="7500" EnablePageMethods="true" runat="server" />   
    <asp:Button Runat="server" ID="btnLaunchTaskPanelPopup" Style="display:none"></asp:Button>
    <asp:Button Runat="server" ID="btnLaunchAvailableTasksPanel" Style="display:none" ></asp:Button>
    <asp:Button Runat="server" ID="btnLaunchConfirmDelete" Style="display:none"></asp:Button> 
    <asp:Button Runat="server" ID="btnLaunchConfirmDeleteFolder" Style="display:none"></asp:Button>         
    <asp:panel runat="server" ID="taskConfigurationPanel" Style="display:none;background-color: White">
        <table id="taskConfigurationLayout" cellpadding="10">
            <tr>
                <td class="modalDialogHeaderRow">
                    <asp:Label ID="lblTaskTitle" runat="server" Text='<% $Resources:ManagerResources, TaskConfigurationPrompt %>' meta:resourcekey="lblTaskTitleResource1"></asp:Label>
                </td>
            </tr>
            <tr>
                <td>
                    <asp:panel runat="server" ID="pnlTaskConfigurator" BackColor="White">
                    </asp:panel>
                </td>
            </tr>
        </table>                
    </asp:panel>
    <ajaxToolkit:ModalPopupExtender ID="TaskPanelPopupExtender" runat="server" BackgroundCssClass="modalBackClass"
            TargetControlID="btnLaunchTaskPanelPopup" X="0" Y="0" PopupControlID="taskConfigurationPanel">
    </ajaxToolkit:ModalPopupExtender>                 
           
    <uc1:DataSourceDiscovery ID="dataSourceDiscovery" ExplorerWidth="241px" ExplorerHeight="238px"
        ServiceDetailsWidth="350px" ServiceDetailsHeight="275px" runat="server"  Include_OGC_WMS_DataSources="false" 
            ArcGISServerOnly="false" DoubleClickJavascript="document.getElementById('btnAddSelectedService').onclick();"/>
    <asp:panel runat="server" ID="AvailableTasksPanel" BackColor="White" 
        style="display:none" DefaultButton="btnAvailableTasksOk">
        <table id="AvailableTasksLayout" cellpadding="10">
            <tr>
                <td class="modalDialogHeaderRow">
                    <asp:Label ID="lblTasksPrompt" runat="server" Text='<% $Resources:ManagerResources, SelectTasksLabel4 %>' 
                        meta:resourcekey="lblTasksPromptResource1"></asp:Label></td>
            </tr>
            <tr>
                <td>
                &nbsp;
                </td>
            </tr>
            <tr>
                <td>
                    <esriADF:TreeViewPlus runat="server" ID="AvailableTasks" BackColor="White" Font-Size="8pt" Font-Names="Verdana" ForeColor="Black" Height="238px" Width="241px" BorderColor="#E0E0E0" BorderStyle="Solid" BorderWidth="1px" EnableViewState="False" UseDefaultWebResources="True" style="overflow: auto" OnNodeSelected="AvailableTasks_NodeSelected" meta:resourcekey="AvailableTasksResource1">
                    </esriADF:TreeViewPlus>
                </td>
            </tr>
            <tr>
                <td align="right">
                    <asp:Button ID="btnAvailableTasksOk" runat="server" Width="75px" Text='<% $Resources:ManagerResources, Ok %>' meta:resourcekey="btnAvailableTasksOkResource1"></asp:Button>&nbsp;
                    <asp:Button ID="btnAvailableTasksCancel" runat="server" Width="75px" Text='<% $Resources:ManagerResources, Cancel %>' meta:resourcekey="btnAvailableTasksCancelResource1"></asp:Button>
                </td>
            </tr>
        </table>
    </asp:panel>    
    <ajaxToolkit:ModalPopupExtender ID="LaunchAvailableTasksModalPopupExtender" runat="server"
        BackgroundCssClass="modalBackClass" CancelControlID="btnAvailableTasksCancel"
        OnCancelScript="top.ManagerApplication.StopModalPopUp();" OkControlID="btnAvailableTasksOk"
        OnOkScript="AvailableTasks_OnPicked();" X="20" Y="30" TargetControlID="btnLaunchAvailableTasksPanel"
        PopupControlID="AvailableTasksPanel">
    </ajaxToolkit:ModalPopupExtender>
     
    <asp:panel runat="server" ID="SelectedTasksPanel" style="display:none;" BackColor="White" DefaultButton="btnSelectedTasksOk">                                                        
        <table id="SelectedTasksPanelContainer" width="720px" cellpadding="10">
            <tr class="modalDialogHeaderRow">
                <td colspan="2">
                    <asp:Label ID="lblContents" runat="server" Text='<% $Resources:ManagerResources, SelectedServices %>' meta:resourcekey="lblContentsResource1"></asp:Label>
                </td>
            </tr>
            <tr style="vertical-align:top">            
                <td>
                    <table>
                        <tr>
                            <td>
                                <asp:Image ID="Image1" runat="server" ImageUrl="~/Modules/Applications/images/add-supp-service.gif" meta:resourcekey="Image1Resource1"></asp:Image>
                                <asp:HyperLink ID="cmdAddService" runat="server" Text='<% $Resources:ManagerResources, Add %>' meta:resourcekey="cmdAddServiceResource1"></asp:HyperLink>
                            </td>
                            <td> | </td>
                            <td>
                                <asp:Image ID="Image9" runat="server" ImageUrl="~/Modules/Applications/images/remove-supp-service.gif" meta:resourcekey="Image9Resource1"></asp:Image>
                                <asp:LinkButton ID="cmdDeleteService" runat="server"  Text='<% $Resources:ManagerResources, Delete %>' OnClientClick="DeleteSelectedSupportingService();return false;" meta:resourcekey="cmdDeleteServiceResource1"></asp:LinkButton>
                            </td>
                        </tr>
                        <tr>
                            <td colspan="3">
                            
                                <asp:panel runat="server" ID="ServicesPanel" Height="100%" Width="320px" GroupingText='<% $Resources:ManagerResources, Services %>' EnableTheming="false" style="margin: 5px 5px 5px 5px" meta:resourcekey="ServicesPanelResource1">
                   <div id="ServicesList" style="margin: 5px 5px 5px 5px;">
                   <esriADF:TreeViewPlus runat="server" ID="SelectedServicesTree" BackColor="White" Font-Size="8pt" Font-Names="Verdana" ForeColor="Black" Height="240px" Width="99%" BorderStyle="None" UseDefaultWebResources="True" style="overflow: auto;" meta:resourcekey="SelectedServicesTreeResource1" OnNodeSelected="SupportingServiceSelected">
                                    </esriADF:TreeViewPlus>
                   </div>
                </asp:panel>
                            
                            </td>
                        </tr>
                    </table>           
                </td>
                <td style="padding-left:1px">
                    <asp:Panel runat="server" ID="ServiceSettingsPanel" Height="100%" Width="340px" GroupingText='<% $Resources:ManagerResources, ServiceSettings %>' EnableTheming="false" meta:resourcekey="ServiceSettingsPanelResource1">
                    <table cellpadding="5">
                        <tr>
                        <td colspan="3">
                            <asp:Label ID="Label8" runat="server" Text='<% $Resources:ManagerResources, UseGeocodeServiceDefaultSettings %>' meta:resourcekey="Label8Resource1"></asp:Label><br>
                                <input type="radio"  name="GeocodeSettings" id="rbGeocodeCustomSettings" onclick="DisableDefaultGeocodeSettings(false);"/>
                                <asp:Label ID="Label9" runat="server" Text='<% $Resources:ManagerResources, SetGeocodeServiceCustomSettings %>' meta:resourcekey="Label9Resource1"></asp:Label>
                        </td>
                        </tr>
                        <tr>
                        <td>
                                <asp:Label ID="lblMinCandidateScore" runat="server" Text='<% $Resources:ManagerResources, GeocodeServiceMinCandidateScoreLabelText %>' meta:resourcekey="lblMinCandidateScoreResource1"></asp:Label>
                            </td>
                            <td>
                                <asp:TextBox ID="txtMinCandidateScore" runat="server" Width="60px" CssClass="disabledTxtBox" meta:resourcekey="txtMinCandidateScoreResource1"></asp:TextBox>                         
                            </td>
                            <td>
                                <asp:Label ID="Label6" runat="server" Text='<% $Resources:ManagerResources, GeocodeServiceMinCandidateScoreRange %>' meta:resourcekey="Label6Resource1"></asp:Label>
                            </td>
                            </tr>   
                            <tr> 
                            <td>
                                <asp:Label ID="lblMinMatchScore" runat="server" Text='<% $Resources:ManagerResources, GeocodeServiceMinMatchScoreLabelText %>' meta:resourcekey="lblMinMatchScoreResource1"></asp:Label>
                            </td>
                            <td>
                                <asp:TextBox ID="txtMinMatchScore" runat="server" Width="60px" CssClass="disabledTxtBox" meta:resourcekey="txtMinMatchScoreResource1"></asp:TextBox>                           
                            </td>
                            <td>
                                <asp:Label ID="Label7" runat="server" Text='<% $Resources:ManagerResources, GeocodeServiceMinMatchScoreRange %>' meta:resourcekey="Label7Resource1"></asp:Label>
                            </td>
                            </tr>
                            <tr>
                            <td>     
                                <asp:Label ID="lblShowAll" runat="server" Text='<% $Resources:ManagerResources, GeocodeServiceShowAllCandidateLabelText %>' meta:resourcekey="lblShowAllResource1"></asp:Label>
                            </td>
                            <td>
                                <asp:DropDownList ID="ddlShowAll" runat="server" Width="64px" meta:resourcekey="ddlShowAllResource1">
                                <asp:ListItem Text='<% $Resources:ManagerResources, FalseString %>' meta:resourcekey="ListItemResource1"></asp:ListItem>
                                <asp:ListItem Text='<% $Resources:ManagerResources, TrueString %>' meta:resourcekey="ListItemResource2"></asp:ListItem>
                            </asp:DropDownList>
                        </td>
                        <td>
                            
                        </td>
                        </tr>
                    </table>
                      </div>
                    <asp:Label ID="Label10" runat="server" Text='<% $Resources:ManagerResources, NoServiceSettings %>' meta:resourcekey="Label10Resource1"></asp:Label><br>
                        </div>
                      </div>
                   </asp:Panel>
                </td>                        
            </tr>        
            <tr>
                <td colspan="2" align="right" style="padding-right:20px">
                    <asp:Button ID="btnSelectedTasksOk" runat="server" Width="75px" Text='<% $Resources:ManagerResources, Ok %>' meta:resourcekey="btnSelectedTasksOkResource1"></asp:Button>                                        
                </td>
            </tr>               
        </table>              
    </asp:panel>    
    <ajaxToolkit:ModalPopupExtender ID="SelectedServicesModalPopup" runat="server" BackgroundCssClass="modalBackClass"
                OkControlID="btnSelectedTasksOk" OnOkScript="HideSupportingServicesPanel();" X="20" Y="30" TargetControlID="btnShowSelectedServices"
                PopupControlID="SelectedTasksPanel">
    </ajaxToolkit:ModalPopupExtender>
    
    <asp:panel runat="server" ID="ConfirmDeleteTask" BackColor="White" style="display:none">
        <table id="ConfirmDeleteTaskLayout" cellpadding="10">
            <tr>
                <td class="modalDialogHeaderRow">
                    <asp:Label ID="lblRemoveTaskHeader" runat="server" Text='<% $Resources:ManagerResources, RemoveTask %>' meta:resourcekey="lblRemoveTaskHeaderResource1"></asp:Label>
                </td>
            </tr>
            <tr>
                <td>
                    <asp:Label ID="lblConfirmDeleteTask" runat="server" Text='<% $Resources:ManagerResources, RemoveTaskAsk %>' meta:resourcekey="lblConfirmDeleteTaskResource1"></asp:Label>
                </td>
            </tr>
            <tr>
                <td align="right">
                    <asp:Button ID="btnRemoveTaskOK" runat="server" Width="75px" Text='<% $Resources:ManagerResources, Yes %>' meta:resourcekey="btnRemoveTaskOKResource1"></asp:Button>&nbsp;
                    <asp:Button ID="btnRemoveTaskCancel" runat="server" Width="75px" Text='<% $Resources:ManagerResources, No %>' meta:resourcekey="btnRemoveTaskCancelResource1"></asp:Button>
                </td>
            </tr>
        </table>
    </asp:panel>
    <ajaxToolkit:ModalPopupExtender ID="ConfirmDeleteTaskPopupExtender" runat="server"
        BackgroundCssClass="modalBackClass" OkControlID="btnRemoveTaskOK" X="50" Y="60" TargetControlID="btnLaunchConfirmDelete"
        PopupControlID="ConfirmDeleteTask" CancelControlID="btnRemoveTaskCancel" OnOkScript="doRemoveTask()"
        OnCancelScript="top.ManagerApplication.StopModalPopUp();">
    </ajaxToolkit:ModalPopupExtender>     

    <asp:panel runat="server" ID="ConfirmDeleteFolder" BackColor="White" style="display:none">
        <table cellpadding="10">
            <tr>
                <td class="modalDialogHeaderRow">
                    <asp:Label ID="lblRemoveFolderHeader" runat="server" Text='<% $Resources:ManagerResources, RemoveFolder %>' meta:resourcekey="lblRemoveFolderHeaderResource1"></asp:Label>
                </td>
            </tr>
            <tr>
                <td>
                    <asp:Label ID="lblConfirmDeleteFolder" runat="server" Text='<% $Resources:ManagerResources, ConfirmDelete %>' meta:resourcekey="lblConfirmDeleteFolderResource1"></asp:Label>
                </td>
            </tr>
            <tr>
                <td align="right">
                    <asp:Button ID="btnRemoveFolderOK" runat="server" Width="75px" Text='<% $Resources:ManagerResources, Yes %>' meta:resourcekey="btnRemoveFolderOKResource1"></asp:Button>&nbsp;
                    <asp:Button ID="btnRemoveFolderCancel" runat="server" Width="75px" Text='<% $Resources:ManagerResources, No %>' meta:resourcekey="btnRemoveFolderCancelResource1"></asp:Button>
                </td>
            </tr>
        </table>
    </asp:panel>
    <ajaxToolkit:ModalPopupExtender ID="ConfirmDeleteFolderPopupExtender" runat="server"
        BackgroundCssClass="modalBackClass" OkControlID="btnRemoveFolderOK" X="50" Y="60" TargetControlID="btnLaunchConfirmDeleteFolder"
        PopupControlID="ConfirmDeleteFolder" CancelControlID="btnRemoveFolderCancel" OnOkScript="doRemoveFolder()"
        OnCancelScript="top.ManagerApplication.StopModalPopUp();">
    </ajaxToolkit:ModalPopupExtender>     
    
    <asp:panel runat="server" ID="InvalidTaskConfigurationsPanel" BackColor="White" style="display:none">
        <table cellpadding="10">
            <tr>
                <td class="modalDialogHeaderRow">
                    <asp:Label ID="Label3" runat="server" Text='<% $Resources:ManagerResources, InvalidTaskConfigurationHeader %>' meta:resourcekey="Label3Resource1"></asp:Label>
                </td>
            </tr>
            <tr>
				<td>
					<table>
						<tr>
							<td>
								<asp:Label ID="Label4" runat="server" Text='<% $Resources:ManagerResources, InvalidTaskMessage %>' meta:resourcekey="Label4Resource1"></asp:Label>
							</td>
						</tr>
						<tr>
							<td>
								<div id="InvalidTasksMessages"></div>                    
							</td>
						</tr>
						<tr>
							<td>
								<asp:Label ID="Label5" runat="server" Text='<% $Resources:ManagerResources, InvalidTaskMessageCorrect %>' meta:resourcekey="Label5Resource1"></asp:Label>
							</td>
						</tr>
					</table>
				</td>
            </tr>            
            <tr>
                <td align="right">
                    <asp:Button ID="btnInvalidTasksOk" runat="server" Width="75px" Text='<% $Resources:ManagerResources, Ok %>' meta:resourcekey="btnInvalidTasksOkResource1"></asp:Button>
                </td>
            </tr>
        </table>
    </asp:panel>
    <ajaxToolkit:ModalPopupExtender ID="InvalidTaskConfigurationsPanelExtender" runat="server"
        BackgroundCssClass="modalBackClass" OkControlID="btnInvalidTasksOk" TargetControlID="btnLaunchInvalidTaskConfigurationsPanel"
        PopupControlID="InvalidTaskConfigurationsPanel" X="50" Y="60" OnOkScript="top.ManagerApplication.StopModalPopUp();">
    </ajaxToolkit:ModalPopupExtender>       
    
    <esriADF:CallbackButton ID="btnSetGeocodeServiceMinCandidateScore" runat="server" UseDefaultWebResources="True" OnClicked="SetGeocodeServiceMinCandidateScore" style="display:none" CallbackArgumentsJavaScript="'minCandidateScore='+g_minCandidateScore" meta:resourcekey="btnSetGeocodeServiceMinCandidateScoreResource1"></esriADF:CallbackButton>    
    <esriADF:CallbackButton ID="btnSetGeocodeServiceMinMatchScore" runat="server" UseDefaultWebResources="True" OnClicked="SetGeocodeServiceMinMatchScore" style="display:none" CallbackArgumentsJavaScript="'minMatchScore='+g_minMatchScore" meta:resourcekey="btnSetGeocodeServiceMinMatchScoreResource1"></esriADF:CallbackButton>    
    <esriADF:CallbackButton ID="btnSetGeocodeServiceShowAllScore" runat="server" UseDefaultWebResources="True" OnClicked="SetGeocodeServiceShowAllCandidates" style="display:none" CallbackArgumentsJavaScript="'showAllCandidates='+($get('ddlShowAll').selectedIndex==1)" meta:resourcekey="btnSetGeocodeServiceShowAllScoreResource1"></esriADF:CallbackButton>
    <esriADF:CallbackButton ID="btnResetGeocodeServiceSettings" runat="server" UseDefaultWebResources="true" OnClicked="ResetGeocodeServiceProperties" style="display:none" meta:resourcekey="btnResetGeocodeServiceSettingsResource1"></esriADF:CallbackButton>
    <esriADF:CallbackButton ID="btnAddTask" runat="server" UseDefaultWebResources="true" OnClicked="AddTaskToSelectedList" style="display:none" meta:resourcekey="btnAddTaskResource1"></esriADF:CallbackButton>
    <esriADF:CallbackButton ID="btnDeleteTask" runat="server" UseDefaultWebResources="true" OnClicked="RemoveSelectedTaskNode" style="display:none" meta:resourcekey="btnDeleteTaskResource1"></esriADF:CallbackButton>                                                         
    <esriADF:CallbackButton ID="btnRemoveSelectedService" runat="server" UseDefaultWebResources="true" OnClicked="RemoveSelectedServiceNode" style="display:none" meta:resourcekey="btnRemoveSelectedServiceResource1"></esriADF:CallbackButton>
    <asp:Button runat="server" ID="btnLaunchInvalidTaskConfigurationsPanel" Style="display:none"></asp:Button>
    <esriADF:CallbackButton ID="btnValidateTaskConfigurations" runat="server" UseDefaultWebResources="true" OnClicked="ValidateTaskConfigurations" style="display:none" meta:resourcekey="btnValidateTaskConfigurationsResource1"></esriADF:CallbackButton>
    <esriADF:GeocodeResourceManager ID="GeocodeResourceManager" runat="server" meta:resourcekey="GeocodeResourceManagerResource1" />
    <esriADF:GeoprocessingResourceManager ID="GeoprocessingResourceManager" runat="server" meta:resourcekey="GeoprocessingResourceManagerResource1" />    
    <div id="TaskSetupPanel" class="applicationBuilderWizardStep">        
        <table id="TaskSetupPanelLayout" class="applicationBuilderWizardStepBody">        
            <tr>
                <td style="width: 726px">
                    <asp:Label ID="Label1" runat="server" Text='<% $Resources:ManagerResources, SelectTasksLabel3 %>' meta:resourcekey="Label1Resource1"></asp:Label>
                    <br />
                    <br />
                    <div style="width: 241px; text-align: center; vertical-align: text-top">
                                <asp:Image ID="Image2" runat="server" ImageUrl="~/Modules/Applications/images/add-task.gif" meta:resourcekey="Image2Resource1"></asp:Image>
                                <asp:LinkButton ID="LinkButton1" runat="server"  Text='<% $Resources:ManagerResources, AddTask %>' OnClientClick="ShowAvailableTasksPanel();return false;" meta:resourcekey="LinkButton1Resource1"></asp:LinkButton> |                                    
                                <asp:Image ID="Image3" runat="server" ImageUrl="~/Modules/Applications/images/remove-task.gif" meta:resourcekey="Image3Resource1"></asp:Image>
                                <asp:LinkButton ID="LinkButton2" runat="server"  Text='<% $Resources:ManagerResources, RemoveTask %>' OnClientClick="return DeleteSelectedTask();" meta:resourcekey="LinkButton2Resource1"></asp:LinkButton> |                                                                        
                                <asp:Image ID="Image4" runat="server" ImageUrl="~/Modules/Applications/images/supporting-service.gif" meta:resourcekey="Image4Resource1"></asp:Image>
                                <asp:LinkButton ID="LinkButton3" runat="server"  Text='<% $Resources:ManagerResources, SupportingServices %>' OnClientClick="ShowSupportingServicesPanel();return false;" meta:resourcekey="LinkButton3Resource1"></asp:LinkButton>                                    
                                <asp:HyperLink ID="btnShowSelectedServices" runat="server" style="display:none" meta:resourcekey="btnShowSelectedServicesResource1"></asp:HyperLink>
                    </div>
                    <div style="height: 288px; width: 241px; border-right: #e0e0e0; 
                    border-top: #e0e0e0; border-left: #e0e0e0; border-bottom: #e0e0e0; border-style: solid;
                    border-width: 1px">
                        <div id="NoTasksSelectedMsg" runat="Server" 
                            style="display:none;height:287px; width:241px; border-right: #e0e0e0 1px solid; border-top: #e0e0e0 1px solid; border-left: #e0e0e0 1px solid; border-bottom: #e0e0e0 1px solid;">
                                                <asp:Label ID="Label2" runat="server" ForeColor="Silver" Width="236px" Text='<% $Resources:ManagerResources, NoTasksInApplication %>' meta:resourcekey="Label2Resource1"></asp:Label>
                                            </div>
                                            <div id="SelectedTasksSection" style="height:288px; width:241px;">
                                                <esriADF:TreeViewPlus runat="server" ID="SelectedTasks" BackColor="White" Font-Size="8pt" Font-Names="Verdana" ForeColor="Black" Height="288px" Width="241px" BorderColor="#E0E0E0" BorderStyle="Solid" BorderWidth="1px" EnableViewState="False" UseDefaultWebResources="True" style="overflow: auto" OnNodeClicked="SelectedTasks_NodeClicked" meta:resourcekey="SelectedTasksResource1">
                                                </esriADF:TreeViewPlus>                                                        
                                            </div>
                        <esriADF:CallbackButton Runat="server" ID="btnEditPreviewNodeFinishCallback" 
                            Style="display:none" OnClicked="FinishEditNode" CallbackArgumentsJavaScript="'editNodeValue=' + g_EditCellValue" Text="" CssClass="button" ></esriADF:CallbackButton>                                                                                                                                           
<asp:Button runat="server" ID="btnConfigure" OnClientClick="doConfigureTask();return false;" CssClass="button" Style="border-top-style: solid; border-right-style: solid; border-left-style: solid; border-bottom-style: solid;" BorderStyle="Solid" BorderWidth="1px" Text='<% $Resources:ManagerResources, ConfigureButton %>' meta:resourcekey="btnConfigureResource1"></asp:Button>
                                                <asp:Image ID="imgProgressBarConfigure" runat="server" ImageUrl="~/Framework/images/progressBar.gif" meta:resourcekey="imgProgressBarConfigureResource1" />
                                                <br />
                                                <asp:Button runat="server" ID="btnConfigure2" OnClick="btnConfigure_Click" CssClass="button" Style="display: none" BorderStyle="Solid" BorderWidth="1px" Text='<% $Resources:ManagerResources, ConfigureButton %>' meta:resourcekey="btnConfigure2Resource1"></asp:Button>
                                                <asp:Label ID="lblConfigureMsg" runat="server" CssClass="error-msg" Text="" meta:resourcekey="lblConfigureMsgResource1"></asp:Label>
                    </div>
                    <div style="float: right;padding-top:10px; height: 77px;">  
                        <esriADF:CallbackButton Runat="server" ID="btnReArrangeSelectedTasks" Style="display:none"
                            CallbackArgumentsJavaScript="'reArrangeSelectedTaskType='+$get('reArrangeSelectedTaskType').value;" 
                            OnClicked="ReArrangeSelectedTask" 
                            meta:resourcekey="btnReArrangeSelectedTasksResource1"></esriADF:CallbackButton>
                                            <asp:Image ID="btnUp" runat="server" ForeColor="#8080FF" ImageUrl="~/Modules/Applications/images/up-arrow_16x16.gif" 
                                                ToolTip='<% $Resources:ManagerResources, MoveUp %>' 
                                                AlternateText='<% $Resources:ManagerResources, MoveUp %>' CssClass="clickableImage" 
                                                meta:resourcekey="btnUpResource1"></asp:Image>
                                            <asp:Image ID="btnDown" runat="server" ForeColor="#8080FF" 
                                                ImageUrl="~/Modules/Applications/images/down-arrow_16x16.gif" 
                                                ToolTip='<% $Resources:ManagerResources, MoveDown %>' 
                                                AlternateText='<% $Resources:ManagerResources, MoveDown %>' CssClass="clickableImage" 
                                                meta:resourcekey="btnDownResource1"></asp:Image><br />
                                            <asp:Image ID="btnLeft" runat="server" ForeColor="#8080FF" 
                                                ImageUrl="~/Modules/Applications/images/left-arrow_16x16.gif" 
                                                ToolTip='<% $Resources:ManagerResources, MoveLeft %>' 
                                                AlternateText='<% $Resources:ManagerResources, MoveLeft %>' CssClass="clickableImage" 
                                                meta:resourcekey="btnLeftResource1"></asp:Image>
                                            <asp:Image ID="btnRight" runat="server" ForeColor="#8080FF" 
                                                ImageUrl="~/Modules/Applications/images/right-arrow_16x16.gif" 
                                                ToolTip='<% $Resources:ManagerResources, MoveRight %>' 
                                                AlternateText='<% $Resources:ManagerResources, MoveRight %>' CssClass="clickableImage" 
                                                meta:resourcekey="btnRightResource1"></asp:Image><br />
                                            <asp:Image ID="btnAddFolder" runat="server" ForeColor="#8080FF" 
                                                ImageUrl="~/Modules/Applications/images/add-folder_16x16.gif" 
                                                ToolTip='<% $Resources:ManagerResources, AddFolder %>' 
                                                AlternateText='<% $Resources:ManagerResources, AddFolder %>' CssClass="clickableImage" 
                                                meta:resourcekey="btnAddFolderResource1"></asp:Image>
                                            <asp:Image ID="btnRemoveFolder" runat="server" ForeColor="#8080FF" 
                                                ImageUrl="~/Modules/Applications/images/delete-folder_16x16.gif" 
                                                ToolTip='<% $Resources:ManagerResources, DeleteFolder %>' 
                                                AlternateText='<% $Resources:ManagerResources, DeleteFolder %>' CssClass="clickableImage" 
                                                meta:resourcekey="btnRemoveFolderResource1"></asp:Image>                      
                                       </div>  
                    <div style="height: 80px; clear:both; padding-top:10px; text-align: right; overflow: visible;">                      
<asp:Button runat="server" ID="btnPrevious" OnClientClick="parent.ApplicationBuilderWizard.PreviousWizardStep('SelectTasksStep');return false;" Text='<% $Resources:ManagerResources, PreviousButton %>' meta:resourcekey="btnPreviousResource1"></asp:Button>
                        <asp:Button runat="server" ID="btnNext" OnClientClick="TaskValidator.ValidateTaskConfigurations();return false;" Text='<% $Resources:ManagerResources, NextButton %>' meta:resourcekey="btnNextResource1"></asp:Button>
                        <asp:Button runat="server" ID="btnFinish" Text='<% $Resources:ManagerResources, Finish %>' meta:resourcekey="btnFinishResource1"></asp:Button>
                        <asp:Button runat="server" ID="btnCancel" Text='<% $Resources:ManagerResources, CancelBtn %>' meta:resourcekey="btnCancelResource1"></asp:Button>
                    </div>        
                </td>
            </tr>
        </table> 
    </div>       
    
    <asp:updatepanel runat="server" ID="ExecuteJavascriptPanel" UpdateMode="Always" meta:resourcekey="ExecuteJavascriptPanelResource1">
        <ContentTemplate>
            <!-- This hidden variable keeps track of which modal dialog is visible .. possible values none|taskConfigurator|servicesDialog|fail -->
            <asp:HiddenField id="visibleDialog" runat="server" Value="none" EnableViewState="true" meta:resourcekey="visibleDialogResource1" />                                             
            <!-- Task configurator message -->
            <asp:HiddenField id="configuratorMessage" runat="server" Value="" EnableViewState="true" meta:resourcekey="configuratorMessageResource1" />
        </ContentTemplate>
    </asp:updatepanel>      
    
    </form>
</body>    
    <script language="javascript" type="text/javascript">
        if (Sys.Browser.agent == Sys.Browser.Firefox) // 
            $get('btnNext').focus();
    </script>
</html>
