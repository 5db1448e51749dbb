''' <summary>
''' Page that emits a startup script calling the client function WriteInitialMessage whenever the
''' request carries a msg value. Page_PreRender reads the value, and EscapeScriptString escapes
''' backslashes, quotes, line breaks and angle brackets so the text fits inside a single-quoted
''' script string literal.
''' </summary>
Public Class DebugConsole
    Inherits System.Web.UI.Page

    Protected Button1 As System.Web.UI.WebControls.Button
    Protected Label1 As System.Web.UI.WebControls.Label
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        If Request("msg") IsNot Nothing Then
            Dim message As String = Request("msg")
            Dim script As String = String.Format("WriteInitialMessage('{0}');", EscapeScriptString(message))
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "startupScript", script, True)
        End If
    End Sub

    Private Shared Function EscapeScriptString(ByVal value As String) As String
        Return value.Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c").Replace(">", "\x3e")
    End Function
End Class
