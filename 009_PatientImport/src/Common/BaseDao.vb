' Base class for the data-access classes: it holds a public DBCommon handle, a table name and an
' error message for subclasses to use, and its Dispose releases nothing.
Namespace Common
    Public Class BaseDao
        Implements IDisposable

        Public DB As DBCommon

        Public _TableName As String
        Private _ErrMessage As String

        Public Sub New()

        End Sub

        Public Property ErrMessage() As String
            Get
                Return _ErrMessage
            End Get
            Set(ByVal Value As String)
                _ErrMessage = Value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose

        End Sub
    End Class

End Namespace
