<%@ Import Namespace="System.IO" %>  
<%@ Import Namespace="ESRI.ArcGIS.ADF.Web.UI.WebControls" %>
<%@ Import Namespace="System.Collections.ObjectModel" %>
<%@ Import Namespace="System.Security.Principal" %>
<%@ Import Namespace="ESRI.ArcGIS.ADF.Web.Geometry" %>
<%@ Import Namespace="ESRI.ArcGIS.ADF.Web.Resources" %>
<%@ Import Namespace="System.Drawing.Drawing2D" %>
<%@ Import Namespace="ESRI.ArcGIS.ADF.Web.DataSources" %>
<%@ Import Namespace="System.Text.RegularExpressions" %>
<%@ Import Namespace="System.Collections.Generic" %>
<%@ Import Namespace="System.Web.UI" %>
<%@ Import Namespace="System.Web.UI.WebControls" %>
<%@ Page Language="C#"  AutoEventWireup="true"  EnableSessionState="true" Inherits="Modules_Applications_Wizard_NewWebSiteStep" Theme="SiteBuilder" %>
<%@ Import Namespace="System.Globalization"%>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head runat="server">
    <title>New Website</title>
</head>
<body onload="ClearErrors(document);$get('form1').setAttribute('autocomplete', 'off');">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    <Scripts>
        <asp:ScriptReference Path="~/Modules/Applications/javascript/NewWebsiteStep.js" />
    </Scripts> 
    </asp:ScriptManager >    
    
    <asp:Panel EnableViewState="false" BackColor="White" style="display:none;" 
        ID="HostNameWarningDialogPanel" DefaultButton="btnWarningOk" runat="server" 
        Width="600px">
        <table id="HostWarningDialog" cellpadding="10">
            <tr>
                <td class="modalDialogHeaderRow"> 
                    <asp:Label ID="Label1" runat="server" 
                    Text="<%$ Resources:ManagerResources, Warning %>"></asp:Label>
                </td>
            </tr>
            <tr>
                 <td>
                    <table>  
                        <tr>
                            <td>
                                <asp:Label ID="Label2" runat="server" 
                            Text="<%$ Resources:ManagerResources, HostNameWarning %>"></asp:Label>
							</td>
						</tr>						
                    </table>
                 </td>
            </tr>        
            <tr>
                <td align="right">                                
                    <asp:Button ID="btnWarningOk" 
                        Width="75px" 
                        runat="server" Text="<%$ Resources:ManagerResources, OK %>" />                                                                                                        
                    
                </td>
            </tr> 
        </table>
   </asp:Panel>   
   <asp:Button ID="btnLaunchHostNameWarningDialog" style="display:none" 
        runat="server" />
   <cc1:ModalPopupExtender BackgroundCssClass="modalBackClass" ID="LaunchHostNameWarningPanel" OkControlID="btnWarningOk" OnOkScript="top.ManagerApplication.StopModalPopUp();"
         TargetControlID="btnLaunchHostNameWarningDialog" PopupControlID="HostNameWarningDialogPanel" runat="server"></cc1:ModalPopupExtender> 
    
        <div id="NewSitePanel" class="applicationBuilderWizardStep">                                        
            <esri:CallbackButton ID="btnIsValidWebApplication" runat="server" CallbackArgumentsJavaScript="'hostName='+g_hostName+'&portNum='+g_portNum+'&virtualDir='+g_virtualDir+'&templateLanguage='+g_templateLanguage+'&templateLoaded='+g_templateLoaded" 
            style="display:none" OnClicked="ValidateWebApplication"/>
            <table id="NewSiteLayout" class="applicationBuilderWizardStepBody">
                <tr>
                    <td>
                        <div style="height:15px">
                            <asp:Label ID="newWebsiteMsg" runat="server" 
                    Text="<%$ Resources:ManagerResources, NewWebsitePrompt %>"></asp:Label>
                        </div>
                    </td>
                </tr>
                <tr>
                    <td>                        
                        <table style="padding-top: 20px; width: 415px;">
                            <tr>
                                  <td style="width:113px;vertical-align: top;  padding-top:4px">
                                      <asp:Literal ID="siteNamePrompt" runat="server" 
                          Text="<%$ Resources:ManagerResources, WebsiteNamePrompt %>"></asp:Literal>
                                      </td>
                                      <td colspan="2" style="width: 300px; vertical-align: middle;">
                                            <asp:TextBox ID="txtSiteName" runat="server" 
                                                Width="302px"  
                                                onkeypress="if(event.keyCode == Sys.UI.Key.enter)ValidateWebApplication();"
                                                Font-Names="Verdana" ></asp:TextBox>
                                        </td>
                                    </tr> 
                                    <tr>
                                        <td style="vertical-align: top; padding-top: 4px;">
                                            <asp:Literal ID="descriptionPrompt" runat="server" 
                          Text="<%$ Resources:ManagerResources, SiteDescriptionPrompt %>"></asp:Literal>
                                        </td>
                                        <td colspan="2" style="width: 103px; vertical-align: top; padding-top: 4px;">
                                            <asp:TextBox ID="txtDescription" runat="server" Width="302px"
                                                Font-Names="Verdana" TextMode="MultiLine" Rows="3" Text=""></asp:TextBox>
                                        </td>
                                    </tr>                                    
                                    <tr>
                                        <td style="vertical-align: top; padding-top: 4px;">
                                            <asp:LinkButton OnClientClick="toggleAdvancedOptions();return false;" 
                            ID="toggleOptionsLink" runat="server"  
                                                Text="<%$ Resources:ManagerResources, ShowAdvancedOptions %>"></asp:LinkButton>
                                        </td>
                                    </tr> 
                                    <tr >
                                  <td style="vertical-align: middle; ">
                                  <asp:Literal ID="hostPrompt" runat="server" 
                          Text="<%$ Resources:ManagerResources, HostPrompt %>"></asp:Literal>
                                  </td>
                                  <td style="vertical-align: middle;">
                                    <asp:TextBox ID="txtHostName" runat="server" 
                                        Width="302px"  
                                        onblur="hostName_OnChange(this);"
                                          Font-Names="Verdana" ></asp:TextBox>
                                    <asp:Literal ID="Literal1" runat="server" 
                          Text="<%$ Resources:ManagerResources, PortPrompt %>"></asp:Literal>
                                        <asp:TextBox ID="txtPortNum" runat="server" 
                                            Width="30px" ></asp:TextBox>
                                    <asp:Literal ID="Literal3" runat="server" 
                          Text="<%$ Resources:ManagerResources, HostUrlPrompt %>"></asp:Literal>
                                    </td>
                                    <td colspan="2">
                                        <asp:DropDownList  
                                        ID="httpScheme" 
                                        runat="server" 
                                        
                                        onchange="HttpScheme_OnChange(this);">
                                        <asp:ListItem Text="http" Value="http://" Selected="true"></asp:ListItem>
                                        <asp:ListItem Text="https" Value="https://"></asp:ListItem>                           
                                      </asp:DropDownList>                                    
                                        <asp:TextBox ID="txtInternetHostName" runat="server"  
                                        onchange="InternetHost_OnChange(this);"></asp:TextBox>
                                   <asp:Literal ID="lblTemplateLanguage" runat="server" 
                          Text="<%$ Resources:ManagerResources, TemplatePrompt %>"></asp:Literal>
                                    </td>
                                    <td colspan="2" id="templatesRow">
                                        <asp:DropDownList ID="lstAvailableTemplates" 
                                        runat="server"></asp:DropDownList></td>
                                    </tr>
                                   
                                        </table>
                                    </td>
                                </tr>
                                <tr >
                                    <td>
                        <div style="height:20px">
                            <asp:Button ID="btnNext"  OnClientClick="ValidateWebApplication();return false;"
                                runat="server" Text="<%$ Resources:ManagerResources, NextButton %>" />                    
                            <asp:Button ID="btnFinish" 
                                runat="server" Text="<%$ Resources:ManagerResources, Finish %>" />
                            <asp:Button ID="btnCancel" 
                                runat="server" Text="<%$ Resources:ManagerResources, CancelBtn %>" />                                                
                        </div>        
                    </td>
                </tr>
            </table>
        </div> 
    </form>
</body>
</html>
