' Runs the wizard step where the user picks a site theme, sets the page and browser title, and
' edits the links shown in the web application's links menu. LoadFromModel fills the theme banner
' list and restores any chosen theme. The shared WebMethods, called from browser script, write
' their changes straight into WizardState.Current.ApplicationModel. Every link edit goes through
' MenuItemLinks, so the grid built in CreateChildControls and the WebMethods work on the same item
' collection held by the model.
Imports System.IO

Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports AjaxControlToolkit

Imports ESRI.ArcGIS.ADF.Web
Imports ESRI.ArcGIS.ADF.Web.DataSources
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls
Imports System.Web.Services

Partial Public Class Modules_Applications_Wizard_SelectPagePropertiesStep
    Inherits ApplicationBuilderWizardStepBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Creates the links menu on the model the first time it is read, so each caller gets the same
    ''' non-null collection and edits made by the WebMethods stay on the model.
    ''' </summary>
    Private Shared ReadOnly Property MenuItemLinks() As MenuItemCollection
        Get
            If (WizardState.Current.ApplicationModel.WebPage.WebMapAppLinksMenu Is Nothing) Then
                WizardState.Current.ApplicationModel.WebPage.WebMapAppLinksMenu = New Menu
            End If
            Return WizardState.Current.ApplicationModel.WebPage.WebMapAppLinksMenu.Items
        End Get
    End Property

    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()

        Dim linkGrid As New MenuLinksGrid
        linkGrid.ID = "MenuLinksGrid"
        menuGridPlaceHolder.Controls.Add(linkGrid)
        ' The grid is handed the model's own collection, so it shows the links as the WebMethods
        ' have changed them.
        linkGrid.MenuItems = MenuItemLinks
    End Sub

    'Reference: DataList.ItemDataBound Event
    ' http://msdn.microsoft.com/en-us/library/system.web.ui.webcontrols.datalist.itemdatabound.aspx
    Protected Sub imageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs)

        Dim model As ADFWebApplication = WizardState.Current.ApplicationModel
        Dim websitePhysicalPath As String = model.WebsitePhysicalPath

        Dim themesRootDirPhysicalPath As String = String.Format("{0}\App_Themes", websitePhysicalPath)

        '
        ' For each theme found in Themes directory, show the theme title banner
        ' in the DataList and use that as a way for user to choose a theme. This
        ' will work for both default ADF themes and any custom themes user might have 
        ' added in the App_Themes folder.
        '
        Dim img As System.Web.UI.WebControls.Image =
             TryCast(e.Item.FindControl("imgItem"), System.Web.UI.WebControls.Image)

        ' Items whose template has no imgItem control are left untouched.
        If (img Is Nothing) Then
            Return
        End If

        ' Each data item is a theme folder name, because LoadFromModel binds this list to
        ' model.Themes.
        Dim themeName As String = TryCast(e.Item.DataItem, String)

        Dim imgPath As String = String.Format("{0}\{1}{2}", themesRootDirPhysicalPath, _
                                              themeName, "\images\TitleBanner.jpg")

        ' A theme folder without a TitleBanner.jpg keeps its image unset and gets no click
        ' handler.
        If IO.File.Exists(imgPath) = False Then
            Return
        End If

        Dim mime As MimeData = New MimeData(imgPath)
        Dim g As Guid = Guid.NewGuid()
        Dim virtualPath As String = g.ToString()

        ' The banner is stored through MimeData under a fresh GUID key, and the image points at
        ' the URL built from that key, so each binding adds a new entry.
        mime.StoreMimeInSession(virtualPath)

        Dim mimeUrl As String = MimeData.GetMimeUrl(virtualPath, 1, False, True)

        img.ImageUrl = mimeUrl

        img.Attributes("style") = "cursor:pointer"

        ' Clicking the banner passes the theme folder name to the client function SetWebSiteTheme.
        img.Attributes("onclick") = String.Format("SetWebSiteTheme('{0}', this);", themeName)

    End Sub 'imageList_ItemDataBound

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        'dont recreate the view if we are in a callback
        If (Me.IsCallback) OrElse (Me.ScriptManager1.IsInAsyncPostBack) Then
            Exit Sub
        End If

        ' Reached only on full renders. It wires the finish and cancel buttons to the base class
        ' scripts and sends title edits to the client SetPageTitle.
        btnFinish.Attributes("onclick") = Me.FinishButtonJavascript
        btnCancel.Attributes("onclick") = Me.CancelButtonJavascript
        txtTitle.Attributes("onchange") = "SetPageTitle(this);"
    End Sub

    Private Sub ShowChosenTheme()

        'If there is a chosen theme, then show it when the page loads.
        Dim websitePhysicalPath As String = WizardState.Current.ApplicationModel.WebsitePhysicalPath
        ' The relative path below is appended without a separator, so one is added here. For
        ' example, C:\site becomes C:\site\ and the banner path becomes
        ' C:\site\App_Themes\Blue\images\TitleBanner.jpg.
        If websitePhysicalPath.EndsWith("\") = False Then
            websitePhysicalPath = String.Format("{0}\", websitePhysicalPath)
        End If

        Dim themeName As String = WizardState.Current.ApplicationModel.ChosenThemeName
        If (String.IsNullOrEmpty(themeName) = False) Then
            ' SetWebApplicationTheme stores the name as sent, so it is checked here before it is
            ' used to build a file path.
            If (IsThemeFolderName(themeName) = False) Then
                Return
            End If

            Dim imgPath As String = websitePhysicalPath & String.Format("App_Themes\{0}\images\TitleBanner.jpg", themeName)

            If (IO.File.Exists(imgPath) = False) Then
                Return
            End If

            Dim mime As MimeData = New MimeData(imgPath)
            Dim g As Guid = Guid.NewGuid()
            Dim virtualPath As String = g.ToString()

            mime.StoreMimeInSession(virtualPath)

            Dim mimeUrl As String = MimeData.GetMimeUrl(virtualPath, 1, False, True)
            Dim scriptToExecute As String = String.Format("SetThemeBackgroundImage('{0}');", mimeUrl)
            ' The startup script sets the saved theme's banner as a background once the page loads
            ' on the client. The fixed key setbk allows one such script per page.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "setbk", scriptToExecute, True)

        End If
    End Sub

    'A theme is a single folder directly below App_Themes.
    Private Shared Function IsThemeFolderName(ByVal themeName As String) As Boolean
        ' GetInvalidFileNameChars includes the directory separators, so a name like a\b is
        ' rejected. Refusing . and .. keeps the path inside a single folder under App_Themes.
        If (themeName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0) Then
            Return False
        End If
        Return (themeName <> ".") AndAlso (themeName <> "..")
    End Function

    Public Overrides ReadOnly Property WizardStepID() As String
        Get
            Return "SelectPagePropertiesStep"
        End Get
    End Property

    Public Overrides Sub LoadFromModel(ByVal model As ADFWebApplication)
        ' Themes must be loaded before the DataList is bound to model.Themes below.
        model.LoadThemesForWebApp()
        model.LoadPageThemeForWebApp()

        ' SetWebApplicationPageTitle creates the title Label on first use, so there may be none yet.
        If (model.WebPage.PageTitle IsNot Nothing) Then
            txtTitle.Text = model.WebPage.PageTitle.Text
        End If

        Me.imageList.DataSource = model.Themes
        Me.imageList.DataBind()

        ShowChosenTheme()

        'hide the themes UI if there are no themes found
        If model.Themes.Count = 0 Then
            ' With no themes the bound list is empty, so the client hides the whole banner row by
            ' its element id.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "HideThemesSection", _
                                                "document.getElementById('themeBannerRowCell').style.display = 'none';", True)
        End If
    End Sub

    <WebMethod()> Public Shared Function HasLocalArcGISConnections(ByVal randomNumber As String) As Boolean
        ' Reports whether the wizard's current data sources include local ArcGIS connections.
        Return WizardState.Current.HasArcGISLocalDatasources()
    End Function

    <WebMethod()> Public Shared Function SetWebApplicationPageTitle(ByVal titleText As String, ByVal randomNumber As String) As Boolean
        If (WizardState.Current.ApplicationModel.WebPage.PageTitle Is Nothing) Then
            WizardState.Current.ApplicationModel.WebPage.PageTitle = New Label
        End If
        ' The label and the browser title both take the same text, and the method always returns
        ' True.
        WizardState.Current.ApplicationModel.WebPage.PageTitle.Text = titleText
        WizardState.Current.ApplicationModel.BrowserTitle = titleText
        Return True
    End Function

    <WebMethod()> Public Shared Function SetWebApplicationTheme(ByVal themeName As String, ByVal randomNumber As String) As Boolean
        ' The name is stored as given and is only checked later, by ShowChosenTheme.
        WizardState.Current.ApplicationModel.ChosenThemeName = themeName
        Return True
    End Function

    <WebMethod()> Public Shared Function UpdateWebSiteLink(ByVal index As Integer, ByVal newText As String, ByVal newUrl As String, ByVal randomNumber As String) As Boolean
        Dim link As MenuItem = Nothing
        ' Any index outside 0 to Count-1 appends a new link that opens in a new window. With 3
        ' links, index -1 or 3 adds a fourth link, while index 1 edits the second link's text and
        ' URL in place and keeps its Target.
        If ((index < 0) OrElse (index >= MenuItemLinks.Count)) Then
            link = New MenuItem
            link.Text = newText
            link.NavigateUrl = newUrl
            link.Target = "_Blank"
            MenuItemLinks.Add(link)
        Else
            link = MenuItemLinks(index)
            link.Text = newText
            link.NavigateUrl = newUrl
        End If

        Return True
    End Function

    <WebMethod()> Public Shared Function MoveWebSiteLinkUp(ByVal index As Integer, ByVal randomNumber As String) As Boolean
        Dim links As MenuItemCollection = MenuItemLinks
        ' Index 0 is already first, so only indexes from 1 upward swap with the item above.
        If (index > 0) Then
            SwapLinks((links(index - 1)), links(index))
        End If

        Return True
    End Function

    <WebMethod()> Public Shared Function MoveWebSiteLinkDown(ByVal index As Integer, ByVal randomNumber As String) As Boolean
        Dim links As MenuItemCollection = MenuItemLinks
        ' With 3 links, index 0 or 1 swaps downward, and index 2, the last, is left as it is.
        If ((index > -1) AndAlso (index < (links.Count - 1))) Then
            SwapLinks(links(index + 1), links(index))
        End If

        Return True
    End Function

    <WebMethod()> Public Shared Function DeleteWebSiteLinkRow(ByVal index As Integer, ByVal randomNumber As String) As Boolean
        MenuItemLinks.RemoveAt(index)
        Return True
    End Function

    Private Shared Sub SwapLinks(ByVal link1 As MenuItem, ByVal link2 As MenuItem)
        ' Only Text and NavigateUrl change places. Each item keeps its Value and Target, and the
        ' item objects stay at their positions. tmp is a detached copy that holds link1's values
        ' while they are overwritten.
        Dim tmp As New MenuItem(link1.Text, link1.Value, Nothing, link1.NavigateUrl)
        link1.Text = link2.Text
        link1.NavigateUrl = link2.NavigateUrl
        link2.Text = tmp.Text
        link2.NavigateUrl = tmp.NavigateUrl
    End Sub
End Class
