Public Class RegistMeasUserViewModel
    Inherits ViewModel
    Public Property MeasUserId As String
    Public Property MeasUserName As String
End Class
