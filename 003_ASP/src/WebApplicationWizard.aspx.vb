Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.Security
Imports System.Web.UI.HtmlControls
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports System.IO
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
Imports ESRI.ArcGIS.ADF.Web
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls.Utilities
Imports ESRI.ArcGIS.ADF.Web.Utilities
Imports ESRI.ArcGIS.ADF.Web.Display.Graphics
Imports ESRI.ArcGIS.ADF.Web.Geometry
Imports ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer
Imports ESRI.ArcGIS.ADF.Web.DataSources.IMS
Imports ESRI.ArcGIS.ADF.Web.DataSources.WMS
Imports System.Collections
Imports ESRI.ArcGIS.ADF.Schemas

Partial Public Class Applications_WebApplicationWizard
    Inherits ESRI.ArcGIS.ADF.Manager.Framework.ManagerWebPage
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Sub Routines"

    ''' <summary>
    ''' Prepares the wizard before controls load. A first GET starts from an empty wizard session.
    ''' Full loads then choose edit or new mode from the siteID request value, fill
    ''' WizardState.Current, and emit the start-up script that the client wizard reads its settings
    ''' from.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim check As Boolean = IsPostBack
        If Not check Then
            ClearSession()
        End If
        ' Callbacks and partial async postbacks reuse the model already held in session, so the
        ' set-up below runs only on full page loads; rebuilding it there would discard the user's
        ' wizard edits.
        check = Page.IsCallback OrElse ScriptManager1.IsInAsyncPostBack
        If Not (check) Then
            Try
                ' Request(...) searches the query string, form, cookies and server variables; a
                ' present siteID means an existing site is edited, and its absence means a new one
                ' is created.
                Dim siteID As String = Request("siteID")
                Dim editMode As String = "false"
                Dim templateDir As String = String.Empty

                check = String.IsNullOrEmpty(siteID)
                If Not (check) Then
                    editMode = "true"

                    TabContainer.Visible = True

                    ' An unknown ID stops initialization with an ApplicationException; only
                    ' UnauthorizedAccessException is caught below, so this one leaves Page_Init.
                    Dim currentSite As Site = SiteConfiguration.FindExistingSiteByID(siteID)
                    check = Not (currentSite Is Nothing)
                    If Not (check) Then
                        Throw New System.ApplicationException("Unable to find siteID = " & siteID & " in Sites.xml")
                    End If
                    Dim physicalPath As String = currentSite.PhysicalPath

                    WizardState.Current.WizardMode = WizardMode.EditApplication

                    ' The name comparison ignores case; a site whose Host differs from this
                    ' machine's name counts as remote, and that flag is passed to the
                    ' impersonation scope.
                    Dim isRemote As Boolean = String.Compare((currentSite.Host), System.Environment.MachineName, True) <> 0
                    Using wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation(isRemote)
                        wvi.Impersonate()
                        ' Loading runs inside the impersonation scope, so file access to the site
                        ' folder uses that identity; the same folder becomes the template
                        ' directory sent to the client.
                        WizardState.Current.LoadFromPhysicalPath(physicalPath, currentSite)
                        templateDir = physicalPath
                        ' The public host falls back to Host when no InternetHost is stored.
                        Dim host As String = If(String.IsNullOrEmpty(currentSite.InternetHost), currentSite.Host, currentSite.InternetHost)
                        Dim identityMessage As String = String.Empty
                        WebApplicationModel.WebApplicationIdentity = GetIdentity(currentSite, identityMessage)
                        WebApplicationModel.Website = currentSite
                        ' Only one trailing backslash is trimmed, so C:\sites\app\ becomes
                        ' C:\sites\app.
                        check = Not physicalPath.EndsWith("\")
                        If Not (check) Then
                            Dim pathLength As Integer = physicalPath.Length
                            physicalPath = physicalPath.Remove(pathLength - 1, 1)
                        End If
                        WebApplicationModel.Website.PhysicalPath = physicalPath
                        WebApplicationModel.Website.InternetHost = host
                    End Using

                    ' In edit mode the title is set client-side through the top frame's
                    ' ManagerApplication, which is why PageTitle returns an empty string when
                    ' siteID is present.
                    Dim titleText As String = Resources.ManagerResources.Editing + " " + currentSite.Name
                    ' The doubled braces are literal braces for String.Format; only {0} is
                    ' substituted.
                    Dim setPageTitleScript As String = String.Format("Sys.Application.add_init(function(){{top.ManagerApplication.SetPageTitle('{0}');}});", titleText)
                    ScriptManager.RegisterStartupScript(Me, Me.GetType, "AppBuilderpageTitle", setPageTitleScript, True)
                Else
                    editMode = "false"

                    TabContainer.Visible = False

                    WizardState.Current.WizardMode = WizardMode.NewApplication
                    ' Unlike edit mode, this impersonation scope is constructed without a remote
                    ' flag.
                    Using wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation()
                        wvi.Impersonate()
                        Dim templatePath As String = TemplateConfiguration.GetActiveTemplatePath()
                        ' An app-relative path starting with ~ is mapped to a physical path; any
                        ' other path is used as returned.
                        check = Not (templatePath.StartsWith("~"))
                        If Not (check) Then
                            templatePath = Server.MapPath(templatePath)
                        End If
                        ' The new model is built from the active template, and its identity comes
                        ' from the builder configuration rather than from a site's web.config.
                        WizardState.Current.ApplicationModel = New ADFWebApplication(templatePath)
                        WizardState.Current.ApplicationModel.LoadWebApplicationFromPhysicalPath(False)
                        WizardState.Current.ApplicationModel.WebApplicationIdentity = SiteBuilderConfiguration.LoadIdentityFromConfig
                        Dim builderSettings As ApplicationBuilderSettings = ApplicationBuilderConfiguration.ApplicationBuilderSettings

                        'Initialize website fields
                        WebApplicationModel.Website.Host = builderSettings.DefaultHost
                        ' The new site's address fields start from the builder defaults;
                        ' FinishWizard later overwrites the Website with the JSON the client posts
                        ' back.
                        WebApplicationModel.Website.Port = builderSettings.DefaultPort
                        WebApplicationModel.Website.HttpScheme = builderSettings.DefaultHttpScheme
                        WebApplicationModel.Website.InternetHost = builderSettings.DefaultInternetHost
                    End Using
                End If

                ' Start-up script template: placeholders {0} to {11} are filled in the order of
                ' the String.Format arguments below. {0} lands as an unquoted JavaScript boolean
                ' and {1} as an unquoted JSON object, while the rest sit inside single-quoted
                ' string literals.
                Dim args As String = "                                              " & vbNewLine & _
                                    "                                ApplicationBuilderWizard.IsEditMode = {0};                                                                  " & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WebSite = {1}; " & vbNewLine & _
                                    "                                ApplicationBuilderWizard.TemplateDirectoryPath = '{2}'; " & vbNewLine & _
                                    "                                ApplicationBuilderWizard.BaseURL = '{3}/Modules/Applications';                                                                      " & vbNewLine & _
                                    "                                ApplicationBuilderWizard.NewWebApplication = '{4}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepApplicationCaption = '{5}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepLayersCaption = '{6}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepTasksCaption = '{7}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepLocalServersCaption = '{8}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepPagePropertiesCaption = '{9}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepMapElementsCaption = '{10}';" & vbNewLine & _
                                    "                                ApplicationBuilderWizard.WizardStepSummaryCaption = '{11}';                                                                   " & vbNewLine & _
                                    "                                "

                ' Backslashes are doubled so the path survives inside a JavaScript string literal,
                ' e.g. C:\sites\app becomes C:\\sites\\app; in new mode templateDir stays empty.
                args = String.Format(args,
                                     editMode,
                                     WebApplicationModel.Website.GetAsJSON,
                                     templateDir.Replace("\", "\\"),
                                     Request.ApplicationPath,
                                     Resources.ManagerResources.NewWebApplication,
                                     Resources.ManagerResources.WizardStepApplicationCaption,
                                     Resources.ManagerResources.WizardStepLayersCaption,
                                     Resources.ManagerResources.WizardStepTasksCaption,
                                     Resources.ManagerResources.WizardStepLocalServersCaption,
                                     Resources.ManagerResources.WizardStepPagePropertiesCaption,
                                     Resources.ManagerResources.WizardStepMapElementsCaption,
                                     Resources.ManagerResources.WizardStepSummaryCaption)


                ' Registered under a fixed key, so the script is emitted once per page.
                ClientScript.RegisterStartupScript(Me.GetType(), "SiteDetails_init", args, True)

            Catch ex As System.UnauthorizedAccessException
                ' Access failures from either branch send the user to the privileges page;
                ' Redirect ends the response.
                Response.Redirect("~/InsufficientPrivileges.aspx?resource=ManagerResources&msgid=CannotCreateWebApplications")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Publishes the wizard's model. The client posts the site as JSON; new applications get a web
    ''' site created and template files copied. The model is then saved to the site folder, the site
    ''' list is added to or updated, and a preview image is drawn. The outcome is returned as
    ''' JavaScript to the calling CallbackButton.
    ''' </summary>
    Protected Sub FinishWizard(ByVal sender As Object, ByVal e As EventArgs)
        Dim caller As CallbackButton = TryCast(sender, CallbackButton)
        Dim appModel As ADFWebApplication = WizardState.Current.ApplicationModel

        ' The client's site details overwrite the model's Website before any value below is read,
        ' so host, port and path reflect the last wizard step.
        Dim WebsiteJSON As String = caller.CallbackArguments("website")
        appModel.Website.GetFromJSON(WebsiteJSON)

        Dim currentSite As Site = appModel.Website
        Dim errmsg As String = String.Empty
        Dim javascriptString As String = String.Empty

        Dim hostDisplay As String = currentSite.Host
        Dim portDisplay As Integer = currentSite.Port
        Dim pathDisplay As String = currentSite.Path
        Dim phys As String = currentSite.PhysicalPath
        ' Ensures a trailing backslash, e.g. C:\sites\app becomes C:\sites\app\.
        phys = If(phys.EndsWith("\"), phys, phys & "\")

        Dim appBuilder As IApplicationBuilder = ApplicationBuilderFactory.GetApplicationBuilder()
        Dim webserverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
        ' The author is the membership user name when membership knows the caller, otherwise the
        ' Windows account the request runs under.
        Dim user As MembershipUser = Membership.GetUser()
        If user IsNot Nothing Then
            appModel.Website.Author = user.UserName
        Else
            appModel.Website.Author = System.Security.Principal.WindowsIdentity.GetCurrent.Name
        End If

        Dim isRemote As Boolean = String.Compare((hostDisplay), System.Environment.MachineName, True) <> 0

        Try
            ' copy files over from default web application to new web
            ' application, assuming it is not open for edit in producing web page
            ' and assuming that the web app name has been changed

            phys = If(phys.EndsWith("\") = True, phys, phys & "\")
            Dim sitePathPhysical As String = String.Empty
            Dim isNewApplication As Boolean = (WizardState.Current.WizardMode = WizardMode.NewApplication)
            If isNewApplication Then

                currentSite.Path = pathDisplay

                Using wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation(isRemote)
                    wvi.Impersonate()

                    ' A failed creation is rolled back with DeleteSite before throwing; errmsg
                    ' carries the server's reason into the catch below.
                    If Not (webserverManager.CreateNewSite(currentSite, errmsg)) Then
                        Dim failText As String = String.Empty
                        webserverManager.DeleteSite(currentSite, failText)
                        Throw New ApplicationException(errmsg)
                    End If
                    ' The site's physical folder is read back from the web server and stored on
                    ' the Site, so the sites list records the folder actually in use.
                    sitePathPhysical = webserverManager.GetPhysicalPathForSite(currentSite, True, errmsg)
                End Using
                currentSite.PhysicalPath = sitePathPhysical

                Using wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation(isRemote)
                    wvi.Impersonate()
                    errmsg = String.Empty
                    Dim templateDir As String = caller.CallbackArguments("templateDir")
                    ' The source directory is whatever the client posts as templateDir; a copy
                    ' failure deletes the new site and throws.
                    If Not appBuilder.CopyWebsiteContentFiles(sitePathPhysical, templateDir, errmsg) Then
                        Dim failText As String = String.Empty
                        webserverManager.DeleteSite(currentSite, failText)
                        Throw New ApplicationException(errmsg)
                    End If
                End Using
            Else
                ' Editing reuses the existing folder; nothing is created or copied.
                sitePathPhysical = currentSite.PhysicalPath
            End If

            Using wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation(isRemote)
                ' Saving follows site creation and the copy, so for new sites the folder exists
                ' when the model is written into it.
                wvi.Impersonate()
                'persist web application
                WizardState.Current.SaveToPhysicalPath(sitePathPhysical)
            End Using

            ' Add the site to the sites.xml file if this is a new web application,
            ' otherwise update the existing entry

            Using wvi As WindowsVistaImpersonation = New WindowsVistaImpersonation()
                ' The site list is written under the default impersonation, without the remote
                ' flag used for the site folder.
                wvi.Impersonate()
                If isNewApplication Then
                    ' A fresh GUID with its dashes stripped (32 hex characters) becomes the ID
                    ' that Page_Init later looks up from siteID.
                    currentSite.ID = System.Guid.NewGuid.ToString.Replace("-", "")
                    currentSite.ADFVersion = Utility.GetADFVersion()
                    SiteConfiguration.AddSite(currentSite)
                Else
                    SiteConfiguration.UpdateSiteInfo(currentSite)
                End If
            End Using

            ' Create overview image for new web application
            CreateImage(currentSite)

            javascriptString = "ApplicationBuilderWizard.OnSuccessfulPublish();"

            ' Convert.ToBoolean accepts true or false in any case and maps a missing value to
            ' False. Any other text throws FormatException, which the catch below treats as a
            ' publish failure, deleting a just-created site.
            Dim bOpenSite As Boolean = Convert.ToBoolean(caller.CallbackArguments("opensite"))
            If bOpenSite Then
                Dim defaultPort As Integer = If(currentSite.HttpScheme = "https://", 443, 80)
                Dim portSegment As String = If(portDisplay = defaultPort, "/", String.Format(":{0}/", portDisplay))
                Dim strSiteAppURL As String = String.Format("{0}{1}{2}{3}/default.aspx", currentSite.HttpScheme, currentSite.InternetHost, portSegment, pathDisplay)

                javascriptString = javascriptString + String.Format("window.open('{0}');", strSiteAppURL)
            End If
        Catch ex As System.Exception
            ' Failures while writing the log entry are swallowed so they cannot replace the
            ' original error.
            Try
                Dim sSource As String = "ArcGIS Server Manager"
                System.Diagnostics.EventLog.WriteEntry(sSource, ex.Message & vbNewLine & ex.StackTrace & vbNewLine & errmsg)

            Catch
            End Try

            Dim deleteError As String
            ' Only a new application is deleted on failure; an edited site is left in place. The
            ' deletion result is logged whether or not it succeeded.
            If WizardState.Current.WizardMode = WizardMode.NewApplication Then
                webserverManager.DeleteSite(currentSite, deleteError)
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", "Unable to delete site " & deleteError)
            End If

            ' When no server message was collected, the text becomes ex.Message followed by
            ' Unknown error.
            errmsg = If(String.IsNullOrEmpty(errmsg), "Unknown error ", errmsg)
            Dim unknownError As String = ex.Message & " " & errmsg
            ' Escaped so the message can sit inside the single-quoted argument of OnPublishFail.
            unknownError = Utility.MakeStringJavascriptSafe(unknownError)
            javascriptString = String.Format("ApplicationBuilderWizard.OnPublishFail('{0}');", unknownError)

        Finally
            ' Runs on success and failure alike: the wizard session is emptied and the script is
            ' returned, so a further publish needs a fresh wizard start.
            ClearSession()
            caller.CallbackResults.Add(CallbackResult.CreateJavaScript(javascriptString))
        End Try

    End Sub

    ''' <summary>
    ''' Discards the wizard session and tells the client wizard it may close; errors while clearing
    ''' are ignored so the client still gets its reply.
    ''' </summary>
    Protected Sub CancelWizard(ByVal sender As Object, ByVal e As EventArgs)
        Dim caller As CallbackButton = Nothing
        Dim javascriptString As String = "ApplicationBuilderWizard.CancelWizard_OnReturn();"
        caller = TryCast(sender, CallbackButton)

        Try
            ClearSession()
        Catch
        End Try
        ' The reply is added only when a CallbackButton raised the event.
        If ((caller Is Nothing) OrElse (String.IsNullOrEmpty(javascriptString))) Then
            Exit Sub
        End If
        caller.CallbackResults.Add(CallbackResult.CreateJavaScript(javascriptString))
    End Sub

#End Region

#Region "Private Variables"

#End Region

#Region "Accessors"

    Protected Overrides ReadOnly Property MenuItemId() As String
        Get
            Return "ManageWebApplications"
        End Get
    End Property

    ''' <summary>
    ''' A request without siteID gets the NewWebApplication and WizardStepApplicationCaption
    ''' resources joined by a dash. Edit requests return an empty title because Page_Init sets the
    ''' title by script.
    ''' </summary>
    Protected Overrides ReadOnly Property PageTitle() As String
        Get
            Dim requestParameters As System.Collections.Specialized.NameValueCollection = Request.QueryString
            Dim siteID As String = requestParameters.Item("siteID")
            If String.IsNullOrEmpty(siteID) Then
                Return Resources.ManagerResources.NewWebApplication & " - " & Resources.ManagerResources.WizardStepApplicationCaption
            End If
            Return String.Empty
        End Get

    End Property

#End Region

#Region "Web Methods"

    ''' <summary>
    ''' Page method returning a status string: valid; invalidmapresources when the first map
    ''' resource manager holds no items; or invalidtaskconfiguration::: followed by the validation
    ''' message. Map resources are checked first, so a model failing both reports only that. The :::
    ''' separator keeps the status token apart from the message text.
    ''' </summary>
    <WebMethod()> _
     Public Shared Function IsWebApplicationInValidState(ByVal randomNumber As String) As String
        Dim validateStatus As String = "valid"
        Dim taskValidationMessage As String = ""

        ' Requires at least one map resource manager; the item count of the first one decides this
        ' status.
        If (WizardState.Current.ApplicationModel.WebPage.MapResourceManagers(0).ResourceItems.Count < 1) Then
            validateStatus = "invalidmapresources"
            Return validateStatus
        End If

        If Not (WizardState.Current.ApplicationModel.AreTaskConfigurationsValid(taskValidationMessage)) Then
            validateStatus = String.Format("invalidtaskconfiguration:::{0}", taskValidationMessage)
            Return validateStatus

        End If

        Return validateStatus
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' dispose all Gis Resources and other disposible items in session.
    ''' ensures that the resources are freed to the application pool
    ''' </summary>
    Private Sub DisposeResources()
        ' This first pass frees GIS resources reachable from the wizard's page and the non-pooled
        ' server contexts tied to this session. Any error is ignored so the session sweep below
        ' still runs.
        Try
            If (WizardState.Current IsNot Nothing AndAlso WizardState.Current.ApplicationModel IsNot Nothing AndAlso WizardState.Current.ApplicationModel.WebPage IsNot Nothing) Then
                Dim resourceItems As IEnumerable(Of GISResourceItem) = WizardState.Current.ApplicationModel.WebPage.GetResourceItemsEnumerator()
                If (resourceItems IsNot Nothing) Then
                    For Each resource As GISResourceItem In resourceItems
                        resource.DisposeResource()
                    Next
                End If
            End If
            GISDataSourceLocal.ReleaseNonPooledContexts(Session)
        Catch
            'ignore all errors
        End Try

        Try
            Dim numCount As Integer = 0
            'index-based loop because removing items from the collection would invalidate an enumerator
            While numCount < Session.Keys.Count
                Dim key As String = Session.Keys(numCount)
                Dim item As Object = Session(numCount)

                ' Disposable items are checked first and are disposed but kept, so one stored
                ' under a wizard key stays in session. Any other wizard key is removed without
                ' advancing the index, because removal shifts the next entry into this slot. For
                ' keys A (disposable), B (wizard key) and C, the loop disposes A, removes B, then
                ' checks C at index 1 and stops at count 2.
                If (TypeOf item Is IDisposable) Then
                    DirectCast(item, IDisposable).Dispose()
                    numCount = numCount + 1
                ElseIf (Not key Is Nothing AndAlso key.IndexOf("Modules/Applications/Wizard/") > -1) Then
                    Session.Remove(key)
                Else
                    numCount = numCount + 1
                End If
            End While

        Catch
            'ignore all errors
        End Try
    End Sub

    ''' <summary>
    ''' DisposeResources must run before WizardState.Clear because it reaches the GIS resources
    ''' through WizardState.Current; clearing first would leave them undisposed.
    ''' </summary>
    Private Sub ClearSession()

        'dispose intensive resources.
        DisposeResources()

        ' edTaskInst does not contain the wizard key path, so the sweep leaves it in session; it
        ' is removed here.
        Session.Remove("edTaskInst")

        ' Clear Wizard Session State
        WizardState.Clear()
    End Sub


    ''' <summary>
    ''' Returns whatever model WizardState holds at the time of the call, so Page_Init reads it only
    ''' after the model has been loaded or created.
    ''' </summary>
    Private ReadOnly Property WebApplicationModel() As ADFWebApplication
        Get
            Return WizardState.Current.ApplicationModel
        End Get
    End Property

    ''' <summary>
    ''' Reads the identity from the site's web.config. The result is a default Identity when no
    ''' config file is found, the read throws, or no user name is set; status receives the config
    ''' manager's message.
    ''' </summary>
    Private Function GetIdentity(ByVal site As ISite, ByRef status As String) As ESRI.ArcGIS.ADF.Identity
        status = String.Empty
        Dim userName As String = String.Empty
        Dim password As String = String.Empty
        Dim impersonate As Boolean = False
        Dim webConfigMan As IWebConfigManager = ApplicationBuilderFactory.GetWebConfigManager
        Dim appIdentity As ESRI.ArcGIS.ADF.Identity = New ESRI.ArcGIS.ADF.Identity()

        Dim webconfigFileFound As Boolean = False
        Try
            webconfigFileFound = webConfigMan.GetIdentity(site, impersonate, userName, password, status)
        Catch
        End Try

        If (webconfigFileFound) Then
            If Not String.IsNullOrEmpty(userName) Then
                Dim domain As String = Nothing
                ' The user name is split at the first backslash: dom\svc gives domain dom and user
                ' svc. Without a backslash the domain stays Nothing.
                Dim slashIndex As Integer = userName.IndexOf("\"c)
                If slashIndex > -1 Then
                    domain = userName.Substring(0, slashIndex)
                    userName = userName.Substring(slashIndex + 1)
                End If
                appIdentity = New ESRI.ArcGIS.ADF.Identity(userName, password, domain)
            End If
        End If
        Return appIdentity
    End Function

    ''' <summary>
    ''' Draws the site's preview image from one map resource; any failure is only written to the
    ''' event log, so publishing still completes.
    ''' </summary>
    Private Sub CreateImage(ByVal site As ISite)
        Try
            Dim resourceItem As MapResourceItem = Nothing
            Dim webExtent As Envelope = Nothing
            Dim mapResourceName As String = String.Empty
            ' Resource choice: the primary map resource, else the overview map's resource, else an
            ' empty name that no item is expected to match.
            If Not (String.IsNullOrEmpty(WizardState.Current.ApplicationModel.WebPage.PrimaryMapResource)) Then
                mapResourceName = WizardState.Current.ApplicationModel.WebPage.PrimaryMapResource
            ElseIf Not ((WizardState.Current.ApplicationModel.WebPage.OverviewMap Is Nothing OrElse String.IsNullOrEmpty(WizardState.Current.ApplicationModel.WebPage.OverviewMap.OverviewMapResource))) Then
                mapResourceName = WizardState.Current.ApplicationModel.WebPage.OverviewMap.OverviewMapResource
            End If

            If Not (WizardState.Current.ApplicationModel.WebPage.MapInitialExtent Is Nothing) Then
                ' Cloned so the preview helper works on its own copy of the initial extent.
                webExtent = DirectCast(WizardState.Current.ApplicationModel.WebPage.MapInitialExtent.Clone(), Envelope)
            End If

            If Not (WizardState.Current.ApplicationModel.WebPage.MapResourceManagers Is Nothing OrElse (WizardState.Current.ApplicationModel.WebPage.MapResourceManagers.Count <= 0)) Then
                Dim resourceManager As MapResourceManager = WizardState.Current.ApplicationModel.WebPage.MapResourceManagers(0)
                Try
                    If (resourceManager Is Nothing OrElse resourceManager.ResourceItems Is Nothing) Then
                    Else
                        Dim enumertor As IEnumerator = resourceManager.ResourceItems.GetEnumerator()

                        Try
                            While (enumertor.MoveNext())
                                Dim mapRes As MapResourceItem = DirectCast(enumertor.Current, MapResourceItem)
                                ' Names are compared case-sensitively using the current culture;
                                ' the first match ends the search.
                                If (String.Compare(mapRes.Name, mapResourceName) = 0) Then
                                    resourceItem = mapRes
                                    Exit While
                                End If
                            End While
                        Finally
                            ' The non-generic IEnumerator has no Dispose, so disposal is attempted
                            ' through a cast.
                            Dim disposableEnum As IDisposable = TryCast(enumertor, IDisposable)
                            If Not (disposableEnum Is Nothing) Then
                                disposableEnum.Dispose()
                            End If
                        End Try

                        If Not (resourceItem Is Nothing) Then
                        Else
                            ' With no name match, the first resource item is used.
                            resourceItem = resourceManager.ResourceItems(0)
                        End If
                    End If
                    If (resourceItem Is Nothing) Then
                    Else
                        PreviewImageHelper.CreatePreviewImageForNewSite(resourceItem, site, webExtent)
                    End If

                Finally
                    If Not (resourceManager Is Nothing) Then
                        ' The resource manager is disposed whether or not the image was created.
                        resourceManager.Dispose()
                    End If
                End Try
            End If

        Catch
            System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", "Failed to create overview image")
        End Try
    End Sub

#End Region

End Class
