' Declares the controls that the page markup binds to; loading the page runs no code.
Option Explicit On

Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class NotAuthorized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Label1 As System.Web.UI.WebControls.Label
    Protected Label2 As System.Web.UI.WebControls.Label
    Protected Panel1 As System.Web.UI.WebControls.Panel
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Left empty, so the labels and panel show only what the markup sets.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

End Class
