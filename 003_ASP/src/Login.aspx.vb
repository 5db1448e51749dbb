Imports System.Web.Security
Imports System.Web.UI.WebControls

Partial Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only on first load, so a name typed before a postback is not overwritten.
        If Not IsPostBack Then
            ' If we are an AGS Standard that is Windows-Integrated, then set username and focus on password
            ' otherwise, set focus to username.  If there is a default username configured, set it.
            If Not String.IsNullOrEmpty(Request.ServerVariables("LOGON_USER")) AndAlso _
                    System.Security.Principal.WindowsIdentity.GetCurrent().ImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation Then
                ' Reached only when LOGON_USER is set and the current identity is impersonating.
                Me.Login1.UserName = System.Security.Principal.WindowsIdentity.GetCurrent().Name
                ' FindControl returns Nothing when the Login template has no Password box.
                Dim passwordTB As TextBox = TryCast(Me.Login1.FindControl("Password"), TextBox)
                If passwordTB IsNot Nothing Then
                    passwordTB.Focus()
                End If
            Else
                Dim usernameTB As TextBox = TryCast(Me.Login1.FindControl("UserName"), TextBox)
                Dim defaultUserName As String = System.Configuration.ConfigurationManager.AppSettings("DefaultUserName")
                ' A missing or empty DefaultUserName leaves the box unchanged.
                If Not String.IsNullOrEmpty(defaultUserName) Then
                    usernameTB.Text = defaultUserName
                End If
                usernameTB.Focus()
            End If

        End If

        'write script block to initialize client-side var helpPageUrl with path to help file
        Dim helpPageUrlscript As String = String.Format("var helpPageUrl = '.{0}';", HelpFileLocation)
        ' Runs on every request. The leading dot makes the path page-relative, e.g. "/Help/a.htm"
        ' becomes "./Help/a.htm".
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "HelpPageUrl", helpPageUrlscript, True)

        Dim defaultpass As String = System.Configuration.ConfigurationManager.AppSettings("DefaultPassword")
        If Not String.IsNullOrEmpty(defaultpass) Then
            ' The client ID Login1_Password follows from the control IDs; renaming Login1 breaks
            ' this lookup.
            Page.ClientScript.RegisterStartupScript(Me.GetType, "DefaultPassword", String.Format("document.getElementById('Login1_Password').value='{0}';", defaultpass), True)
        End If
    End Sub

    Protected ReadOnly Property HelpFileLocation() As String
        Get
            Return Utility.GetHelpFileLocation()
        End Get
    End Property

End Class
