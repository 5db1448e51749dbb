' Lets the user view and change the application builder's default host, internet host, port and
' HTTP scheme, and which template is active. On the first request, Page_Load copies the saved
' settings and the template list into the form controls. It falls back to the lowercased machine
' name when a stored host is empty. btnOK_Click writes the control values back through the same
' configuration classes and returns to the application management page. btnCancel_Click returns
' there without saving. Both reading and writing happen inside a WindowsVistaImpersonation scope.
Imports ESRI.ArcGIS.ADF.Web.Utilities
Imports ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
Imports ESRI.ArcGIS.ADF.Manager.Framework

Partial Public Class Modules_Applications_Settings
    Inherits ManagerWebPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Controls are filled only on the initial request; refilling them on a full or async
        ' postback would overwrite the user's edits before btnOK_Click reads them.
        If Not (Page.IsPostBack OrElse ScriptManager1.IsInAsyncPostBack) Then
            Try
                Using identity As New WindowsVistaImpersonation
                    ' Configuration is read under the impersonated identity, so an access failure
                    ' is caught below and redirects to the privileges page.
                    identity.Impersonate()

                    Dim sbSettings As ApplicationBuilderSettings = ApplicationBuilderConfiguration.ApplicationBuilderSettings
                    Dim hostName As String = sbSettings.DefaultHost
                    If Not String.IsNullOrEmpty(hostName) Then
                        txtHostName.Text = hostName.ToLower()
                    Else
                        txtHostName.Text = System.Environment.MachineName.ToLower()
                    End If

                    txtPortNum.Text = Convert.ToString(sbSettings.DefaultPort)
                    If Not String.IsNullOrEmpty(sbSettings.DefaultHttpScheme) Then
                        httpScheme.SelectedValue = sbSettings.DefaultHttpScheme
                    End If
                    hostName = sbSettings.DefaultInternetHost
                    If Not String.IsNullOrEmpty(hostName) Then
                        txtInternetHostName.Text = hostName.ToLower()
                    Else
                        txtInternetHostName.Text = System.Environment.MachineName.ToLower()
                    End If

                    Dim tConfig As TemplateConfiguration = TemplateConfiguration.GetTemplateConfiguration()
                    ' Name serves as both text and value, so the active template can be selected
                    ' by its text below.
                    lstAvailableTemplates.DataSource = tConfig.Templates
                    lstAvailableTemplates.DataTextField = "Name"
                    lstAvailableTemplates.DataValueField = "Name"
                    lstAvailableTemplates.DataBind()

                    ' Load which are enabled template names and also set the display on the list control
                    Dim activeTemplateName As String = tConfig.ActiveTemplateName
                    Utility.SelectDropDownListItemByText(lstAvailableTemplates, activeTemplateName)

                    If Not AppSettings.AllowCustomTemplates Then
                        lblTemplateLanguage.Text = Resources.ManagerResources.TemplatePrompt
                    End If

                End Using
            Catch ex As UnauthorizedAccessException
                ' Only UnauthorizedAccessException is handled here; any other exception propagates
                ' to the caller.
                Response.Redirect("~/InsufficientPrivileges.aspx?resource=ManagerResources&msgid=UnableToChangeSettings")
            End Try
        End If
    End Sub

    Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using identity As New WindowsVistaImpersonation()
            identity.Impersonate()

            ' Save the settings
            Dim sbSettings As ApplicationBuilderSettings = ApplicationBuilderConfiguration.ApplicationBuilderSettings
            ' Host names are saved as typed; only the display on load lowercases them.
            sbSettings.DefaultHost = txtHostName.Text
            sbSettings.DefaultHttpScheme = httpScheme.SelectedValue
            sbSettings.DefaultInternetHost = txtInternetHostName.Text
            Dim port As Integer = 80
            ' TryParse sets port to 0 on failure, so it is reset to 80; for example, "abc" gives 0
            ' and then 80.
            If Not Int32.TryParse(txtPortNum.Text, port) Then
                port = 80
            End If
            sbSettings.DefaultPort = port
            ApplicationBuilderConfiguration.SaveApplicationBuilderSettings(sbSettings)


            ' Save the template to activate
            Dim templateName As String = lstAvailableTemplates.SelectedItem.Text

            Dim tConfig As TemplateConfiguration = TemplateConfiguration.GetTemplateConfiguration()
            ' The entry chosen in the list is resolved to a Template by name, and that template's
            ' Name is stored as the active one.
            Dim t As Template = TemplateConfiguration.GetTemplateByName(templateName)
            tConfig.ActiveTemplateName = t.Name
            TemplateConfiguration.SaveTemplateConfiguration(tConfig)
        End Using
        ' The redirect runs after the impersonation scope has been disposed.
        Response.Redirect("~/Modules/Applications/ManageWebApplications.aspx")
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("~/Modules/Applications/ManageWebApplications.aspx")
    End Sub

End Class
