Public Class MeasUserSearchView
End Class
