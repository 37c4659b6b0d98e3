''' <summary>
''' Id/Name pair; both stay Nothing until set.
''' </summary>
Public Class CombItem
    Private _Id As String
    Private _Name As String

    Public Sub New()

    End Sub

    Public Property Id() As String
        Get
            Return _Id
        End Get
        Set(value As String)
            ' Stored as given with no validation, so Nothing, empty or duplicate Ids are accepted.
            _Id = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            ' Name is independent of Id; setting one never changes the other.
            _Name = value
        End Set
    End Property
End Class
