Partial Public Class PrintViewer
End Class
