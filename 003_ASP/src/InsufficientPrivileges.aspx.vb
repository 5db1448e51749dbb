' Requires session state but adds no server-side behavior, since Page_Load is empty.
Partial Public Class InsufficientPrivileges
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

End Class
