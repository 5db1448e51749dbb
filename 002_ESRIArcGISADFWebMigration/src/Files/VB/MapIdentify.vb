' The identify tool.
Public Class MapIdentify
End Class
