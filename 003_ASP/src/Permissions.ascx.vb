Imports System.Web
Imports System.Web.Script.Serialization
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls

''' <summary>
''' The permissions dialog of Manage Web Applications (Framework/UserControls/Permissions/Permissions.ascx,
''' markup compiled by the web server, no code file): the authorization rules of a web application's
''' web.config, one entry per user or role ({allow, role, name}), read and saved through the web.config manager.
''' </summary>
Public Class Framework_UserControls_Permissions_Permissions
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Callback handler: the rules of the application siteID reach the browser as Permissions.Open([...]).
    ''' </summary>
    Protected Sub GetPermissions(ByVal sender As Object, ByVal e As EventArgs)
        Dim button As CallbackButton = CType(sender, CallbackButton)
        Dim site As ISite = SiteConfiguration.FindExistingSiteByID(button.CallbackArguments("siteID"))
        Dim entries As New List(Of Object)
        For Each rule As SerializableAuthorizationRule In ApplicationBuilderFactory.GetWebConfigManager().GetRulesForWebApplication(site)
            For Each role As String In rule.Roles
                entries.Add(New With {.allow = rule.IsAllowRuleAction, .role = True, .name = role})
            Next
            For Each user As String In rule.Users
                entries.Add(New With {.allow = rule.IsAllowRuleAction, .role = False, .name = user})
            Next
        Next
        button.CallbackResults.Add(CallbackResult.CreateJavaScript("Permissions.Open(" & New JavaScriptSerializer().Serialize(entries) & ");"))
    End Sub

    ''' <summary>
    ''' Callback handler for OK: the entries of the argument rules (JSON, URI-encoded) become the rules of the
    ''' application's web.config, in their order.
    ''' </summary>
    Protected Sub SavePermissions(ByVal sender As Object, ByVal e As EventArgs)
        Dim button As CallbackButton = CType(sender, CallbackButton)
        Dim rules As New List(Of SerializableAuthorizationRule)
        For Each entry As Dictionary(Of String, Object) In New JavaScriptSerializer().Deserialize(Of List(Of Dictionary(Of String, Object)))(HttpUtility.UrlDecode(button.CallbackArguments("rules")))
            Dim rule As New SerializableAuthorizationRule()
            rule.IsAllowRuleAction = CBool(entry("allow"))
            If CBool(entry("role")) Then rule.Roles.Add(CStr(entry("name"))) Else rule.Users.Add(CStr(entry("name")))
            rules.Add(rule)
        Next
        ApplicationBuilderFactory.GetWebConfigManager().SaveRulesForWebApplication(SiteConfiguration.FindExistingSiteByID(button.CallbackArguments("siteID")), rules)
        button.CallbackResults.Add(CallbackResult.CreateJavaScript("Permissions.Close();"))
    End Sub
End Class
