' The identify tool's control.
Public Class MapIdentifyControl
    Inherits System.Web.UI.Control
End Class
