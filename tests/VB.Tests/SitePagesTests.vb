Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' Sign-in, the home page, the error handling of Global.asax and the plain pages. Sign-in
''' and the error requests run in sessions of their own, so the fixture's session is untouched.
''' </summary>
<Collection("Manager site")>
Public Class SitePagesTests
    ''' <summary>
    ''' A site ID that matches nothing, so the wizard page throws on it. The two error tests use it
    ''' to reach Global.asax's handling and expect the "Unable to find siteID = NoSuchSite" message.
    ''' </summary>
    Private Const BadSite As String = "/Modules/Applications/WebApplicationWizard.aspx?siteID=NoSuchSite"
    Private ReadOnly _site As ManagerSiteFixture
    ''' <summary>
    ''' Holds the first line of users.txt split at colons: index 0 is the user name and index 1 the
    ''' password.
    ''' </summary>
    Private ReadOnly _user As String()

    Public Sub New(site As ManagerSiteFixture)
        _site = site
        ' Only the first line is read. Any extra colon-separated parts are ignored by the tests.
        _user = File.ReadAllLines(Path.Combine(site.DataFolder, "users.txt"))(0).Split(":"c)
    End Sub

    ''' <summary>One request, no redirect followed: status, Location and body.</summary>
    Private Function Send(cookies As CookieContainer, page As String, Optional fields As Dictionary(Of String, String) = Nothing, Optional ajax As Boolean = False) As (Status As HttpStatusCode, Location As String, Body As String)
        Dim request As HttpWebRequest = CType(WebRequest.Create(_site.BaseUrl & page), HttpWebRequest)
        request.CookieContainer = cookies
        ' Redirects are not followed, so tests can assert the 302 status and the Location header
        ' themselves.
        request.AllowAutoRedirect = False
        ' This header marks the request as an ASP.NET AJAX partial postback, so the server answers
        ' in its pipe-separated delta format instead of a full page.
        If ajax Then request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        ' Passing fields turns the request into a form POST; without them it stays a GET.
        If fields IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            ' Keys and values are URL-encoded one by one, so a name like Login1$UserName is sent
            ' with its dollar sign encoded.
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(String.Join("&", fields.Select(Function(f) HttpUtility.UrlEncode(f.Key) & "=" & HttpUtility.UrlEncode(f.Value))))
            Using stream As Stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        ' GetResponse throws a WebException for an error status, so callers get a tuple only for
        ' success and redirect answers.
        Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Using reader As New StreamReader(response.GetResponseStream())
                Return (response.StatusCode, response.Headers("Location"), reader.ReadToEnd())
            End Using
        End Using
    End Function

    Private Function SignIn(cookies As CookieContainer, user As String, password As String) As (Status As HttpStatusCode, Location As String, Body As String)
        ' Loads the login page first to pick up its hidden fields, then posts them back with the
        ' credentials and the button's name, as a browser click would.
        Dim fields As Dictionary(Of String, String) = ManagerSiteFixture.HiddenFields(Send(cookies, "/Login.aspx").Body)
        fields("Login1$UserName") = user
        fields("Login1$Password") = password
        fields("Login1$LoginButton") = "Log In"
        Return Send(cookies, "/Login.aspx", fields)
    End Function

    Private Function SignedIn(cookies As CookieContainer) As Boolean
        ' Signed in means the .MONOAUTH cookie is stored for the site's address. The indexer
        ' returns Nothing when no cookie has that name.
        Return cookies.GetCookies(New Uri(_site.BaseUrl))(".MONOAUTH") IsNot Nothing
    End Function

    <Fact>
    Public Sub TheRightPasswordSignsIn()
        Dim cookies As New CookieContainer()
        Dim reply = SignIn(cookies, _user(0), _user(1))

        ' A successful sign-in answers 302 to Default.aspx and leaves the auth cookie behind.
        Assert.Equal(HttpStatusCode.Found, reply.Status)
        Assert.EndsWith("/Default.aspx", reply.Location)
        Assert.True(SignedIn(cookies))

        ' a user of no domain signs in with the plain account name
        Dim usersFile As String = Path.Combine(_site.DataFolder, "users.txt")
        Dim users As String = File.ReadAllText(usersFile)
        Try
            ' Appends a second user with no domain part. The Finally writes the saved text back
            ' even if an assertion fails, so other tests see the original users.
            File.WriteAllText(usersFile, users.TrimEnd() & vbLf & "plain:Secret2" & vbLf)
            cookies = New CookieContainer()
            SignIn(cookies, "plain", "Secret2")
            Assert.True(SignedIn(cookies))
        Finally
            File.WriteAllText(usersFile, users)
        End Try
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefused()
        Dim cookies As New CookieContainer()
        Dim reply = SignIn(cookies, _user(0), _user(1) & "x")

        ' A refused sign-in re-renders the login page with 200 and sets no auth cookie.
        Assert.Equal(HttpStatusCode.OK, reply.Status)
        Assert.Contains("Your login attempt was not successful. Please try again.", reply.Body)
        Assert.False(SignedIn(cookies))
    End Sub

    <Fact>
    Public Sub AnEmptyUserNameIsRefused()
        Dim cookies As New CookieContainer()
        Dim reply = SignIn(cookies, "", _user(1))

        Assert.Equal(HttpStatusCode.OK, reply.Status)
        Assert.Contains("User name is required.", reply.Body)
        Assert.False(SignedIn(cookies))
    End Sub

    <Fact>
    Public Sub TheDefaultUserNameIsFilledIn()
        ' Reads the expected name from the DefaultUserName appSetting in the site's web.config, so
        ' the test follows whatever value is configured.
        Dim setting As String = Regex.Match(File.ReadAllText(Path.Combine(_site.Root, "003_ASP", "src", "web.config")), "key=""DefaultUserName"" value=""([^""]+)""").Groups(1).Value

        ' The lookahead finds the input named Login1$UserName wherever its name attribute sits in
        ' the tag, then requires its value attribute to equal the setting. Regex.Escape keeps any
        ' special characters literal.
        Assert.Matches("<input(?=[^>]*name=""Login1\$UserName"")[^>]*value=""" & Regex.Escape(setting) & """", Send(New CookieContainer(), "/Login.aspx").Body)
    End Sub

    <Fact>
    Public Sub TheHomePageShowsTheMenuHelpTopicsAndServerStatus()
        Dim page As String = _site.Fetch("/Default.aspx")

        Assert.Contains(">Web Applications</td>", page)
        Assert.Contains(">Manage Web Applications</td>", page)
        Assert.Contains(">New Web Application</td>", page)
        Assert.Contains(">Settings</td>", page)
        ' This script call sits inside an HTML-encoded attribute, so the page is decoded before
        ' searching.
        Assert.Contains("_showHelpTopic('manage_web_applications.htm')", HttpUtility.HtmlDecode(page))
        Assert.Contains(">Help contents</a>", page)
        Assert.Contains("SetSOMServerStatus('Online')", page)
    End Sub

    <Fact>
    Public Sub ManagerHomeRedirectsToManageWebApplications()
        ' Uses the fixture's signed-in session; the 302 is checked rather than followed.
        Dim reply = Send(_site.Cookies, "/ManagerHome.aspx")

        Assert.Equal(HttpStatusCode.Found, reply.Status)
        Assert.EndsWith("/Modules/Applications/ManageWebApplications.aspx", reply.Location)
    End Sub

    <Fact>
    Public Sub AnUnhandledErrorReachesTheErrorPage()
        Dim cookies As New CookieContainer()
        SignIn(cookies, _user(0), _user(1))
        Dim page As String = Send(cookies, BadSite).Body

        Assert.Contains("Unable to find siteID = NoSuchSite in Sites.xml", page)
        Assert.Contains("Check the application event log on the server for more information.", page)
    End Sub

    <Fact>
    Public Sub APartialPostbackGetsTheAjaxErrorAnswer()
        Dim cookies As New CookieContainer()
        SignIn(cookies, _user(0), _user(1))
        ' Imitates the wizard's Next button in an async postback: a POST naming btnNext as the
        ' event target, sent with the AJAX header.
        Dim reply As String = Send(cookies, BadSite, New Dictionary(Of String, String) From {{"__EVENTTARGET", "btnNext"}}, True).Body

        ' The delta reply is made of length|type|id|content segments. The anchor checks that the
        ' first segment is a dataItemJson for btnNext carrying script for
        ' ClientSideMessageDisplay; the last assertion checks that btnNext is listed as an async
        ' postback control.
        Assert.Matches("^\d+\|dataItemJson\|btnNext\|var f = window.ClientSideMessageDisplay", reply)
        Assert.Contains("f('Unable to find siteID = NoSuchSite in Sites.xml',", reply)
        Assert.EndsWith("|asyncPostBackControlIDs||btnNext|", reply)
    End Sub

    <Theory>
    <InlineData("/InsufficientLicenseLevel.aspx?message=Level%20too%20low", "Level too low")>
    <InlineData("/InsufficientPrivileges.aspx", "You do not have the privileges needed to perform this operation.")>
    <InlineData("/NotAuthorized.aspx", "You are not authorized to view this page.")>
    <InlineData("/DebugConsole.aspx?msg=It's%20here", "WriteInitialMessage('It\'s here');")>
    <InlineData("/Modules/Applications/Wizard/blank.aspx", "Loading...")>
    Public Sub ThePlainPagesRender(page As String, shown As String)
        ' Fetches in the fixture's signed-in session. In the DebugConsole case, the apostrophe
        ' from the query is expected backslash-escaped inside the script string.
        Assert.Contains(shown, _site.Fetch(page))
    End Sub
End Class
