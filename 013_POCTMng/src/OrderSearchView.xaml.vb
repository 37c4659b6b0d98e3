Public Class OrderSearchView
End Class
