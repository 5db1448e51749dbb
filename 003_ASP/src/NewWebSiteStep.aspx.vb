Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Resources

Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration

Imports ESRI.ArcGIS.ADF.Web
Imports ESRI.ArcGIS.ADF.Web.UI

''' <summary>
''' Wizard step that checks host, port and site name, builds a draft application from the chosen
''' template, and fills the form in New or Edit mode. IRequiresSessionState gives the page
''' read/write session access.
''' </summary>
Public Class Modules_Applications_Wizard_NewWebSiteStep
    Inherits ApplicationBuilderWizardStepBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected Label1 As Global.System.Web.UI.WebControls.Label
    Protected Label2 As Global.System.Web.UI.WebControls.Label
    Protected btnWarningOk As Global.System.Web.UI.WebControls.Button
    Protected HostNameWarningDialogPanel As Global.System.Web.UI.WebControls.Panel
    Protected btnLaunchHostNameWarningDialog As Global.System.Web.UI.WebControls.Button
    Protected LaunchHostNameWarningPanel As Global.AjaxControlToolkit.ModalPopupExtender
    Protected btnIsValidWebApplication As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton
    Protected newWebsiteMsg As Global.System.Web.UI.WebControls.Label
    Protected siteNamePrompt As Global.System.Web.UI.WebControls.Literal
    Protected txtSiteName As Global.System.Web.UI.WebControls.TextBox
    Protected descriptionPrompt As Global.System.Web.UI.WebControls.Literal
    Protected txtDescription As Global.System.Web.UI.WebControls.TextBox
    Protected toggleOptionsLink As Global.System.Web.UI.WebControls.LinkButton
    Protected hostPrompt As Global.System.Web.UI.WebControls.Literal
    Protected txtHostName As Global.System.Web.UI.WebControls.TextBox
    Protected Literal1 As Global.System.Web.UI.WebControls.Literal
    Protected txtPortNum As Global.System.Web.UI.WebControls.TextBox
    Protected Literal3 As Global.System.Web.UI.WebControls.Literal
    Protected httpScheme As Global.System.Web.UI.WebControls.DropDownList
    Protected txtInternetHostName As Global.System.Web.UI.WebControls.TextBox
    Protected lblTemplateLanguage As Global.System.Web.UI.WebControls.Literal
    Protected lstAvailableTemplates As Global.System.Web.UI.WebControls.DropDownList
    Protected btnNext As Global.System.Web.UI.WebControls.Button
    Protected btnFinish As Global.System.Web.UI.WebControls.Button
    Protected btnCancel As Global.System.Web.UI.WebControls.Button
    Protected form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    #Region "Private Methods"

    ''' <summary>
    ''' Callback handler for the validate button. The sender must be a CallbackButton, because the
    ''' arguments are read from it. Its result reaches the browser as a call to
    ''' ValidationOnReturn('...').
    ''' </summary>
    Protected Sub ValidateWebApplication(ByVal sender As Object, ByVal e As EventArgs)

        Dim btnIsValidWebApplication As Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton = TryCast(sender, Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackButton)
        Dim hostName As String = btnIsValidWebApplication.CallbackArguments("hostName")
        Dim portNum As String = btnIsValidWebApplication.CallbackArguments("portNum")
        Dim virtualDir As String = btnIsValidWebApplication.CallbackArguments("virtualDir")
        Dim templateLanguage As String = btnIsValidWebApplication.CallbackArguments("templateLanguage")
        ' Convert.ToBoolean accepts only "True" or "False" (any case) and throws on other text.
        Dim templateLoaded As Boolean = Convert.ToBoolean(btnIsValidWebApplication.CallbackArguments("templateLoaded"))

        ' The template name arrives under the "templateLanguage" key.
        Dim result As String = IsValidWebApplication(hostName, portNum, virtualDir, templateLanguage, templateLoaded)

        ' First, escape any single quotes to avoid breaking the Javascript
        result = Utility.MakeStringJavascriptSafe(result)

        'Add the callback result to the current Esri.ArcGISServer.ADF.Web.UI.Webcontrol's collection
        btnIsValidWebApplication.CallbackResults.Add(Global.ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackResult.CreateJavaScript(String.Format("ValidationOnReturn('{0}')", result)))

    End Sub

    'gets the physical location for the selected template
    Private Shared Function GetPhysicalDirectoryForTemplate(ByVal templateName As String) As String
        Dim selectedTemplate As Template = TemplateConfiguration.GetTemplateByName(templateName)
        ' If the name matches no template, this throws, and the caller reports it as a
        ' templateError.
        Dim templateLocation As String = selectedTemplate.Location

        'a location without a backslash is a virtual path and is mapped to a physical one
        If templateLocation.IndexOf("\"c) = -1 Then
            templateLocation = HttpContext.Current.Server.MapPath(templateLocation)
        End If

        Return templateLocation
    End Function

    'Returns the contents of the newWebSiteStep.aspx to javascript and tracks if the vdir/hostname exist
    Private Function IsValidWebApplication(ByVal hostName As String, ByVal portString As String, ByVal virtualDir As String, ByVal templateName As String, ByVal templateLoaded As Boolean) As String
        Dim portNum As Integer
        ' Any integer parses here, including 0 or negative ports; the web server check judges the
        ' value.
        If Not Int32.TryParse(portString, portNum) Then
            Return "webServerError::" + ManagerResources.InvalidPort
            'Make sure the host name is not null (or empty)
        ElseIf String.IsNullOrEmpty(hostName) Then
            Return "appNameError::" + ManagerResources.HostRequired
        ElseIf String.IsNullOrEmpty(virtualDir) Then
            Return "appNameError::" + ManagerResources.SiteNameRequired
        End If

        Dim websitePhysicalPath As String = String.Empty
        ' Impersonates only when the target host is not this machine, compared case-insensitively.
        Dim impersonate As Boolean = (String.Compare(hostName, Environment.MachineName, True) <> 0)
        Dim impersonation As New WindowsVistaImpersonation(impersonate)

        Try
            impersonation.Impersonate()
            ' if can't query IIS then we should give an error message - you can add a site but have no privilege to get the physical path
            If Not AdminPrivilegeHelper.CanUserQueryIISServerViaActiveDirectory(hostName) Then
                Return "webServerError::" + ManagerResources.CannotQueryIIS
            End If

            ' first check what kind of web server is running at the host 
            Dim webServerManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
            If Not webServerManager.ValidateWebServerOnHost(hostName, portNum) Then
                Return "webServerError::" + ManagerResources.InvalidHost
            End If

            ' check the site name before a draft application is created from the template
            Dim errorMessage As String = String.Empty
            ' Fills websitePhysicalPath by reference; it stays empty if validation fails.
            errorMessage = ValidateSiteName(hostName, portNum, virtualDir, websitePhysicalPath)

            If Not String.IsNullOrEmpty(errorMessage) Then
                Return "appNameError::" + errorMessage
            End If
        Finally
            ' Runs on every early Return above, so the identity is always restored before template
            ' work.
            impersonation.UndoImpersonation()
        End Try

        'next check if we can access the template folder and copy it over to the target 
        Dim templateLocation As String = String.Empty
        ' Unlike the first impersonation, this one is unconditional.
        Dim impersonate1 As New WindowsVistaImpersonation()
        impersonate1.Impersonate()
        Try
            Try
                templateLocation = GetPhysicalDirectoryForTemplate(templateName)
                ' When the client reports the template already loaded, the draft is not rebuilt
                ' and the earlier model in WizardState is kept. The template location is still
                ' resolved and returned.
                If Not templateLoaded Then
                    Dim applicationModel As New ADFWebApplication(templateLocation)
                    applicationModel.ClearStateFromSession()
                    Dim site As New Site
                    site.Host = hostName
                    site.Port = portNum
                    site.Path = virtualDir
                    site.Name = virtualDir
                    applicationModel.Website = site

                    'load web application (oops, template) - a lot of validation things happen here, and all we really care about
                    'is success / failure, so here's the exception capture.
                    applicationModel.LoadWebApplicationFromPhysicalPath(False)

                    ' load application trust - it only contains IIS account now - the server account and client account can happen at configure time
                    applicationModel.WebApplicationIdentity = SiteBuilderConfiguration.LoadIdentityFromConfig()
                    ' Stored only after the load succeeds, so a failing template leaves the
                    ' previous model in place.
                    WizardState.Current.ApplicationModel = applicationModel
                End If
            Catch e As System.Security.SecurityException
                ' Must stay before the general Exception catch, which would otherwise take
                ' security failures too.
                Return "templateDirError::" + ManagerResources.InsufficientPrivileges
            Catch ex As Exception
                Console.WriteLine(ex.Message + ControlChars.CrLf + ex.StackTrace)
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + ControlChars.CrLf + ex.StackTrace, System.Diagnostics.EventLogEntryType.Error)
                ' The exception text goes to the client; ValidateWebApplication escapes it before
                ' embedding it in script.
                Return "templateError::" + "The template you chose is invalid." + "[Error:-" + ex.Message + "]"
            End Try
        Finally
            impersonate1.UndoImpersonation()
        End Try

        'returns string success(message, appPath, templateLocation)
        'if success, JS will redirect to next page(arcgis_add_site) with templateLocation appended to query string
        'qs key must be "templateLocation"
        Return String.Format("success::{0}::{1}", websitePhysicalPath, templateLocation)
    End Function

    ''' <summary>
    ''' Returns an empty string when the site can be created, otherwise a message for display. On
    ''' success it also sets the site on WizardState.Current.ApplicationModel, which must already
    ''' exist.
    ''' </summary>
    Private Shared Function ValidateSiteName(ByVal hostName As String, ByVal port As Integer, ByVal virtualdir As String, ByRef websitePhysicalPath As String) As String

        websitePhysicalPath = String.Empty

        'Check for invalid characters.  First thing we look for
        If Not WebsiteNameValidator.IsValidSiteName(virtualdir) Then
            Return ManagerResources.SiteNameInvalidChars
        End If

        ' check if the target Web Site and Virtual Directory already exist
        Dim site As New Site
        site.Host = hostName
        site.Port = port
        site.Path = virtualdir
        ' for now we pass the virtual directory as the site name
        site.Name = virtualdir

        Dim errorMessage As String = String.Empty

        Dim webSiteValidator As IWebSiteValidator = ApplicationBuilderFactory.GetWebSiteValidator()
        If Not webSiteValidator.ValidateSiteName(site, errorMessage) Then
            ' Only these two validator codes are translated; any other message is returned
            ' unchanged.
            Select Case errorMessage
                Case "Virtual Dir Exists"
                    errorMessage = ManagerResources.VDirExists
                Case "Physical Dir Exists"
                    errorMessage = ManagerResources.PhysicalDirExists
            End Select
            Return errorMessage
        End If

        errorMessage = String.Empty
        Dim webServerManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
        websitePhysicalPath = webServerManager.GetPhysicalPathForSite(site, True, errorMessage)

        If Not String.IsNullOrEmpty(errorMessage) Then
            Return errorMessage
        End If

        ' since the user has decided to create an application at this location, set the website on our state
        WizardState.Current.ApplicationModel.Website = site

        Return String.Empty

    End Function

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The startup script is registered only on full page loads, not on callbacks or partial
        ' postbacks.
        If IsCallback OrElse ScriptManager1.IsInAsyncPostBack Then Return

        'Impersonate is necessary here to browse to an network application location in the site name dialog 
        'when user is not local admin, e.g. users with delegate admin role.
        Using impersonate As New WindowsVistaImpersonation()
            impersonate.Impersonate()
            Dim showTemplatesJS As String = String.Empty
            ' Hides the template row on the client when the template is fixed by configuration.
            If Not AppSettings.AllowCustomTemplates Then
                ' template list is specified at admin level and should not be shown
                showTemplatesJS = "$get('templatesRow').style.display = 'none';"
            End If

            btnFinish.Attributes("onclick") = FinishButtonJavascript
            btnCancel.Attributes("onclick") = CancelButtonJavascript
            txtDescription.Attributes("onchange") = String.Format("SaveChangesToDescription(this);")

            ' Placeholders: {0}/{1} the advanced-options link texts, {2} the optional hide script,
            ' {3}/{4} the default HTTP and HTTPS ports, e.g. g_DefaultHttpPort = '80'.
            Dim startupJS As String = "g_ShowAdvancedOptionsText = '{0}';;" & vbCrLf & _
                "                                            g_HideAdvancedOptionsText = '{1}';" & vbCrLf & _
                "                                            {2};" & vbCrLf & _
                StrDup(10, vbTab) & "    g_DefaultHttpPort = '{3}';" & vbCrLf & _
                StrDup(10, vbTab) & "    g_DefaultHttpsPort = '{4}';" & vbCrLf & _
                StrDup(10, vbTab) & "    "
            Dim stepStartupJS As String = String.Format(startupJS, _
                Resources.ManagerResources.ShowAdvancedOptions, _
                Resources.ManagerResources.HideAdvancedOptions, _
                showTemplatesJS, _
                ApplicationBuilderConfiguration.ApplicationBuilderSettings.DefaultPort, _
                ApplicationBuilderConfiguration.ApplicationBuilderSettings.DefaultSSLPort)
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "initial_js", stepStartupJS, True)
        End Using
    End Sub

    Private Sub LoadAvailableTemplates()

        ' May throw UnauthorizedAccessException; LoadFromModel turns that into a redirect.
        lstAvailableTemplates.DataSource = TemplateConfiguration.GetTemplates()
        ' The name serves as both text and value, so the posted value is the template name used by
        ' GetTemplateByName.
        lstAvailableTemplates.DataTextField = "Name"
        lstAvailableTemplates.DataValueField = "Name"
        lstAvailableTemplates.DataBind()

        'add Javascript onchange event handler that shows/hides template description
        lstAvailableTemplates.Attributes("onchange") = "OnTemplateChange();"

        'select active template by default
        Utility.SelectDropDownListItemByText(lstAvailableTemplates, _
            TemplateConfiguration.GetActiveTemplateName)

        If WizardState.Current.WizardMode = WizardMode.Edit Then
            'template is readonly in the edit mode because a template can only be applied when creating the web application
            lstAvailableTemplates.Enabled = False
        End If

    End Sub

    ' property used to identify which step the web page represents
    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            Return "NewWebSiteStep"
        End Get
    End Property

    ' Load information from model that pertains to current state
    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)

        ' load all properties with relevant values
        Dim webApplicationHost As String = String.Empty
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            ' An empty host becomes the machine name, lowercased and written back into the model,
            ' so the model itself changes here.
            webApplicationHost = model.Website.Host
            If String.IsNullOrEmpty(webApplicationHost) Then
                webApplicationHost = Environment.MachineName
            End If
            webApplicationHost = webApplicationHost.ToLower()
            model.Website.Host = webApplicationHost

            ' For an Integer, Nothing is 0, so an unset port 0 becomes 80.
            If model.Website.Port = Nothing Then
                model.Website.Port = 80
            End If

            txtHostName.Text = model.Website.Host
            ' Internet host defaults to the host name; in New mode a configured
            ' DefaultInternetHost replaces it.
            txtInternetHostName.Text = model.Website.Host

            txtSiteName.Text = model.Website.Path
            txtDescription.Text = model.Website.Description

            If WizardState.Current.WizardMode = WizardMode.New Then
                'get Defaults from the Web.Config
                Dim defaults As ApplicationBuilderSettings = ApplicationBuilderConfiguration.ApplicationBuilderSettings

                If Not String.IsNullOrEmpty(defaults.DefaultInternetHost) Then
                    txtInternetHostName.Text = defaults.DefaultInternetHost
                End If
                txtHostName.Enabled = True
                txtSiteName.Enabled = True
                txtSiteName.Enabled = True

                'note:  Clear out the descriptions.  Otherwise, all of your sites end up with the same description, even though you can't see it.
                txtDescription.Text = String.Empty

                Dim port As Integer
                If defaults.DefaultHttpScheme = "http://" Then
                    port = defaults.DefaultPort
                Else
                    port = defaults.DefaultSSLPort
                End If
                txtPortNum.Text = Convert.ToString(port)

                ' Finish is hidden when creating, so the user must go through the later steps.
                btnFinish.Style(HtmlTextWriterStyle.Display) = "none"

                Utility.SelectDropDownListItemByValue(httpScheme, defaults.DefaultHttpScheme)
            Else
                ' Host, site name and port identify an existing site and are locked when editing.
                txtHostName.Enabled = False
                txtSiteName.Enabled = False
                txtPortNum.Text = Convert.ToString(model.Website.Port)
                txtPortNum.Enabled = False
                Dim site As Site = SiteConfiguration.FindExistingSiteByID(model.Website.ID)
                ' If no saved site matches the ID, the model's description and host stay in the
                ' boxes.
                If Not site Is Nothing Then
                    txtDescription.Text = site.Description
                    txtInternetHostName.Text = site.InternetHost
                End If
                Utility.SelectDropDownListItemByValue(httpScheme, model.Website.HttpScheme)
            End If
            Try
                LoadAvailableTemplates()
            Catch ex As UnauthorizedAccessException
                Dim errorMsg As String = String.Format("{0}" & vbCrLf & "{1}", ex.Message, ex.StackTrace)
                System.Console.WriteLine(errorMsg)
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", errorMsg, System.Diagnostics.EventLogEntryType.Error)
                ' Response.Redirect ends the response with a ThreadAbortException; the Using block
                ' still disposes the impersonation.
                Response.Redirect("~/InsufficientPrivileges.aspx?msgid=CannotCreateWebApplications")
            End Try
        End Using

    End Sub

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    #End Region

End Class
