' Server-side code for the page that lists the recorded web applications and copies, renames,
' deletes, restarts, edits, secures, upgrades and migrates them. Page_Load runs only on full page
' requests and emits a startup script that seeds the client-side SiteManager object with messages,
' flags and a JSON list of sites. Each event handler after Page_Load casts its sender to
' CallbackButton, reads arguments such as siteID, newname and pagenumber, and replies only by
' adding JavaScript or inner-content results that call back into SiteManager. Configuration reads
' and writes run under a default WindowsVistaImpersonation, while web server calls run under one
' built from a host comparison flag; each is scoped by a Using block or undone in a Finally block.
' Refreshed listings come from RefreshSitesList, which renders a throwaway Repeater to HTML for
' one page of at most ten sites.
Imports AppBuilderConfig = ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Text
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls

''' <summary>
''' List all web sites created by ADF
''' </summary>
Partial Class Applications_ManageWebApplications
    Inherits ESRI.ArcGIS.ADF.Manager.Framework.ManagerWebPage
    ''' <summary>
    ''' Number of sites per listing page, used by RefreshSitesList both to slice the site array and
    ''' to compute the page count.
    ''' </summary>
    Private Const pageSize As Integer = 10
    ''' <summary>
    ''' Returns the request's profile typed as DefaultProfile; the CType throws InvalidCastException
    ''' if the profile is of any other type.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Returns the running application object typed as the site's global_asax class; CType throws
    ''' if the instance is of another type.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' If we are not in the web manager context, the permissions dialog comes from the Permissions UserControl
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        ' The base controls must exist first, because the code below works on
        ' permissionDialogPlaceHolder.
        MyBase.CreateChildControls()
        Dim isArcIMSManager As Boolean = AppSettings.IsArcIMSWebManager
        If Not isArcIMSManager Then
            ' Clearing first means a repeated call never leaves two permission dialogs in the
            ' placeholder.
            permissionDialogPlaceHolder.Controls.Clear()
            Dim controlPath As String = "~/Framework/UserControls/Permissions/Permissions.ascx"
            Dim permissionsDialog As Control
            ' Any exception while loading the user control is swallowed, so the placeholder stays
            ' empty and the page still renders without the dialog.
            Try
                permissionsDialog = Page.LoadControl(controlPath)
                If permissionsDialog IsNot Nothing Then
                    permissionDialogPlaceHolder.Controls.Add(permissionsDialog)
                End If
            Catch
            End Try
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Callbacks and partial postbacks skip this block, so the dropdown is rebound and the init
        ' script is registered only on full page requests.
        If Not (Page.IsCallback OrElse ScriptManager1.IsInAsyncPostBack) Then
            ' Template and site configuration reads below run under this impersonation, and the
            ' Finally block undoes it whatever path the Try takes.
            Dim impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()

            Try
                ' templateDropDownList
                lstAvailableTemplates.DataSource = AppBuilderConfig.TemplateConfiguration.GetTemplates
                ' Both text and value are the template name, so the selected value a client posts
                ' back is a name that TemplateConfiguration.GetTemplate can look up.
                lstAvailableTemplates.DataTextField = "Name"
                lstAvailableTemplates.DataValueField = "Name"
                lstAvailableTemplates.DataBind()
                ' Preselects the template configured as active by matching the item's display
                ' text.
                Utility.SelectDropDownListItemByText(lstAvailableTemplates, AppBuilderConfig.TemplateConfiguration.GetActiveTemplateName)
                ' An empty string leaves placeholder {3} of the init script as a lone semicolon,
                ' which is an empty JavaScript statement and hides nothing.
                Dim hideEditPermsScript As String = String.Empty
                If AppSettings.IsArcIMSWebManager Then
                    hideEditPermsScript = "$get('editPermissionsRow').style.display = 'none';"
                End If

                Dim hideTemplateLanguageRowIfNeeded As String = String.Empty
                ' When custom templates are not allowed, the template language row is hidden on
                ' the client; otherwise placeholder {4} becomes an empty statement.
                If Not AppSettings.AllowCustomTemplates Then
                    hideTemplateLanguageRowIfNeeded = "$get('templateLanguageRow').style.display = 'none';"
                End If

                Dim unmigratedSitesExist As Boolean = HasUnmigratedSites()
                ' ToString gives "True" or "False"; lowering it yields the JavaScript literals
                ' true or false for placeholder {5}.
                Dim hasUnmigratedSitesJSString As String = unmigratedSitesExist.ToString.ToLower()
                ' Placeholders {0}, {1}, {2} and {7} sit inside single quotes as string literals,
                ' {3} and {4} are whole statements, {5} is a boolean literal and {6} is a JSON
                ' array.
                Dim initScript As String = "
                                                    SiteManager.CurrentPageNumber = 0;
                                                    SiteManager.ConfirmDeleteMessage = '{0}';
                                                    SiteManager.RefreshingSitesListMessage = '{1}';
                                                    SiteManager.BaseURL = '{2}';
                                                    {3};
                                                    {4};
                                                    SiteManager.HasUnMigratedSites = {5};
                                                    SiteManager.Sites = {6};
                                                    SiteManager.ConfirmRestartMessage = '{7}';
                                                    "
                ' Example: with two sites and custom templates disabled, {4} becomes
                ' "$get('templateLanguageRow').style.display = 'none';" and {6} becomes an array
                ' of two ID/Name objects.
                Dim initScriptString As String = String.Format(initScript, Resources.ManagerResources.ConfirmDeleteMsg, Resources.ManagerResources.RefreshingSitesListMessage, Request.ApplicationPath, hideEditPermsScript, hideTemplateLanguageRowIfNeeded, hasUnmigratedSitesJSString, GetSiteMappingAsJSONObject(), Resources.ManagerResources.ConfirmRestartMsg)
                ' Registered under the fixed key "SiteManagerInit", so the script is added once
                ' per page and runs after the client page has loaded.
                ScriptManager.RegisterStartupScript(Me, Me.GetType, "SiteManagerInit", initScriptString, True)
            Catch ex As UnauthorizedAccessException
                ' Response.Redirect ends the response by throwing ThreadAbortException, and the
                ' Finally block below still undoes the impersonation.
                Response.Redirect("~/InsufficientPrivileges.aspx?msgid=UnableToCreateWebApplications")
            Finally
                impersonation.UndoImpersonation()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Migrates every site whose ADF version string contains "9.2", collects a report whose
    ''' sections are separated by ":::", and returns it to the client through
    ''' SiteManager.MigrateApps_OnReturn.
    ''' </summary>
    Protected Sub MigrateAllSites(ByVal sender As Object, ByVal e As EventArgs)
        Dim migrateButton As CallbackButton = TryCast(sender, CallbackButton)
        Dim migrationMessage As New StringBuilder()
        ' Starts true and is cleared by any site that fails, which also stops the version update
        ' below.
        Dim success As Boolean = True
        Dim webSites As Site() = SiteConfiguration.GetSites()
        Dim serverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()

        For Each currentSite As Site In webSites
            ' A site with no recorded version is skipped; the test is a substring match, so any
            ' version text containing "9.2" qualifies.
            If currentSite.ADFVersion IsNot Nothing AndAlso currentSite.ADFVersion.Contains("9.2") Then
                migrationMessage.AppendFormat("====== Updating Site {0} at {1} =====:::", currentSite.Name, currentSite.PhysicalPath)
                Dim errorMessage As String = String.Empty
                ' True when the site's host differs, case-insensitively, from this machine's name;
                ' the flag is handed as it stands to WindowsVistaImpersonation.
                Dim isThisComputer As Boolean = Not String.Compare(currentSite.Host, System.Environment.MachineName, True) = 0
                Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                    impersonation.Impersonate()
                    ' GetPhysicalPathForSite reports failure through the ByRef errorMessage, so a
                    ' non-empty message marks the site as failed and skips its migration.
                    Dim physicalPath As String = serverManager.GetPhysicalPathForSite(currentSite, True, errorMessage)
                    If Not String.IsNullOrEmpty(errorMessage) Then
                        success = False
                        migrationMessage.Append(String.Format("Unable to find physical path for site {0}[{1}]", currentSite.Name, currentSite.ID))
                    Else
                        Try
                            ' Cleared again so that only text produced by this migration call is
                            ' appended to the report.
                            errorMessage = String.Empty
                            ApplicationMigration.MigrateApplication(currentSite, physicalPath, errorMessage)
                            ' Text left in errorMessage by MigrateApplication is appended to the
                            ' report but does not set success to False; only the exceptions caught
                            ' below do.
                            migrationMessage.Append(errorMessage)
                        Catch ex As UnauthorizedAccessException
                            success = False
                            migrationMessage.Append(Resources.ManagerResources.InsufficientPrivilegesToMigrate + " " + currentSite.Name + " " + currentSite.PhysicalPath)
                        Catch ex As Exception
                            success = False
                            ' Exception text is escaped before it goes into the report.
                            Dim errorStr As String = Utility.MakeStringJavascriptSafe(ex.Message)
                            migrationMessage.Append(errorStr)
                        End Try
                    End If
                End Using
                ' Every processed site's section closes with this delimiter line, whether it
                ' succeeded or not.
                migrationMessage.Append("================================:::")
            End If
        Next

        ' This runs once, after every site has been processed, and only when no site failed.
        ' Only a privilege error here is caught and added to the report.
        If success Then
            ' Runs under the default impersonation, which is undone in the Finally block even if
            ' the update throws.
            Dim versionImpersonation As New WindowsVistaImpersonation()
            Try
                versionImpersonation.Impersonate()
                SiteConfiguration.UpdateVersionForAllSites(Utility.GetADFVersion())
            Catch ex As UnauthorizedAccessException
                success = False
                migrationMessage.Append(Resources.ManagerResources.InsufficientPrivilegeToAccess)
            Finally
                versionImpersonation.UndoImpersonation()
            End Try
        End If

        ' Lower-case literals are needed because the value is emitted unquoted as a JavaScript
        ' boolean argument.
        Dim successString As String = If(success, "true", "false")
        Dim returnResultString As String = If(success, Resources.ManagerResources.MigrationSucceeded, Resources.ManagerResources.MigrationFailed)
        ' The full report is escaped for a single-quoted JavaScript string, so site paths and
        ' exception text cannot break the generated call.
        Dim s As String = String.Format("SiteManager.MigrateApps_OnReturn({0},'{1}','{2}');", successString, returnResultString, Utility.MakeStringJavascriptSafe(migrationMessage.ToString()))
        migrateButton.CallbackResults.Add(CallbackResult.CreateJavaScript(s))
    End Sub

    ''' <summary>
    ''' Builds a JSON array of {"ID":…,"Name":…} objects, one per configured site in configuration
    ''' order, for SiteManager.Sites in the init script.
    ''' </summary>
    Private Function GetSiteMappingAsJSONObject() As String
        Dim sb As New StringBuilder()
        Dim sites As Site() = SiteConfiguration.GetSites()
        Dim x As Integer = 0
        ' y is the total count and x counts the items written so far; a comma follows each item
        ' except the last. Example: three sites give "[{…},{…},{…}]".
        Dim y As Integer = sites.Length
        sb.Append("[")
        If Not sites Is Nothing Then
            For Each mappedSite As Site In sites
                ' The doubled braces in the format string write literal braces, so each site
                ' becomes one JSON object.
                sb.AppendFormat("{{""ID"":""{0}"",""Name"":""{1}""}}", mappedSite.ID, mappedSite.Name)
                x += 1
                If Not x = y Then
                    sb.Append(",")
                End If
            Next
        End If
        sb.Append("]")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Resolves the directory of the named template: a location with no backslash is treated as a
    ''' virtual path and mapped through the current request's Server.MapPath, while one containing a
    ''' backslash is returned as it stands. It needs HttpContext.Current, so it only works during a
    ''' request.
    ''' </summary>
    Private Shared Function GetPhysicalDirectoryForTemplate(ByVal templateLanguage As String) As String
        Dim templateConfig As AppBuilderConfig.Template = AppBuilderConfig.TemplateConfiguration.GetTemplate(templateLanguage)
        Dim location As String = templateConfig.Location
        If location.IndexOf("\"c) = -1 Then
            location = HttpContext.Current.Server.MapPath(location)
        End If
        Return location
    End Function


    ''' <summary>
    ''' Returns one zero-based page of sites. Example: 23 sites, pageSize 10, pageNum 2 gives start
    ''' 20 and end 30, and the loop adds items 20 to 22 before i reaches the length. A page past the
    ''' end yields an empty list.
    ''' </summary>
    Private Function GetPagedListOfSites(ByVal sites() As Site, ByVal pageSize As Integer, ByVal pageNum As Integer) As List(Of Site)
        Dim slice As New List(Of Site)()
        Dim start As Integer = pageNum * pageSize
        Dim [end] As Integer = start + pageSize
        Dim len As Integer = sites.Length

        ' The upper bound is end - 1 because end is exclusive; the length check inside stops the
        ' loop early on the last, partial page.
        For i As Integer = start To [end] - 1
            If Not i < len Then
                Exit For
            End If

            slice.Add(sites(i))
        Next

        Return slice
    End Function
    ''' <summary>
    ''' Asks the site validator whether the site with the given ID can be edited, returning its
    ''' physical path through websitePhysPath. Both ByRef outputs are reset first, so callers never
    ''' see stale values.
    ''' </summary>
    Private Function ValidateSiteBeforeEditing(ByVal siteId As String, ByRef status As String, ByRef websitePhysPath As String) As Boolean
        status = String.Empty
        websitePhysPath = String.Empty
        Dim siteToEdit As Site = SiteConfiguration.FindExistingSiteByID(siteId)
        Dim websiteValidator As IWebSiteValidator = ApplicationBuilderFactory.GetWebSiteValidator()
        Dim bEditable As Boolean = websiteValidator.CanSiteBeEdited(siteToEdit, status, websitePhysPath)
        If Not bEditable Then
            ' The validator's fixed English status strings are swapped for localized resource
            ' text; any other status is passed through unchanged.
            Select Case status
                Case "Virtual Dir has been deleted"
                    status = Resources.ManagerResources.VDirDeleted
                Case "Unable to retrieve physical path for site"
                    status = Resources.ManagerResources.CannotEditSite
                Case "Physical Directory has been deleted"
                    status = Resources.ManagerResources.PhysDirDeleted
            End Select
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks a proposed site name in two steps: first its characters, then the validator's check
    ''' for existing virtual or physical directories on the given host and port. On failure status
    ''' carries a localized message, and any exception turns into False rather than propagating.
    ''' </summary>
    Private Function ValidateSiteName(ByVal hostName As String, ByVal port As Integer, ByVal newSiteName As String, ByRef status As String) As Boolean
        status = string.Empty
        Try
            If Not WebsiteNameValidator.IsValidSiteName(newSiteName) Then
                status = Resources.ManagerResources.SiteNameInvalidChars
                Return False
            Else
                ' A temporary Site describing the proposed name, used only for validation and
                ' never saved.
                Dim siteToValidate As New Site
                siteToValidate.Host = hostName
                ' The scheme follows the current request, not the site being copied or renamed.
                siteToValidate.HttpScheme = FindHttpScheme()
                siteToValidate.Port = port
                ' we use path as the name
                siteToValidate.Name = newSiteName
                ' Name and Path are both set to the new name, so the validator checks a directory
                ' named exactly like the site.
                siteToValidate.Path = newSiteName
                Dim websiteValidator As IWebSiteValidator = ApplicationBuilderFactory.GetWebSiteValidator()
                If Not websiteValidator.ValidateSiteName(siteToValidate, status) Then
                    ' Only these two validator statuses are localized; others reach the client
                    ' unchanged.
                    Select Case status
                        Case "Virtual Dir Exists"
                            status = Resources.ManagerResources.VDirExists
                        Case "Physical Dir Exists"
                            status = Resources.ManagerResources.PhysicalDirExists
                    End Select
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As System.Security.SecurityException
            status = Resources.ManagerResources.InsufficientPrivileges
            Return False
        Catch ex As Exception
            status = Resources.ManagerResources.CannotEditSite
            Return False
        End Try
    End Function

    Private Function FindHttpScheme() As String
        Dim requestUri As Uri = Me.Request.Url
        Dim scheme As String = requestUri.Scheme

        Dim httpScheme As String = "http://"
        If scheme.ToLower <> "http" Then
            httpScheme = "https://"
        End If
        Return httpScheme
    End Function

    ''' <summary>
    ''' Uses the same "9.2" substring test as MigrateAllSites and stops at the first matching site;
    ''' its result becomes SiteManager.HasUnMigratedSites in the init script.
    ''' </summary>
    Private Function HasUnmigratedSites() As Boolean
        Dim result As Boolean = False
        Dim webSites As Site() = SiteConfiguration.GetSites()
        For Each currentSite As Site In webSites
            If currentSite.ADFVersion IsNot Nothing AndAlso currentSite.ADFVersion.Contains("9.2") Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Renders the requested page of the site list into an HTML table and returns it as an
    ''' inner-content update for SitesListingPanel.
    ''' </summary>
    Private Function RefreshSitesList(ByVal pageNumber As Integer) As CallbackResultCollection
        Dim crc As CallbackResultCollection = New CallbackResultCollection
        Try
            ' Retrieve list of arcgis web applications from configuration file
            Dim sites As Site() = SiteConfiguration.GetSites()
            ' The page number is passed through EnsureCorrectPagination before slicing, and that
            ' returned value is also what the header and footer display.
            pageNumber = Utility.EnsureCorrectPagination(sites.Length, pageSize, pageNumber)

            Dim listOfSites As List(Of Site) = GetPagedListOfSites(sites, pageSize, pageNumber)

            ' Display site information
            Dim sitesRepeater As Repeater = New Repeater()

            Dim atLeastOneSite As Boolean = sites.Length > 0
            Dim numberOfSites As Integer = sites.Length
            ' Page count is the ceiling of sites / pageSize. Example: 23 sites give 23 \ 10 = 2
            ' plus 1 for the leftover 3, so 3 pages; 0 sites give 0 pages and atLeastOneSite is
            ' False.
            Dim leftOverSites As Integer = sites.Length Mod pageSize
            Dim numberOfPages As Integer = sites.Length \ pageSize
            If leftOverSites <> 0 Then
                numberOfPages = numberOfPages + 1
            End If

            ' The item template gets the same slice that is bound below, and the header and footer
            ' templates share every argument except the final flag, which selects header (True) or
            ' footer (False).
            sitesRepeater.ItemTemplate = New SiteManagerItemTemplate(listOfSites)
            sitesRepeater.HeaderTemplate = New SiteManagerHeaderFooterTemplate(atLeastOneSite, pageNumber, numberOfPages, pageSize, numberOfSites, True)
            sitesRepeater.FooterTemplate = New SiteManagerHeaderFooterTemplate(atLeastOneSite, pageNumber, numberOfPages, pageSize, numberOfSites, False)

            sitesRepeater.DataSource = listOfSites
            sitesRepeater.DataBind()

            ' render the page
            Dim sw As New StringWriter()
            Dim tw As New System.Web.UI.HtmlTextWriter(sw)
            ' The Repeater is never added to the page's control tree; it is bound and rendered
            ' straight into a string so it can travel in a callback response.
            sitesRepeater.RenderControl(tw)
            Dim contents As String = String.Format("<table id=""SiteManagerItemsHolder"" cellpadding=""0"" cellspacing=""0"" width=""95%"">{0}</table>", sw.ToString())
            sw.Close()
            ' Replaces the inner content of SitesListingPanel on the client with the freshly
            ' rendered table.
            crc.Add(New CallbackResult(Me.SitesListingPanel, "innercontent", contents))

        Catch ex As System.Security.SecurityException
            Dim msg As String = String.Format(Resources.ManagerResources.NoAccessToConfigurationFile, "Sites.xml")
            Throw New ApplicationException(msg)
        End Try

        Return crc
    End Function

    ''' <summary>
    ''' Builds a call to SiteManager.ShowOperationError for the given site; the message is escaped
    ''' for a single-quoted JavaScript string.
    ''' </summary>
    Private Function DisplayOperationFailure(ByVal message As String, ByVal siteID As String) As CallbackResult
        Dim safeMessage As String = Utility.MakeStringJavascriptSafe(message)
        Return CallbackResult.CreateJavaScript(String.Format("SiteManager.ShowOperationError('{0}','{1}');", siteID, safeMessage))
    End Function

    ''' <summary>
    ''' Same shape as DisplayOperationFailure, but calls SiteManager.ShowOperationInfo to show a
    ''' non-error message.
    ''' </summary>
    Private Function DisplayOperationInfo(ByVal message As String, ByVal siteID As String) As CallbackResult
        Dim safeMessage As String = Utility.MakeStringJavascriptSafe(message)
        Return CallbackResult.CreateJavaScript(String.Format("SiteManager.ShowOperationInfo('{0}','{1}');", siteID, safeMessage))
    End Function

    ''' <summary>
    ''' Copies an existing site under a new name in four stages: validate the name, copy on the web
    ''' server, add the copy to the site configuration, then copy its preview image. The first
    ''' failing stage stops the rest and reports through CopyWebApplication_OnError. If the site ID
    ''' is unknown or newname is empty, no callback result is added at all.
    ''' </summary>
    Protected Sub CopySite(ByVal sender As Object, ByVal e As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        Dim id As String = switcher.CallbackArguments("siteID")
        Dim existingSite As Site = Nothing
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            existingSite = SiteConfiguration.FindExistingSiteByID(id)

        End Using

        If Not (existingSite Is Nothing) Then
            Dim newname As String = switcher.CallbackArguments("newname")
            Dim host As String = existingSite.Host
            Dim port As Integer = existingSite.Port
            ' True when the site's host differs, case-insensitively, from this machine's name; it
            ' selects the impersonation used for validation and for the server copy.
            Dim isThisComputer As Boolean = Not String.Compare(host, System.Environment.MachineName, True) = 0

            If Not String.IsNullOrEmpty(newname) Then
                Dim status As String = String.Empty
                Dim isValidName As Boolean = False

                Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                    impersonation.Impersonate()

                    isValidName = ValidateSiteName(host, port, newname, status)
                End Using

                If isValidName Then
                    Dim siteBeingCreated As New Site()
                    ' The new site starts as a copy of the existing one's settings; Path, Name and
                    ' PhysicalPath are overwritten only after the server copy succeeds.
                    siteBeingCreated.CopyFromSite(existingSite)

                    Dim physicalPath As String = String.Empty
                    Dim serverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
                    Dim successfullyCopied As Boolean = False

                    Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                        impersonation.Impersonate()

                        ' On success serverManager.CopySite returns the new site's directory
                        ' through physicalPath; on failure status holds the reason.
                        successfullyCopied = serverManager.CopySite(existingSite, newname, physicalPath, status)
                    End Using

                    If successfullyCopied Then
                        siteBeingCreated.Path = newname
                        siteBeingCreated.Name = newname
                        siteBeingCreated.PhysicalPath = physicalPath
                        ' Reset so that text left by the server copy is not mistaken for a
                        ' configuration or preview image error below.
                        status = String.Empty
                        Using impersonation As New WindowsVistaImpersonation()
                            impersonation.Impersonate()

                            Try
                                SiteConfiguration.AddSite(siteBeingCreated)
                            Catch ex As UnauthorizedAccessException
                                status = Resources.ManagerResources.InsufficientPrivilegeToRenameSite
                            Catch ex As Exception
                                status = ex.Message
                            End Try

                            ' The preview image is copied only when the configuration entry was
                            ' added.
                            If String.IsNullOrEmpty(status) Then
                                Try
                                    PreviewImageHelper.UpdatePreviewImageForCopiedSite(existingSite, newname)
                                Catch ex As UnauthorizedAccessException
                                    status = Resources.ManagerResources.InsufficientPrivilegeToGeneratePreviewImages
                                Catch ex As Exception
                                    status = ex.Message
                                End Try
                            End If

                            If Not String.IsNullOrEmpty(status) Then
                                switcher.CallbackResults.Add(DisplayCopyOperationFailure(status))
                            Else
                                ' On success the client is told the new ID and name, and then the
                                ' list is re-rendered at the page number the client sent.
                                switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.CopyWebApplication_OnSuccess('{0}','{1}');", siteBeingCreated.ID, siteBeingCreated.Name)))

                                Dim number As Integer = Convert.ToInt32(switcher.CallbackArguments("pagenumber"))
                                switcher.CallbackResults.CopyFrom(RefreshSitesList(number))
                            End If
                        End Using
                    Else ' the site was not copied successfully
                        ' status here is whatever text serverManager.CopySite left, passed through
                        ' escaped.
                        switcher.CallbackResults.Add(DisplayCopyOperationFailure(status))
                    End If
                Else ' site name is invalid
                    switcher.CallbackResults.Add(DisplayCopyOperationFailure(status))
                End If
            End If
        End If
    End Sub

    Private Function DisplayCopyOperationFailure(ByVal errorMessage As String) As CallbackResult
        Return CallbackResult.CreateJavaScript(String.Format("SiteManager.CopyWebApplication_OnError('{0}');", Utility.MakeStringJavascriptSafe(errorMessage)))
    End Function
    ''' <summary>
    ''' Re-renders the site list at the requested page under the default impersonation; out-of-range
    ''' numbers are handled by RefreshSitesList's pagination check.
    ''' </summary>
    Protected Sub SwitchPageNumber(ByVal sender As Object, ByVal e As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        Dim pageNumber As Integer = Convert.ToInt32(switcher.CallbackArguments("pagenumber"))
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()

            switcher.CallbackResults.CopyFrom(RefreshSitesList(pageNumber))
        End Using
    End Sub

    ''' <summary>
    ''' Callback handler for Rename Site
    ''' </summary>
    Protected Sub RenameSite(ByVal sender As Object, ByVal e As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        Dim id As String = switcher.CallbackArguments("siteID")
        Dim existingSite As ISite = Nothing
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            existingSite = SiteConfiguration.FindExistingSiteByID(id)
        End Using

        If Not (existingSite Is Nothing) Then
            Dim newname As String = switcher.CallbackArguments("newname")
            Dim host As String = existingSite.Host
            Dim port As Integer = existingSite.Port
            Dim name As String = existingSite.Name
            Dim httpScheme As String = existingSite.HttpScheme

            If Not String.IsNullOrEmpty(newname) Then
                Dim status As String = String.Empty
                ' True when the site's host differs, case-insensitively, from this machine's name;
                ' it selects the impersonation for validation and for the server rename.
                Dim isThisComputer As Boolean = Not String.Compare(host, System.Environment.MachineName, True) = 0
                Dim isValidName As Boolean = False
                Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                    impersonation.Impersonate()

                    isValidName = ValidateSiteName(host, port, newname, status)
                End Using

                If isValidName Then
                    ' Describes the site under its current name, since the server rename and the
                    ' preview image rename both need the old location.
                    Dim siteToRename As New Site()
                    siteToRename.Host = host
                    siteToRename.Port = port
                    ' we use name also for path
                    siteToRename.Path = name
                    siteToRename.Name = name
                    Dim physicalPath As String = String.Empty
                    Dim serverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()

                    Dim successfullyRenamed As Boolean = False

                    Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                        impersonation.Impersonate()

                        ' The server rename returns the site's new directory through physicalPath,
                        ' and the configuration is updated with it.
                        successfullyRenamed = serverManager.RenameSite(siteToRename, name, newname, physicalPath, status)
                    End Using

                    If successfullyRenamed Then
                        ' Reset so that server rename text does not count as a configuration
                        ' failure below.
                        status = String.Empty
                        Using impersonation As New WindowsVistaImpersonation()
                            impersonation.Impersonate()

                            ' The name and the physical path are updated one after the other; an
                            ' exception in either leaves its message in status.
                            Try
                                SiteConfiguration.RenameSite(id, newname)
                                SiteConfiguration.ChangeSitePhysicalPath(id, physicalPath)
                            Catch ex As System.Security.SecurityException
                                status = Resources.ManagerResources.InsufficientPrivilegeToRenameSite
                            Catch ex As Exception
                                status = ex.Message
                            End Try
                            ' Rename the corresponding image for web app 

                            If String.IsNullOrEmpty(status) Then
                                Try
                                    PreviewImageHelper.UpdatePreviewImageForRenamedSite(siteToRename, newname)
                                Catch ex As UnauthorizedAccessException
                                    status = Resources.ManagerResources.InsufficientPrivilegeToGeneratePreviewImages
                                Catch ex As Exception
                                    status = ex.Message
                                End Try
                            End If
                        End Using

                        If String.IsNullOrEmpty(status) Then
                            ' Port 80 is left out of the URL. Example: host "web1", port 8080, new
                            ' name "maps" gives the site's scheme followed by
                            ' "web1:8080/maps/Default.aspx".
                            Dim portStr As String = If(port = 80, String.Empty, String.Format(":{0}", port))
                            Dim url As String = String.Format("{0}{1}{2}/{3}/Default.aspx", httpScheme, host, portStr, newname)
                            ' Backslashes are doubled so the Windows path survives inside the
                            ' single-quoted JavaScript string literal.
                            physicalPath = physicalPath.Replace("\", "\\")
                            Dim callbackScript As String = String.Format("SiteManager.UpdateSiteDetails('{0}','{1}','{2}','{3}');", id, newname, physicalPath, url)

                            switcher.CallbackResults.Add(New CallbackResult(Nothing, Nothing, "javascript", callbackScript))
                        Else
                            switcher.CallbackResults.Add(DisplayOperationFailure(status, id))
                        End If
                    Else ' server manager could not rename 
                        ' The server manager's nesting status is localized; any other status is
                        ' shown as returned.
                        Select Case status
                            Case "Trying to nest folders"
                                status = Resources.ManagerResources.CannotNestWebApplication
                        End Select
                        switcher.CallbackResults.Add(DisplayOperationFailure(status, id))
                    End If
                Else ' Site name is invalid
                    switcher.CallbackResults.Add(DisplayOperationFailure(status, id))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before opening the permissions dialog, checks that the site still exists and can be edited,
    ''' and that its ADF version is editable. A site that cannot be edited gets the
    ''' incompatible-version dialog instead. If ValidateSiteBeforeEditing fails, only the progress
    ''' bar hide is sent back.
    ''' </summary>
    Protected Sub ValidateSiteBeforeSecuring(ByVal sender As Object, ByVal args As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        ' hide progress bar
        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript("SiteManager.HideProgressBar();"))
        Dim id As String = switcher.CallbackArguments("siteID")
        Dim existingSite As ISite = Nothing
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            existingSite = SiteConfiguration.FindExistingSiteByID(id)
        End Using

        If Not (existingSite Is Nothing) Then
            Dim host As String = existingSite.Host
            Dim port As Integer = existingSite.Port
            Dim name As String = existingSite.Name
            Dim httpScheme As String = existingSite.HttpScheme

            Dim physicalPath As String = String.Empty
            Dim status As String = String.Empty
            Dim isThisComputer As Boolean = Not String.Compare(host, System.Environment.MachineName, True) = 0
            Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                impersonation.Impersonate()
                ' physicalPath is filled by ValidateSiteBeforeEditing and then used to load the
                ' application's page for the version check.
                If ValidateSiteBeforeEditing(id, status, physicalPath) Then
                    Dim websiteValidator As IWebSiteValidator = ApplicationBuilderFactory.GetWebSiteValidator()
                    Dim siteAspxFileName As String = String.Empty
                    Dim isEditableADFVersion As Boolean = IsEditableVersionOfADF(physicalPath, siteAspxFileName)
                    If Not isEditableADFVersion Then
                        Dim language As String = Utility.GetLanguageUsedInWebApplication(physicalPath, siteAspxFileName)
                        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.ShowIncompatibleVersionDialog('{0}', '{1}');", id, language)))
                    Else
                        ' The fourth dialog argument is 1 when security is enabled for the site
                        ' and 0 otherwise; it controls whether permission editing is shown.
                        Dim editPermissionsVisible As Boolean = AGSInstanceUtil.IsSecurityEnabled(existingSite)
                        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("showPermissionsModalDialog('{0}', '{1}', 'false', '{2}');", existingSite.Name, id, If(editPermissionsVisible, 1, 0))))
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Callback handler for Edit Site
    ''' </summary>
    Protected Sub ValidateSiteBeforeEdit(ByVal sender As Object, ByVal args As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        ' hide progress bar
        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript("SiteManager.HideProgressBar();"))
        Dim id As String = switcher.CallbackArguments("siteID")
        Dim existingSite As ISite = Nothing
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            existingSite = SiteConfiguration.FindExistingSiteByID(id)
        End Using

        If Not (existingSite Is Nothing) Then
            Dim host As String = existingSite.Host
            Dim port As Integer = existingSite.Port
            Dim name As String = existingSite.Name
            Dim httpScheme As String = existingSite.HttpScheme

            Dim physicalPath As String = String.Empty
            Dim status As String = String.Empty
            Dim isThisComputer As Boolean = Not String.Compare(host, System.Environment.MachineName, True) = 0
            Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                impersonation.Impersonate()
                If ValidateSiteBeforeEditing(id, status, physicalPath) Then
                    Dim websiteValidator As IWebSiteValidator = ApplicationBuilderFactory.GetWebSiteValidator()
                    Dim siteAspxFileName As String = String.Empty
                    Dim isEditableADFVersion As Boolean = IsEditableVersionOfADF(physicalPath, siteAspxFileName)
                    ' Falls back to default.aspx when the page name could not be read, so the
                    ' modification check and language lookup still have a file to use.
                    If String.IsNullOrEmpty(siteAspxFileName) Then
                        siteAspxFileName = "default.aspx"
                    End If
                    Dim fullPageLocation As String = String.Format("{0}\{1}", physicalPath, siteAspxFileName)
                    If Not isEditableADFVersion Then
                        Dim language As String = Utility.GetLanguageUsedInWebApplication(physicalPath, siteAspxFileName)
                        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.ShowIncompatibleVersionDialog('{0}', '{1}');", id, language)))
                    Else
                        ' An externally modified site gets a warning before editing; an unmodified
                        ' one proceeds directly to the edit.
                        If websiteValidator.HasSiteBeenModifiedExternally(fullPageLocation, String.Empty, physicalPath) Then
                            switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.WarnUserAboutEdit('{0}');", id)))
                        Else
                            switcher.CallbackResults.Add(CallbackResult.CreateJavaScript("SiteManager.EditModifiedWebSiteOnSuccess();"))
                        End If
                    End If
                Else
                    ' Unlike ValidateSiteBeforeSecuring, a site that fails validation here gets an
                    ' error message.
                    switcher.CallbackResults.Add(DisplayOperationFailure(status, id))
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the application at the path loads and its ADF version is not exactly
    ''' "9.2". Any exception gives False; exceptions other than IncompatibleADFVersionException are
    ''' also written to the console and the Windows Event Log. aspxFileName is set as soon as the
    ''' page has loaded, so callers get it even when the version is not editable.
    ''' </summary>
    Private Shared Function IsEditableVersionOfADF(ByVal websitePhysicalPath As String, ByRef aspxFileName As String) As Boolean
        aspxFileName = String.Empty
        Try
            Dim webApp As New ADFWebApplication(websitePhysicalPath)
            webApp.LoadWebPageFromPhysicalPath()
            aspxFileName = webApp.AspxFileName
            ' Exact equality here, unlike the "9.2" substring test used for migration.
            If webApp.ADFVersion = "9.2" Then
                Return False
            End If
        Catch ex As IncompatibleADFVersionException
            Return False
        Catch ex As Exception
            Console.WriteLine(ex.Message + ControlChars.CrLf + ex.StackTrace)
            ' Writes to the Windows Event Log under the source name "ArcGIS Server Manager".
            EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + ControlChars.CrLf + ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Callback handler for Upgrade Site
    ''' </summary>
    Protected Sub UpgradeSite(ByVal sender As Object, ByVal args As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        Dim id As String = switcher.CallbackArguments("siteID")

        Dim templateLanguage As String = switcher.CallbackArguments("templateLanguage")
        Dim templatePath As String = String.Empty
        ' Convert.ToBoolean accepts "true" or "false" in any casing, returns False for a null
        ' string and throws FormatException for other text.
        Dim isApplyingSecurity As Boolean = Convert.ToBoolean(switcher.CallbackArguments("isApplyingSecurity"))

        Dim existingSite As ISite = Nothing
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            existingSite = SiteConfiguration.FindExistingSiteByID(id)

            ' The template directory is resolved while the current request context is still
            ' available, under the default impersonation.
            templatePath = GetPhysicalDirectoryForTemplate(templateLanguage)
        End Using

        If Not (existingSite Is Nothing) Then

            Dim errorMessage As String = String.Empty
            Dim isThisComputer As Boolean = Not String.Compare(existingSite.Host, System.Environment.MachineName, True) = 0
            Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                impersonation.Impersonate()
                Dim serverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
                ' As in MigrateAllSites, a non-empty errorMessage marks the lookup as failed, and
                ' the error goes straight to SiteManager.UpgradeOnError.
                Dim physicalPath As String = serverManager.GetPhysicalPathForSite(existingSite, True, errorMessage)
                If Not String.IsNullOrEmpty(errorMessage) Then
                    switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.UpgradeOnError('{0}');", Utility.MakeStringJavascriptSafe(errorMessage))))
                Else
                    Try
                        errorMessage = String.Empty

                        ApplicationMigration.UpgradeApplication(existingSite, physicalPath, templatePath, errorMessage)
                        ' An error reported through the ByRef message is turned into an exception,
                        ' so it reaches the general Catch below and is reported like any other
                        ' failure.
                        If Not String.IsNullOrEmpty(errorMessage) Then Throw New Exception(errorMessage)

                        If isApplyingSecurity Then
                            Dim editPermissionsVisible As Boolean = AGSInstanceUtil.IsSecurityEnabled(existingSite)
                            switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager._onUpgradeClearDialog();showPermissionsModalDialog('{0}', '{1}', 'false', '{2}');", existingSite.Name, id, If(editPermissionsVisible, 1, 0))))
                        Else
                            switcher.CallbackResults.Add(CallbackResult.CreateJavaScript("SiteManager.UpgradeOnSuccess('{0}');"))
                        End If
                    Catch ex As UnauthorizedAccessException
                        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.UpgradeOnError('{0}');", Resources.ManagerResources.InsufficientPrivilegesToMigrate)))
                    Catch ex As Exception
                        Dim errorStr As String = Utility.MakeStringJavascriptSafe(ex.Message)
                        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("SiteManager.UpgradeOnError('{0}');", errorStr)))
                    End Try
                End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Deletes a site from the web server, then its configuration entry, then its preview image,
    ''' stopping at the first failure and reporting it. On success the list is re-rendered at the
    ''' page number the client sent, which defaults to 0 when that argument is empty.
    ''' </summary>
    Protected Sub DeleteSite(ByVal sender As Object, ByVal args As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        ' hide progress bar
        switcher.CallbackResults.Add(CallbackResult.CreateJavaScript("SiteManager.HideProgressBar();"))
        Dim id As String = switcher.CallbackArguments("siteID")
        Dim existingSite As ISite = Nothing
        Using impersonation As New WindowsVistaImpersonation()
            impersonation.Impersonate()
            existingSite = SiteConfiguration.FindExistingSiteByID(id)
        End Using

        Dim pageNumberAsString As String = switcher.CallbackArguments("pageNumber")
        Dim pageNumber As Integer = If(String.IsNullOrEmpty(pageNumberAsString), 0, Convert.ToInt32(pageNumberAsString))
        If Not (existingSite Is Nothing) Then
            Dim isThisComputer As Boolean = Not String.Compare(existingSite.Host, System.Environment.MachineName, True) = 0

            Dim serverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
            Dim successfullyDeleted As Boolean = False
            Dim status As String = Nothing
            Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                impersonation.Impersonate()
                ' On failure the server manager's status text is what the client sees.
                successfullyDeleted = serverManager.DeleteSite(existingSite, status)
            End Using

            If successfullyDeleted Then
                ' update configuration file
                status = String.Empty
                Using impersonation As New WindowsVistaImpersonation()
                    impersonation.Impersonate()

                    Try
                        SiteConfiguration.DeleteSite(id)
                    Catch ex As System.Security.SecurityException
                        status = String.Format(Resources.ManagerResources.NoAccessToConfigurationFile, "Sites.xml")
                    Catch ex As Exception
                        status = ex.Message
                    End Try

                    ' The preview image is removed only after the configuration entry is gone.
                    If String.IsNullOrEmpty(status) Then
                        Try
                            PreviewImageHelper.DeletePreviewImageForDeletedSite(existingSite)
                        Catch ex As System.Security.SecurityException
                            status = Resources.ManagerResources.InsufficientPrivilegeToGeneratePreviewImages
                        Catch ex As Exception
                            status = ex.Message
                        End Try
                    End If

                    If String.IsNullOrEmpty(status) Then
                        switcher.CallbackResults.CopyFrom(RefreshSitesList(pageNumber))
                    Else
                        switcher.CallbackResults.Add(DisplayOperationFailure(status, id))
                    End If
                End Using
            Else
                switcher.CallbackResults.Add(DisplayOperationFailure(status, id))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handler for click on Restart command.
    ''' </summary>
    Protected Sub RestartSite(ByVal sender As Object, ByVal args As EventArgs)
        Dim switcher As CallbackButton = TryCast(sender, CallbackButton)
        Dim id As String = switcher.CallbackArguments("siteID")

        Dim existingSite As ISite = Nothing
        Try
            Using impersonation As New WindowsVistaImpersonation()
                impersonation.Impersonate()
                existingSite = SiteConfiguration.FindExistingSiteByID(id)
            End Using
            If Not (existingSite Is Nothing) Then
                Dim isThisComputer As Boolean = Not String.Compare(existingSite.Host, System.Environment.MachineName, True) = 0

                Dim serverManager As IWebServerManager = ApplicationBuilderFactory.GetWebServerManager()
                Dim successfullyRestarted As Boolean = False
                Using impersonation As New WindowsVistaImpersonation(isThisComputer)
                    impersonation.Impersonate()
                    Dim status As String = Nothing
                    ' The status text returned here is not shown; the client gets only the fixed
                    ' restart success or failure resource text.
                    successfullyRestarted = serverManager.RestartSite(existingSite, status)
                End Using

                If Not successfullyRestarted Then
                    switcher.CallbackResults.Add(DisplayOperationFailure(Resources.ManagerResources.RestartFailed, id))
                Else
                    switcher.CallbackResults.Add(DisplayOperationInfo(Resources.ManagerResources.RestartSuccess, id))
                End If
            End If
        Catch ex As Exception
            switcher.CallbackResults.Add(DisplayOperationFailure(Resources.ManagerResources.RestartFailed & ": " & ex.Message, id))
        Finally
            ' hide progress bar
            switcher.CallbackResults.Add(CallbackResult.CreateJavaScript("SiteManager.HideProgressBar();"))
        End Try
    End Sub

End Class
