<%@ Page Language="vb" CodeBehind="SelectMapElementsStep.aspx.vb" Inherits="Modules_Applications_Wizard_SelectMapElementsStep" AutoEventWireup="true"
    Theme="SiteBuilder" EnableEventValidation="false" %>

<%@ Register Assembly="ESRI.ArcGIS.ADF.Web.UI.WebControls" Namespace="ESRI.ArcGIS.ADF.Web.UI.WebControls"
    TagPrefix="esri" %>
<%@ Register TagPrefix="uc" TagName="DataSourceDiscovery" Src="~/Framework/UserControls/DataSourceDiscovery/DataSourceDiscovery.ascx" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head runat="server">
    <title>Select Map Elements</title>
</head>
<body onload="StartMapPageElementsPanelController(document);$get('form1').setAttribute('autocomplete', 'off');">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" AsyncPostBackTimeout="950000" EnablePageMethods="True">
        <Scripts>
            <asp:ScriptReference Path="~/Modules/Applications/javascript/SelectMapElementsStep.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ImageFileBrowser.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.TocConfigurator.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ScaleBarConfigurator.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.OverviewMapConfigurator.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.NavigationConfigurator.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ZoomLevelConfigurator.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.MapCopyrightTextConfigurator.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/MapPageElements/ESRI.ADF.UI.ToolbarConfigurator.js" />
        </Scripts>
    </asp:ScriptManager>        
                            
    <!-- This control is added to workaround the problem that the resource manager cannot
         be the first control on the page -->                            
    <esri:CallbackButton ID="webControlRefreshWorkAround" style="display:none" runat="server">
    </esri:CallbackButton>    
    <uc:DataSourceDiscovery id="dataSourceDiscovery" ArcGISServerOnly="false"
            Include_OGC_WMS_DataSources="True" runat="server"></uc:DataSourceDiscovery>                                                    
    <!-- Used to initialize map resources for the OvMap -->
    <esri:MapResourceManager ID="MapResourceManager1" UseDefaultWebResources="true" runat="server"></esri:MapResourceManager>
    <asp:Label ID="Label2" runat="server" Text='<%$Resources: ManagerResources, MapElementsStepDescription%>'></asp:Label><br />               
    <div style="width:790px;height:330px;position:relative;cursor:default;overflow:auto;margin-top:15px;">
        <table id="mapElementSettingsTable">
            <tr>
                <td style="width:310px;padding-top:1px;">
                    <div style="position:relative;margin-left:5px;margin-bottom:2px;height:12px;overflow:hidden">
                        <asp:Label ID="Label1" runat="server" Text='<%$Resources: ManagerResources, MapElementProperties%>'></asp:Label>
                    </div>   
                                <br />                                                            
                                <asp:Panel class="panel" style="padding:5px;width: 305px;height:300px;" ID="pageElementsConfigurator" EnableViewState="false" runat="server">
                                </asp:Panel>
                    <br />
                </td>
                <td style="vertical-align:bottom;">
                    <div class="settingsControlDiv">
                    <asp:Button ID="btnPrevious" runat="server" Text='<%$Resources: ManagerResources, PreviousButton%>'
                        OnClientClick="if(top.ManagerApplication.IsDisplayingModalPopup)return false;parent.ApplicationBuilderWizard.PreviousWizardStep('SelectMapElementsStep');return false;" />
                    <asp:Button ID="btnNext" runat="server" Text='<%$Resources: ManagerResources, NextButton%>'
                        OnClientClick="parent.ApplicationBuilderWizard.NextWizardStep('SelectMapElementsStep');return false;" />                    
                    <asp:Button ID="btnFinish" runat="server" Text='<%$Resources: ManagerResources, Finish%>' UseSubmitBehavior="false" />
                    <asp:Button ID="btnCancel" runat="server" Text='<%$Resources: ManagerResources, CancelBtn%>' UseSubmitBehavior="false" />
                </div>        
            </td>
        </tr>
    </table> 
  </div>
         
     
    </form>
</body>
    <script language="javascript" type="text/javascript">        
        if(Sys.Browser.agent == Sys.Browser.Firefox) // 
            $get('btnNext').focus();
    </script>
</html>
