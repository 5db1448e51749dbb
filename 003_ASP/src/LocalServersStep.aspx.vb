Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports System.Web.Services

''' <summary>
''' This wizard step shows the identity the generated web application runs under and the
''' cache-timeout flag. LoadFromModel fills the controls from the model, and the shared WebMethods,
''' called from client script, read or change WizardState.Current directly.
''' </summary>
Public Class Modules_Applications_Wizard_LocalServersStep
    Inherits ApplicationBuilderWizardStepBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' These two help topic ids are put into the onclick script of the two help links in
    ''' Page_PreRender.
    ''' </summary>
    Public Const LocalServersIdentity As String = "Help_Applications_LocalServersIdentity"
    Public Const ResourceCacheTimeOut As String = "Help_Applications_CacheTimeOut"

    Protected ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected lblStepTitle As Global.System.Web.UI.WebControls.Label
    Protected chkCacheLayerInfoInAppState As Global.System.Web.UI.WebControls.CheckBox
    Protected showCacheTimeOutHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected showLocalServerIdentityHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected UserNameLabel As Global.System.Web.UI.WebControls.Label
    Protected txtUserName As Global.System.Web.UI.WebControls.TextBox
    Protected lnkChange As Global.System.Web.UI.WebControls.HyperLink
    Protected rowUser As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected PasswordLabel As Global.System.Web.UI.WebControls.Label
    Protected txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected lnkSave As Global.System.Web.UI.WebControls.HyperLink
    Protected lnkCancel As Global.System.Web.UI.WebControls.HyperLink
    Protected rowPassword As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected btnPrevious As Global.System.Web.UI.WebControls.Button
    Protected btnNext As Global.System.Web.UI.WebControls.Button
    Protected btnFinish As Global.System.Web.UI.WebControls.Button
    Protected btnCancel As Global.System.Web.UI.WebControls.Button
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

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Client handlers are attached only on a full page render. Callbacks and partial async
    ''' postbacks return early. Each link handler ends in "return false;", so the hyperlink does not
    ''' navigate and only the script function runs.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        If Page.IsCallback OrElse _
            ScriptManager1.IsInAsyncPostBack Then
            Return
        End If

        btnFinish.Attributes.Add("onclick", FinishButtonJavascript)
        btnCancel.Attributes.Add("onclick", CancelButtonJavascript)
        lnkChange.Attributes.Add("onclick", "EnableUserIdentityEditing();return false;")
        lnkCancel.Attributes.Add("onclick", "CancelIdentityChange();return false;")
        lnkSave.Attributes.Add("onclick", "SaveNewApplicationIdentity();return false;")

        showCacheTimeOutHelp.Attributes.Add("onclick", _
            String.Format("top.ManagerApplication._showHelpTopicByTopicId('{0}');return false;", _
                            ResourceCacheTimeOut))
        showLocalServerIdentityHelp.Attributes.Add("onclick", _
            String.Format("top.ManagerApplication._showHelpTopicByTopicId('{0}');return false;", _
                            LocalServersIdentity))
    End Sub

    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            Return "LocalServersStep"
        End Get
    End Property

    ''' <summary>
    ''' Load the application identity for the web application, if one exists, and
    ''' store this in the text box for display to the user.
    ''' </summary>
    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)
        ' Impersonation is used only when the website host differs from this machine's name. The
        ' comparison ignores case, so host "WEBSRV" on machine "websrv" means no impersonation.
        Dim impersonate As Boolean = Not String.Compare(model.Website.Host, _
                System.Environment.MachineName, True) = 0

        Dim vista As New WindowsVistaImpersonation(impersonate)

        ' An UnauthorizedAccessException is swallowed, so the step still loads with whatever
        ' identity the model already holds. Other exceptions propagate once the Finally block has
        ' undone the impersonation.
        Try
            vista.Impersonate()
            model.LoadIdentityForWebApp()

        Catch ex As UnauthorizedAccessException
        Finally
            vista.UndoImpersonation()
        End Try

        If Not String.IsNullOrEmpty(model.WebApplicationIdentity.ToString) Then
            Dim ident As Identity = model.WebApplicationIdentity
            Dim username As String

            If String.IsNullOrEmpty(ident.Domain) Then
                username = ident.UserName
            Else
                username = ident.Domain & "\" & ident.UserName
            End If

            txtUserName.Text = username
        End If
        ' When the model has no WebPage, the box is left unchecked instead of throwing.
        chkCacheLayerInfoInAppState.Checked = (Not model.WebPage Is Nothing) AndAlso _
                                              (model.WebPage.IsCacheTimeOutEnabled)

    End Sub

    <WebMethod()> _
    Public Shared Function ChangeApplicationIdentity(ByVal usernameText As String, _
                                                    ByVal password As String, _
                                                    ByVal randomNumber As String) As Boolean
        ' The input is split at the first backslash. "CORP\svc" gives domain "CORP" and account
        ' "svc". "svc" gives an empty domain. "a\b\c" gives domain "a" and account "b\c". The
        ' method returns True after the change is handed to WizardState.
        Dim domainName As String = String.Empty
        Dim accountName As String = usernameText
        Dim separatorIndex As Integer = usernameText.IndexOf("\"c)

        If separatorIndex > -1 Then
            domainName = usernameText.Substring(0, separatorIndex)
            accountName = usernameText.Substring(separatorIndex + 1)
        End If

        Dim ident As New Identity(accountName, password, domainName)

        WizardState.Current.ChangeWebApplicationIdentity(ident)
        Return True
    End Function

    <WebMethod()> _
    Public Shared Sub EnableCacheTimeOut(ByVal cacheEnabled As Boolean)
        ' This writes the flag straight into the model's WebPage, and LoadFromModel reads it back
        ' into the checkbox.
        WizardState.Current.ApplicationModel.WebPage.IsCacheTimeOutEnabled = cacheEnabled
    End Sub

    <WebMethod()> _
    Public Shared Function HasLocalArcGISConnections(ByVal randomNumber As String) As Boolean
        Return WizardState.Current.HasArcGISLocalDatasources()
    End Function

    ''' <summary>
    ''' Load the application identity for the web application, if possible, and return the username.
    ''' </summary>
    ''' <returns>domain and username (in the form: domain\user for the web application).</returns>
    <WebMethod()> _
    Public Shared Function GetWebApplicationUserIdentityUserName(ByVal randomNumber As String) As String
        ' When no identity is stored yet, loading is tried once under impersonation, with
        ' UnauthorizedAccessException swallowed, and the identity is then read again from the
        ' model.
        Dim ident As Identity = WizardState.Current.ApplicationModel.WebApplicationIdentity

        If String.IsNullOrEmpty(ident.ToString) Then
            ' There is no saved application identity. The ArcGIS Server web site on the
            ' local machine may not exist.
            Dim impersonate As Boolean = Not String.Compare(WizardState.Current.ApplicationModel.Website.Host, _
                System.Environment.MachineName, True) = 0

            Dim vista As New WindowsVistaImpersonation

            Try
                vista.Impersonate()
                WizardState.Current.ApplicationModel.LoadIdentityForWebApp()
            Catch ex As UnauthorizedAccessException
            Finally
                vista.UndoImpersonation()
            End Try

            ident = WizardState.Current.ApplicationModel.WebApplicationIdentity
        End If

        ' The result has the same form as in LoadFromModel. Domain "CORP" with user "svc" gives
        ' "CORP\svc". An empty or Nothing domain is replaced by String.Empty, so only the user
        ' name is returned.
        Dim username As String = ident.Domain

        If String.IsNullOrEmpty(username) = False Then
            username &= "\"
        Else
            username = String.Empty
        End If

        username &= ident.UserName

        Return username
    End Function
End Class
