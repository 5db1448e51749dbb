' The measure tool.
Partial Class Measure
    Inherits System.Web.UI.UserControl
End Class
