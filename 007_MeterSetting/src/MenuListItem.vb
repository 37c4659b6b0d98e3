''' <summary>
''' Bindable menu entry holding an index, a selection flag and a display name. Idx and IsSelect
''' raise PropertyChanged through the inherited ViewModel helper, so bound views follow their
''' changes; MenuName raises nothing, so later changes to it are not announced.
''' </summary>
Public Class MenuListItem
    Inherits ViewModel

    Private _idx As Integer
    Public Property Idx As Integer
        Get
            Return _idx
        End Get
        Set(value As Integer)
            _idx = value
            Me.RaisePropertyChanged("Idx")
        End Set
    End Property

    Private _isSelect As Boolean
    Public Property IsSelect As Boolean
        Get
            Return _isSelect
        End Get
        Set(value As Boolean)
            _isSelect = value
            Me.RaisePropertyChanged("IsSelect")
        End Set
    End Property

    Private _MenuName As String
    Public Property MenuName As String
        Get
            Return _MenuName
        End Get
        Set(value As String)
            _MenuName = value
        End Set
    End Property

End Class
