<%@ Control Language="C#" AutoEventWireup="true" Inherits="Framework_UserControls_Permissions_Permissions" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>

<asp:Panel EnableViewState="false" BackColor="White" style="display:none;" ID="PermissionsDialogPanel" runat="server" Width="500px">
    <table cellpadding="10" width="100%">
        <tr>
            <td class="modalDialogHeaderRow">
                <asp:Label ID="lblPermissions" runat="server" Text="<%$ Resources:ManagerResources, Permissions %>"></asp:Label>:
                <span id="PermissionsSiteName"></span>
            </td>
        </tr>
        <tr id="PermissionsSecurityNote" style="display:none">
            <td><asp:Label ID="lblPermissionsSecurityNote" runat="server" Text="<%$ Resources:ManagerResources, PermissionsSecurityNotEnabled %>"></asp:Label></td>
        </tr>
        <tr>
            <td><table id="PermissionsRules" width="100%"></table></td>
        </tr>
        <tr>
            <td>
                <asp:DropDownList ID="lstPermissionsAction" runat="server">
                    <asp:ListItem Value="true" Text="<%$ Resources:ManagerResources, Allow %>" />
                    <asp:ListItem Value="false" Text="<%$ Resources:ManagerResources, Deny %>" />
                </asp:DropDownList>
                <asp:DropDownList ID="lstPermissionsType" runat="server">
                    <asp:ListItem Value="true" Text="<%$ Resources:ManagerResources, Role %>" />
                    <asp:ListItem Value="false" Text="<%$ Resources:ManagerResources, User %>" />
                </asp:DropDownList>
                <asp:TextBox ID="txtPermissionsName" runat="server" Width="180px"></asp:TextBox>
                <asp:Button ID="btnPermissionsAdd" runat="server" Text="<%$ Resources:ManagerResources, Add %>" OnClientClick="Permissions.Add();return false;" />
                <div id="PermissionsMessage" style="display:none;color:red;">
                    <asp:Label ID="lblPermissionsEmptyName" runat="server" Text="<%$ Resources:ManagerResources, PermissionsEmptyName %>"></asp:Label>
                </div>
            </td>
        </tr>
        <tr>
            <td align="right">
                <asp:Button ID="btnPermissionsOk" Width="75px" runat="server" Text="<%$ Resources:ManagerResources, OK %>" OnClientClick="Permissions.Save();return false;" />
                <asp:Button ID="btnPermissionsCancel" Width="75px" runat="server" Text="<%$ Resources:ManagerResources, CancelBtn %>" />
                <asp:Label ID="lblPermissionsRemove" runat="server" style="display:none" Text="<%$ Resources:ManagerResources, Remove %>"></asp:Label>
            </td>
        </tr>
    </table>
</asp:Panel>
<asp:Button ID="btnPermissionsDialogLaunch" style="display:none" runat="server" />
<ajaxToolkit:ModalPopupExtender ID="PermissionsDialogExtender" runat="server" X="100" Y="150" BackgroundCssClass="modalBackClass"
    TargetControlID="btnPermissionsDialogLaunch" PopupControlID="PermissionsDialogPanel" CancelControlID="btnPermissionsCancel"
    OnCancelScript="top.ManagerApplication.StopModalPopUp();"></ajaxToolkit:ModalPopupExtender>
<esri:CallbackButton ID="btnGetPermissions" runat="server" style="display:none" OnClicked="GetPermissions"
    CallbackArgumentsJavaScript="'siteID='+Permissions.SiteID" />
<esri:CallbackButton ID="btnSavePermissions" runat="server" style="display:none" OnClicked="SavePermissions"
    CallbackArgumentsJavaScript="'siteID='+Permissions.SiteID+'&rules='+encodeURIComponent(Sys.Serialization.JavaScriptSerializer.serialize(Permissions.Rules))" />

<script type="text/javascript">
// The permissions dialog: Permissions.Rules holds the shown rules ({allow, role, name}) until OK saves them.
var Permissions = {
    SiteID: '',
    Rules: [],

    Show: function(rules) {
        Permissions.Rules = rules;
        var table = $get('PermissionsRules'), action = $get('<%= lstPermissionsAction.ClientID %>'), type = $get('<%= lstPermissionsType.ClientID %>');
        while (table.rows.length) table.deleteRow(0);
        for (var i = 0; i < rules.length; i++) {
            var row = table.insertRow(-1), link = document.createElement('a');
            row.insertCell(-1).appendChild(document.createTextNode(action.options[rules[i].allow ? 0 : 1].text + ' ' + type.options[rules[i].role ? 0 : 1].text + ': ' + rules[i].name));
            link.href = '#';
            link.appendChild(document.createTextNode($get('<%= lblPermissionsRemove.ClientID %>').innerHTML));
            link.onclick = new Function('Permissions.Rules.splice(' + i + ', 1);Permissions.Show(Permissions.Rules);return false;');
            row.insertCell(-1).appendChild(link);
        }
    },

    // An empty name is refused with the message and not added.
    Add: function() {
        var name = $get('<%= txtPermissionsName.ClientID %>');
        var text = name.value.replace(/^\s+|\s+$/g, '');
        $get('PermissionsMessage').style.display = text ? 'none' : '';
        if (!text) return;
        Permissions.Rules.push({ allow: $get('<%= lstPermissionsAction.ClientID %>').value == 'true', role: $get('<%= lstPermissionsType.ClientID %>').value == 'true', name: text });
        name.value = '';
        Permissions.Show(Permissions.Rules);
    },

    // The reply of btnGetPermissions: the dialog opens with the application's rules.
    Open: function(rules) {
        Permissions.Show(rules);
        SiteManager._showDialog('<%= btnPermissionsDialogLaunch.ClientID %>');
    },

    Save: function() {
        $get('<%= btnSavePermissions.ClientID %>').click();
    },

    Close: function() {
        SiteManager._hideDialog('<%= PermissionsDialogExtender.ClientID %>');
    }
};

// Opens the dialog for the application (isService is 'false' for a web application; securityEnabled '0' or '1').
function showPermissionsModalDialog(siteName, siteID, isService, securityEnabled) {
    Permissions.SiteID = siteID;
    $get('PermissionsSiteName').innerHTML = '';
    $get('PermissionsSiteName').appendChild(document.createTextNode(siteName));
    $get('PermissionsSecurityNote').style.display = securityEnabled == '1' ? 'none' : '';
    $get('PermissionsMessage').style.display = 'none';
    $get('<%= btnGetPermissions.ClientID %>').click();
}
</script>
