' Sends every request for this page on to the web application management page, rendering nothing
' itself.
Option Explicit On
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ManagerHome
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Head1 As System.Web.UI.HtmlControls.HtmlHead

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passing True ends the response here, so no later page events or output run.
        Response.Redirect("~/Modules/Applications/ManageWebApplications.aspx", True)

    End Sub

End Class
