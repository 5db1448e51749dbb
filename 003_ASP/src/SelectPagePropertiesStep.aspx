<%@ Page Language="vb" CodeBehind="SelectPagePropertiesStep.aspx.vb" Inherits="Modules_Applications_Wizard_SelectPagePropertiesStep"
    AutoEventWireup="true" Theme="SiteBuilder" EnableEventValidation="true" MasterPageFile="~/Modules/Applications/Wizard/WizardMaster.master" %>

<%@ Register Namespace="AjaxControlToolkit" Assembly="AjaxControlToolkit" TagPrefix="ajx" %>
<asp:content ID="wizardStepBaseContentPlaceHolder" contentplaceholderid="wizardStepBaseContent" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" AsyncPostBackTimeout="950000">
    </asp:ScriptManager>
    <asp:Label ID="lblHeader" Width="650px" runat="server" Text='<%$Resources: ManagerResources, SelectPagePropertiesStepDescription%>'></asp:Label>

                <asp:DataList id="imageList" runat="server" CellSpacing="2" MaxItemsPerRow="5"
                    BackColor="#eeeeee" OnItemDataBound="imageList_ItemDataBound" RepeatColumns="5" RepeatDirection="Horizontal" >
                    <ItemTemplate>
                        <asp:Image id="imgItem" runat="server" ImageURL="~/images/spacer.gif"></asp:Image>
                    </ItemTemplate>
                </asp:DataList>
                <asp:Panel ID="pnlImageList" runat="server"></asp:Panel>
                <asp:Button ID="btnThemeCancel" CssClass="cancelBtn" runat="server" Text="Cancel"
                    OnClientClick="return TERMINATION_ON_CANCEL_FOR_THEMES();" />
                <asp:panel ID="pnlThemeSelector" runat="server">
                </asp:panel>
                <asp:Button ID="btnShowThemeSelector" style="display:none;" runat="server"></asp:Button>
                <ajx:ModalPopupExtender ID="LaunchThemeSelectorModalPopupExtender" runat="server"
                    TargetControlID="btnShowThemeSelector" BackgroundCssClass="modalBackground" PopupControlID="pnlThemeSelector"
                    CancelControlID="btnThemeCancel" />
    <asp:Label Style="margin-bottom: 15px; margin-top: 0px; height: 18px; font-size: 15px;"
        color="#959595" ID="lblStepTitle" runat="server"
        Text='<%$Resources: ManagerResources, WebSitePropertiesTitle%>'></asp:Label><br />
                <!-- Title text box -->
                <div>
                    <asp:Label ID="Label4" runat="server" Text='<%$Resources: ManagerResources, AppTitleLabel%>'
                        Font-Bold="True" Width="113px"></asp:Label>
                    <asp:TextBox ID="txtTitle" runat="server" MaxLength="0" Style="margin-left: 10px;
                        width: 270px; font-size: 12px; font-weight: bold;"></asp:TextBox>
                </div>
                <br />
                <div>
                    <asp:Label ID="Label2" runat="server" Text='<%$Resources: ManagerResources, WebSiteLinksDescription%>'>
                    </asp:Label>
                    <br />
                    <asp:Label ID="lblLink1" runat="server" Font-Bold="True" Text='<%$Resources: ManagerResources, WebSiteLinksText%>'></asp:Label>
                    <asp:PlaceHolder ID="menuGridPlaceHolder" runat="server"></asp:PlaceHolder>
                </div>
                <asp:Button ID="btnPrevious" runat="server" OnClientClick="if(top.ManagerApplication.IsDisplayingModalPopup)return false;parent.ApplicationBuilderWizard.PreviousWizardStep('SelectPagePropertiesStep');return false;"
                            Text='<%$Resources:ManagerResources, PreviousButton%>' />
                        <asp:Button ID="btnNext" runat="server" OnClientClick="parent.ApplicationBuilderWizard.NextWizardStep('SelectPagePropertiesStep');return false;"
                            Text='<%$Resources:ManagerResources, NextButton%>' />
                        <asp:Button ID="btnFinish" runat="server" Text='<%$Resources:ManagerResources, Finish%>' UseSubmitBehavior="false" />
                        <asp:Button ID="btnCancel" runat="server" Text='<%$Resources:ManagerResources, CancelBtn%>' UseSubmitBehavior="false" />      
</asp:content>
