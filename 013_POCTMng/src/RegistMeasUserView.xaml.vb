Public Class RegistMeasUserView
End Class
