<%@ Page EnableViewStateMac="true" Language="VB" AutoEventWireup="true" CodeFile="SelectPagePropertiesStep.aspx.vb" Inherits="Modules_Applications_Wizard_SelectPagePropertiesStep" Theme="SiteBuilder"%>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head runat="server">
    <title>Select Page Properties</title>        
    <style type="text/css">
      .gridheader th {border-bottom: #507CD1 1px solid;}
      .hidden th {display:none;}
    </style>
</head>
<body onload="$get('form1').setAttribute('autocomplete', 'off');">
    <form runat="server" id="form1">
    <asp:ScriptManager ID="ScriptManager1" AsyncPostBackTimeout="75000" runat="server"
        EnablePageMethods="true">
        <Scripts>
            <asp:ScriptReference Path="~/Modules/Applications/javascript/SelectPagePropertiesStep.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/ESRI.ADF.UI.PropertyPanel.js" />
            <asp:ScriptReference Path="~/Modules/Applications/javascript/ESRI.ADF.UI.MenuLinksGrid.js" />
        </Scripts>
    </asp:ScriptManager>
    
    <asp:Panel ID="pnlThemeSelector" style="display:none" BackColor="White" DefaultButton="btnThemeCancel" runat="server">
        <table id="pnlThemeSelectorLayout" cellpadding="10">
            <tr class="modalDialogHeaderRow">
                <td> 
                    <asp:Label runat="server" ID="lblHeader" Text="<%$ Resources:ManagerResources, PickThemeHeader %>"></asp:Label>                                
                </td>
            </tr>  
            <tr>
                <td>
                    <asp:Panel ID="pnlImageList" runat="server" Height="250px" Width="416px" ScrollBars="Vertical" BorderWidth="1"
                         BorderStyle="Solid" BorderColor="Black">
                      <asp:DataList ID="imageList" runat="server" CellPadding="0"
                          SelectedItemStyle-BorderStyle="None" ItemStyle-BorderStyle="None" AlternatingItemStyle-BorderStyle="None"
                          BorderStyle="None" SeparatorStyle-BorderStyle="None" EditItemStyle-BorderStyle="None"
                          onitemdatabound="imageList_ItemDataBound">
                        <ItemTemplate>
                            <asp:Image runat="server" ID="imgItem" Height="50px" Width="398px" BorderStyle="None" />              
                        </ItemTemplate>
                      </asp:DataList>
                    </asp:Panel>
                </td>
            </tr>
            <tr>
                <td align="right">
                    <asp:Button runat="server" ID="btnThemeCancel" Width="75px" Text="<%$ Resources:ManagerResources, Cancel %>" />
                </td>
            </tr>
        </table>
        
    </asp:Panel>
    
    <asp:Button ID="btnShowThemeSelector" EnableViewState="false" 
        style="display:none" runat="server"></asp:Button>                                                                
    <ajaxToolkit:modalpopupextender ID="LaunchThemeSelectorModalPopupExtender" 
        runat="server" 
        EnableViewState="False" TargetControlID="btnShowThemeSelector" 
        PopupControlID="pnlThemeSelector" BackgroundCssClass="modalBackClass" 
        CancelControlID="btnThemeCancel" OnCancelScript="top.ManagerApplication.StopModalPopUp();" 
        X="40" Y="30" >
    </ajaxToolkit:modalpopupextender>

            
    <table cellspacing="1" cellpadding="1" border="0" width="100%" class="dialog_layout" style="height: 390px">
    <tr>
        <td valign="top" height="22">
            <asp:Label ID="lblStepTitle" runat="server" Text="<%$ Resources:ManagerResources, PagePropertiesHeader %>"></asp:Label>
        </td>
    </tr>
    <tr>
        <td valign="top">
            <table style="height: 100%">
                <tr>
                    <td style="vertical-align: top;">
                        <asp:Label ID="Label4" runat="server" Text="<%$ Resources:ManagerResources, TitleText %>"></asp:Label>                    
                            </td>    
                            <td>
                                <asp:TextBox runat="server" Width="410px" ID="txtTitle"></asp:TextBox>                
                            </td>                            
                        </tr>
                        <tr>
                            <td>
                                <asp:Label runat="server" Text="<%$ Resources:ManagerResources, ThemePrompt %>" /><br />
                        <asp:Label ID="Label2" runat="server" style="position:fixed; left:425px; top:132px; z-index:10" Text="<%$ Resources:ManagerResources, ChangeTheme %>"></asp:Label>
                    </td>
                    <td>
                        <asp:Label ID="lblLink1" runat="server" Text="<%$ Resources:ManagerResources, WebPageLinksPrompt %>"></asp:Label></td>
                            <td style="vertical-align: middle;">                                    
                                 <asp:PlaceHolder ID="menuGridPlaceHolder" runat="server" />
                    </td>
                </tr>
            </table>
        </td>
    </tr>
    <tr>
        <td valign="top" height="22">
            <div align="right">
                <asp:Button ID="btnPrevious" runat="server" OnClientClick="parent.ApplicationBuilderWizard.PreviousWizardStep('SelectPagePropertiesStep');return false;"
                    Text="<%$ Resources:ManagerResources, PreviousButton %>" />
                        <asp:Button ID="btnNext" runat="server" OnClientClick="parent.ApplicationBuilderWizard.NextWizardStep('SelectPagePropertiesStep');return false;"
                    Text="<%$ Resources:ManagerResources, NextButton %>" />                    
                        <asp:Button ID="btnFinish" runat="server" Text="<%$ Resources:ManagerResources, Finish %>" />
                        <asp:Button ID="btnCancel" runat="server" Text="<%$ Resources:ManagerResources, CancelBtn %>" />
                    </div>        
                </td>
            </tr>
          </table>
      </div>
    </form>
    <script language="javascript" type="text/javascript">
        Sys.Application.add_init(attachEventsForMenuLinksGrid);
        if(Sys.Browser.agent == Sys.Browser.Firefox) // 
            $get('btnNext').focus();
    </script>
</body>
</html>
