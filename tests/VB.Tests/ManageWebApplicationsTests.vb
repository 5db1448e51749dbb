Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' The started site (SITE_URL, default http://127.0.0.1:8080; started with start.sh when nothing
''' answers there, and stopped again afterwards), signed in as the user of App_Data/users.txt.
''' Twelve web applications are laid out the way the wizard leaves them (template copied, virtual
''' directory in Metabase.xml, entry in Sites.xml); every data file is put back at the end.
''' </summary>
Public Class ManagerSiteFixture
    Implements IDisposable

    ''' <summary>
    ''' The address comes from SITE_URL when that is set; otherwise the fixed default is used.
    ''' </summary>
    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public ReadOnly Root As String
    Public ReadOnly DataFolder As String
    Public ReadOnly AppsFolder As String
    ''' <summary>
    ''' One cookie jar for every request, so the session set by SignIn carries over to all later
    ''' fetches and callbacks.
    ''' </summary>
    Public ReadOnly Cookies As New CookieContainer()
    ''' <summary>
    ''' The original text of each data file that the fixture or the tests change, keyed by file name
    ''' and written back by Dispose.
    ''' </summary>
    Private ReadOnly _saved As New Dictionary(Of String, String)
    ''' <summary>
    ''' True only when this fixture ran start.sh, so Dispose stops only a site it started itself.
    ''' </summary>
    Private ReadOnly _started As Boolean

    Public Sub New()
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' The repository root is found by walking up from the test binaries to the first folder
        ' that holds start.sh.
        While Not File.Exists(Path.Combine(folder.FullName, "start.sh"))
            folder = folder.Parent
        End While
        Root = folder.FullName
        DataFolder = Path.Combine(Root, "003_ASP", "src", "App_Data")
        AppsFolder = Path.Combine(Root, "003_ASP", "WebApps")

        ' A site that already answers is used as it is; otherwise start.sh is given up to 900
        ' seconds.
        If Not Answers() Then
            Run("start.sh", 900)
            _started = True
        End If

        ' The six data files are saved before anything is written, so Dispose can restore them
        ' after the edits below and those of the tests.
        For Each name As String In {"Sites.xml", "Metabase.xml", "ApplicationBuilder.xml", "Templates.xml", "SiteBuilder.xml", "ServerConnectionInfo.xml"}
            _saved(name) = File.ReadAllText(Path.Combine(DataFolder, name))
        Next
        Dim sites As New StringBuilder()
        Dim directories As New StringBuilder()
        ' Twelve applications, App01 to App12 ({0:00} turns 3 into "03"), are more than one
        ' listing page of ten; each test works on its own one, so the shared site suits any test
        ' order.
        For i As Integer = 1 To 12
            Dim name As String = String.Format("App{0:00}", i)
            Dim folderOfApp As String = Path.Combine(AppsFolder, name)
            Directory.CreateDirectory(folderOfApp)
            For Each templateFile As String In Directory.GetFiles(Path.Combine(DataFolder, "Templates", "CSharp"))
                ' Every file of the CSharp template is copied in, overwriting leftovers from an
                ' earlier run.
                File.Copy(templateFile, Path.Combine(folderOfApp, Path.GetFileName(templateFile)), True)
            Next
            directories.AppendFormat("<VirtualDirectory Name=""{0}"" Path=""{1}"" />", name, folderOfApp)
            ' Each entry gets a new GUID as its ID, which SiteID later reads back by name.
            sites.AppendFormat("<Site><ID>{0}</ID><Name>{1}</Name><Host>localhost</Host><Port>8080</Port><HttpScheme>http://</HttpScheme><Path>{1}</Path><PhysicalPath>{2}</PhysicalPath><Author /><LastModified /><Description /><InternetHost>localhost</InternetHost><ADFVersion>9.3.0.0</ADFVersion></Site>", Guid.NewGuid(), name, folderOfApp)
        Next
        ' The saved Metabase text must end with a self-closing element, then " />", an LF and
        ' </Metabase>; that ending becomes ">" plus the twelve virtual directories and
        ' </Site></Metabase>, placing them inside that last Site, while any other ending leaves
        ' Replace with nothing to change.
        File.WriteAllText(Path.Combine(DataFolder, "Metabase.xml"), _saved("Metabase.xml").Replace(" />" & vbLf & "</Metabase>", ">" & directories.ToString() & "</Site></Metabase>"))
        ' Sites.xml is replaced outright, so it lists only the twelve applications.
        File.WriteAllText(Path.Combine(DataFolder, "Sites.xml"), "<?xml version=""1.0"" encoding=""utf-8""?><Sites>" & sites.ToString() & "</Sites>")

        ' Sign-in comes last, once the site answers and its data is laid out.
        SignIn()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each entry As KeyValuePair(Of String, String) In _saved
            File.WriteAllText(Path.Combine(DataFolder, entry.Key), entry.Value)
        Next
        ' Every folder under WebApps is deleted, including those the tests make by copying,
        ' renaming or running the wizard.
        For Each folderOfApp As String In Directory.GetDirectories(AppsFolder)
            Directory.Delete(folderOfApp, True)
        Next
        If _started Then Run("start.sh stop", 120)
    End Sub

    Private Function Answers() As Boolean
        Try
            ' Any HTTP answer counts as a running site: a WebException that carries a response,
            ' such as an error status, still gives True; only a failure to connect gives False.
            Fetch("/Login.aspx")
            Return True
        Catch ex As WebException
            Return ex.Response IsNot Nothing
        End Try
    End Function

    Private Sub Run(arguments As String, seconds As Integer)
        ' The first word is the script, made absolute under Root, and the rest stays as arguments:
        ' "start.sh stop" runs bash with Root/start.sh followed by " stop".
        Dim info As New ProcessStartInfo("bash", Path.Combine(Root, arguments.Split(" "c)(0)) & arguments.Substring(arguments.Split(" "c)(0).Length))
        info.UseShellExecute = False
        info.WorkingDirectory = Root
        Using p As Process = Process.Start(info)
            ' A script that outlasts its limit is killed and reported as a timeout.
            If Not p.WaitForExit(seconds * 1000) Then
                p.Kill()
                Throw New TimeoutException(arguments & " did not finish in " & seconds & " s")
            End If
        End Using
    End Sub

    Private Sub SignIn()
        Dim user As String() = File.ReadAllLines(Path.Combine(DataFolder, "users.txt"))(0).Split(":"c)
        ' The login page's hidden fields are posted back with the name, password and button
        ' fields, as the form submits them, and the session cookie lands in Cookies.
        Dim fields As Dictionary(Of String, String) = HiddenFields(Fetch("/Login.aspx"))
        fields("Login1$UserName") = user(0)
        fields("Login1$Password") = user(1)
        fields("Login1$LoginButton") = "Log In"
        Post("/Login.aspx", fields)
    End Sub

    Public Function Fetch(path As String) As String
        Return Send(path, Nothing)
    End Function

    Public Function Post(path As String, fields As Dictionary(Of String, String)) As String
        Dim body As New StringBuilder()
        For Each field As KeyValuePair(Of String, String) In fields
            ' Fields are joined as URL-encoded name=value pairs separated by &.
            If body.Length > 0 Then body.Append("&")
            body.Append(HttpUtility.UrlEncode(field.Key)).Append("=").Append(HttpUtility.UrlEncode(field.Value))
        Next
        Return Send(path, body.ToString())
    End Function

    ''' <summary>A GET (no body) or a POST of the body, a form unless another content type is named.</summary>
    Public Function Send(path As String, body As String, Optional contentType As String = "application/x-www-form-urlencoded") As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(BaseUrl & path), HttpWebRequest)
        request.CookieContainer = Cookies
        ' Both timeouts are three minutes, given in milliseconds.
        request.Timeout = 180000
        request.ReadWriteTimeout = 180000
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = contentType
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            Using stream As Stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        ' GetResponse throws a WebException on an error status, so a failed request surfaces as an
        ' exception, and Answers depends on that.
        Using response As WebResponse = request.GetResponse()
            Using reader As New StreamReader(response.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    Public Shared Function HiddenFields(html As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' Only hidden inputs whose name starts with two underscores and whose attributes come in
        ' the order type, name, id, value are taken; values are HTML-decoded, so &amp; comes back
        ' as &.
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""(__\w+)"" id=""\w*"" value=""([^""]*)""")
            fields(m.Groups(1).Value) = HttpUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return fields
    End Function

    ''' <summary>
    ''' What a CallbackButton's click sends: the page's form with __CALLBACKID (the button) and
    ''' __CALLBACKPARAM (the string its CallbackArgumentsJavaScript builds). Returns the reply with
    ''' JavaScript escapes undone.
    ''' </summary>
    Public Function Callback(page As String, button As String, argument As String) As String
        ' The page is fetched afresh for each call, so the callback carries that page's current
        ' hidden fields.
        Return Callback(page, HiddenFields(Fetch(page)), button, argument)
    End Function

    ''' <summary>The same with the form of the page loaded before.</summary>
    Public Function Callback(page As String, fields As Dictionary(Of String, String), button As String, argument As String) As String
        ' The fields are copied, so the caller's dictionary gets no callback entries.
        Dim posted As New Dictionary(Of String, String)(fields)
        posted("__CALLBACKID") = button
        posted("__CALLBACKPARAM") = argument
        ' Regex.Unescape turns escapes such as \' back into plain characters, so assertions can
        ' quote the reply's JavaScript as written.
        Return Regex.Unescape(Post(page, posted))
    End Function

    Public Function SiteID(name As String) As String
        ' The name goes into the pattern unescaped and must directly follow its ID; a name with no
        ' entry gives Nothing.
        Dim m As Match = Regex.Match(File.ReadAllText(Path.Combine(DataFolder, "Sites.xml")), "<ID>([^<]*)</ID>\s*<Name>" & name & "</Name>")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Public Function HasVirtualDirectory(name As String) As Boolean
        ' A plain substring test: any element in Metabase.xml with that Name attribute counts.
        Return File.ReadAllText(Path.Combine(DataFolder, "Metabase.xml")).Contains("Name=""" & name & """")
    End Function
End Class

''' <summary>
''' Every class marked Collection("Manager site") shares one fixture, built before the first of them
''' and disposed after the last, and xunit runs the tests of one collection one at a time.
''' </summary>
<CollectionDefinition("Manager site")>
Public Class ManagerSiteCollection
    Implements ICollectionFixture(Of ManagerSiteFixture)
End Class

''' <summary>
''' The jobs of Modules/Applications/ManageWebApplications.aspx and Settings.aspx, each sent the
''' way the page sends it.
''' </summary>
<Collection("Manager site")>
Public Class ManageWebApplicationsTests
    Private Const Page As String = "/Modules/Applications/ManageWebApplications.aspx"
    Private ReadOnly _site As ManagerSiteFixture

    Public Sub New(site As ManagerSiteFixture)
        _site = site
    End Sub

    <Fact>
    Public Sub TheListShowsTenApplicationsAPage()
        ' Page numbers count from zero: 0 is the first page of ten, 1 the second.
        Dim firstPage As String = _site.Callback(Page, "btnSwitchPageNumber", "pagenumber=0")
        Dim secondPage As String = _site.Callback(Page, "btnSwitchPageNumber", "pagenumber=1")

        ' Totals are matched as \d+ because other tests add and delete applications on the shared
        ' site.
        Assert.Matches("1 - 10 of \d+", firstPage)
        Assert.Contains("SiteManager.GoToPage(1)", firstPage)
        ' With at least eleven applications, the second page starts at the eleventh.
        Assert.Matches("11 - \d+ of \d+", secondPage)
        Assert.Contains("App01", firstPage)
        Assert.DoesNotContain("App01", secondPage)
    End Sub

    <Fact>
    Public Sub DeletingAnApplicationRemovesItsFolderVirtualDirectoryAndEntry()
        ' The callback also receives the page number, so the reply can redraw that page of the
        ' list.
        Dim reply As String = _site.Callback(Page, "btnDeleteSite", "siteID=" & _site.SiteID("App02") & "&pageNumber=0")

        Assert.Contains("SitesListingPanel", reply)
        ' The reply is the redrawn list, which must no longer have App02 as a label.
        Assert.DoesNotContain(">App02<", reply)
        Assert.Null(_site.SiteID("App02"))
        Assert.False(_site.HasVirtualDirectory("App02"))
        Assert.False(Directory.Exists(Path.Combine(_site.AppsFolder, "App02")))
    End Sub

    <Fact>
    Public Sub RenamingAnApplicationMovesItsFolderAndEntry()
        Dim id As String = _site.SiteID("App03")
        ' The reply calls the page's script to update the row, and the same ID must then stand
        ' under the new name.
        Dim reply As String = _site.Callback(Page, "btnRenameSite", "siteID=" & id & "&newname=Streets")

        Assert.Contains("SiteManager.UpdateSiteDetails('" & id & "','Streets'", reply)
        Assert.Equal(id, _site.SiteID("Streets"))
        Assert.True(_site.HasVirtualDirectory("Streets"))
        Assert.False(_site.HasVirtualDirectory("App03"))
        Assert.True(File.Exists(Path.Combine(_site.AppsFolder, "Streets", "web.config")))
        Assert.False(Directory.Exists(Path.Combine(_site.AppsFolder, "App03")))
    End Sub

    <Fact>
    Public Sub CopyingAnApplicationMakesANewOne()
        ' Copy makes a new application from App04 under the new name and leaves the source in
        ' place.
        Dim reply As String = _site.Callback(Page, "btnCopySite", "siteID=" & _site.SiteID("App04") & "&pageNumber=0&newname=Rivers")

        Assert.Contains("SiteManager.CopyWebApplication_OnSuccess(", reply)
        Assert.NotNull(_site.SiteID("Rivers"))
        Assert.NotNull(_site.SiteID("App04"))
        Assert.True(_site.HasVirtualDirectory("Rivers"))
        Assert.True(File.Exists(Path.Combine(_site.AppsFolder, "Rivers", "web.config")))
    End Sub

    <Fact>
    Public Sub ATakenOrInvalidNewNameGivesItsMessage()
        ' App06 already exists, so copying or renaming to it must fail; a*b is expected to be
        ' refused as a name.
        Dim copyReply As String = _site.Callback(Page, "btnCopySite", "siteID=" & _site.SiteID("App05") & "&pageNumber=0&newname=App06")
        Dim renameReply As String = _site.Callback(Page, "btnRenameSite", "siteID=" & _site.SiteID("App05") & "&newname=App06")
        Dim invalidReply As String = _site.Callback(Page, "btnRenameSite", "siteID=" & _site.SiteID("App05") & "&newname=a*b")
        Dim emptyReply As String = _site.Callback(Page, "btnCopySite", "siteID=" & _site.SiteID("App05") & "&pageNumber=0&newname=")

        Assert.Contains("SiteManager.CopyWebApplication_OnError('A virtual directory with this name already exists.')", copyReply)
        Assert.Contains("SiteManager.ShowOperationError('" & _site.SiteID("App05") & "','A virtual directory with this name already exists.')", renameReply)
        Assert.Contains("SiteManager.ShowOperationError('" & _site.SiteID("App05") & "'", invalidReply)
        ' an empty name is left to the page's script: the callback answers nothing
        Assert.Equal("0|[]", emptyReply)
        ' None of the refused operations may remove either application.
        Assert.NotNull(_site.SiteID("App05"))
        Assert.NotNull(_site.SiteID("App06"))
    End Sub

    <Fact>
    Public Sub RestartingAnApplicationSaysSo()
        Dim id As String = _site.SiteID("App07")
        ' Restart changes nothing on disk, so only the reply's message is checked.
        Dim reply As String = _site.Callback(Page, "btnRestartSite", "siteID=" & id & "&pageNumber=0")

        Assert.Contains("SiteManager.ShowOperationInfo('" & id & "','The web application has been restarted.')", reply)
    End Sub

    <Fact>
    Public Sub TheChecksBeforeEditingAndSecuringPassForAnIntactApplication()
        Dim id As String = _site.SiteID("App08")
        ' Both checks pass for an application left as the fixture laid it out; the securing
        ' check's reply opens the permissions dialog with the name and the ID.
        Dim editReply As String = _site.Callback(Page, "btnValidateSiteBeforeEdit", "siteID=" & id)
        Dim secureReply As String = _site.Callback(Page, "btnValidateSiteBeforeSecuring", "siteID=" & id)

        Assert.Contains("SiteManager.EditModifiedWebSiteOnSuccess();", editReply)
        Assert.Contains("showPermissionsModalDialog('App08', '" & id & "'", secureReply)
    End Sub

    <Fact>
    Public Sub TheCheckBeforeEditingNamesAMissingFolder()
        Dim id As String = _site.SiteID("App09")
        ' The folder is removed directly on disk, so only the edit check can notice that it is
        ' missing.
        Directory.Delete(Path.Combine(_site.AppsFolder, "App09"), True)

        Dim reply As String = _site.Callback(Page, "btnValidateSiteBeforeEdit", "siteID=" & id)

        Assert.Contains("SiteManager.ShowOperationError('" & id & "'", reply)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndShownAgain()
        Const settingsPage As String = "/Modules/Applications/Settings.aspx"
        Dim fields As Dictionary(Of String, String) = ManagerSiteFixture.HiddenFields(_site.Fetch(settingsPage))
        fields("txtHostName") = "MapHost"
        fields("txtPortNum") = "8085"
        ' Host, port, scheme, internet host and template are posted with the page's hidden fields;
        ' btnOkActual names the submit button, so the page runs its save.
        fields("httpScheme") = "https://"
        fields("txtInternetHostName") = "maps.example.com"
        fields("lstAvailableTemplates") = "MapViewer (VB)"
        fields("btnOkActual") = ""
        _site.Post(settingsPage, fields)

        Dim shown As String = _site.Fetch(settingsPage)
        ' The host name is shown back lower-cased, so MapHost returns as maphost.
        Assert.Contains("value=""maphost"" name=""txtHostName""", shown)
        Assert.Contains("value=""8085"" name=""txtPortNum""", shown)
        Assert.Contains("value=""maps.example.com"" name=""txtInternetHostName""", shown)
        ' Drop-down values come back as the selected option on the reloaded page.
        Assert.Contains("<option selected=""selected"" value=""https://""", shown)
        Assert.Contains("<option selected=""selected"" value=""MapViewer (VB)""", shown)
    End Sub
End Class
