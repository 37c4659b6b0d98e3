Public Class MeasUserSearchViewModel
    Inherits ViewModel
    Public Shared Property RetMeasUserId As String
    Public Shared Property RetMeasUserName As String
End Class
