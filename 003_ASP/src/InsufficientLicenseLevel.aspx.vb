' Shows the request's "message" value, HTML-encoded, in lblMessage; when it is absent or empty the
' label keeps its declared text.
Partial Public Class InsufficientLicenseLevel
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msg As String = Request("message")
        If Not String.IsNullOrEmpty(msg) Then
            lblMessage.Text = Server.HtmlEncode(msg)
        End If
    End Sub

End Class
