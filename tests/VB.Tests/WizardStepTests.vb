Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI.WebControls
Imports ESRI.ArcGIS.ADF.ApplicationBuilder
Imports ESRI.ArcGIS.ADF.Web.UI.WebControls

' The page methods of the wizard steps work on WizardState.Current, which lives in the session of the request.
Public Class WizardStepTests
    Implements IDisposable

    Public Sub New()
        Dim context As New HttpContext(New HttpRequest("", "http://localhost/Modules/Applications/Wizard/", ""), New HttpResponse(New StringWriter()))
        SessionStateUtility.AddHttpSessionStateToContext(context, New HttpSessionStateContainer("wizard", New SessionStateItemCollection(),
            New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = context
        WizardState.Current.ApplicationModel = New ADFWebApplication(Path.GetTempPath())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        HttpContext.Current = Nothing
    End Sub

    Private Shared ReadOnly Property Links() As MenuItemCollection
        Get
            Return WizardState.Current.ApplicationModel.WebPage.WebMapAppLinksMenu.Items
        End Get
    End Property

    Private Shared Function Describe(ByVal links As MenuItemCollection) As String()
        Dim result As New List(Of String)
        For Each link As MenuItem In links
            result.Add(String.Format("{0} {1} {2}", link.Text, link.NavigateUrl, link.Target))
        Next
        Return result.ToArray()
    End Function

    ' The page properties step edits the links of the web application's title menu: an index outside the links adds one
    ' (opening a new window), an index of a link changes it in place, and a row can be deleted.
    <Fact>
    Public Sub EditingLinksAddsChangesAndDeletes()
        Modules_Applications_Wizard_SelectPagePropertiesStep.UpdateWebSiteLink(-1, "Home", "http://example.com/", "1")
        Modules_Applications_Wizard_SelectPagePropertiesStep.UpdateWebSiteLink(7, "Help", "help.htm", "2")
        Links(0).Target = "_self"
        Modules_Applications_Wizard_SelectPagePropertiesStep.UpdateWebSiteLink(0, "Start", "start.htm", "3")
        Assert.Equal(New String() {"Start start.htm _self", "Help help.htm _Blank"}, Describe(Links))

        Modules_Applications_Wizard_SelectPagePropertiesStep.DeleteWebSiteLinkRow(0, "4")
        Assert.Equal(New String() {"Help help.htm _Blank"}, Describe(Links))
    End Sub

    ' Moving a link trades only its text and url with its neighbour; the target stays with the position, and the first
    ' link cannot move up nor the last one down.
    <Fact>
    Public Sub MovingLinksSwapsTextAndUrlWithinTheList()
        For Each name As String In New String() {"A", "B", "C"}
            Modules_Applications_Wizard_SelectPagePropertiesStep.UpdateWebSiteLink(-1, name, name & ".htm", "1")
        Next
        Links(2).Target = "_self"

        Modules_Applications_Wizard_SelectPagePropertiesStep.MoveWebSiteLinkUp(2, "2")
        Assert.Equal(New String() {"A A.htm _Blank", "C C.htm _Blank", "B B.htm _self"}, Describe(Links))

        Modules_Applications_Wizard_SelectPagePropertiesStep.MoveWebSiteLinkDown(0, "3")
        Modules_Applications_Wizard_SelectPagePropertiesStep.MoveWebSiteLinkUp(0, "4")
        Modules_Applications_Wizard_SelectPagePropertiesStep.MoveWebSiteLinkDown(2, "5")
        Assert.Equal(New String() {"C C.htm _Blank", "A A.htm _Blank", "B B.htm _self"}, Describe(Links))
    End Sub

    ' The map elements step turns a page element on and off: a missing element is created (buddied to the map, with
    ' the properties it sets recorded so they are written to the page), an existing one is shown, and turning it off
    ' removes it.
    <Fact>
    Public Sub TogglingAMapElementCreatesShowsAndRemovesIt()
        Dim page As ADFWebPage = WizardState.Current.ApplicationModel.WebPage

        Assert.True(Modules_Applications_Wizard_SelectMapElementsStep.ToggleMapElementVisibility("Navigation", False, "1"))
        Assert.False(page.Navigation.Visible)
        Assert.Equal("Navigation1", page.Navigation.ID)
        Assert.Equal("Map1", page.Navigation.Map)
        Assert.True(page.SetProperties.HasADFWebControlPropertyBeenSet(GetType(Navigation), 0, "Map"))
        Assert.True(page.SetProperties.HasADFWebControlPropertyBeenSet(GetType(Navigation), 0, "Size"))

        Modules_Applications_Wizard_SelectMapElementsStep.ToggleMapElementVisibility("Navigation", True, "2")
        Assert.True(page.Navigation.Visible)

        Modules_Applications_Wizard_SelectMapElementsStep.ToggleMapElementVisibility("Navigation", False, "3")
        Assert.Null(page.Navigation)
    End Sub
End Class
