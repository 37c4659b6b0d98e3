''' <summary>
''' Plain holder pairing an ItemId with an ItemName; it has no base class and raises no change
''' notification, so edits made after binding are not announced to a view.
''' </summary>
Public Class cmbItem

    Private _ItemId As String
    Public Property ItemId As String
        Get
            Return _ItemId
        End Get
        Set(value As String)
            _ItemId = value
        End Set
    End Property

    Private _ItemName As String
    Public Property ItemName As String
        Get
            Return _ItemName
        End Get
        Set(value As String)
            _ItemName = value
        End Set
    End Property
End Class
