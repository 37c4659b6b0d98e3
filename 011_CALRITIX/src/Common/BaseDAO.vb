' Base class for the data-access classes. It holds the DBCommon connection and the table name that
' subclasses use, a slot for an error message, and a helper that escapes quotes in values placed
' inside SQL string literals.
Namespace Common
    Public Class BaseDao
        Implements IDisposable

        Public DB As DBCommon
        Public _TableName As String

        Dim _ErrMessage As String

        Public Property ErrMessage() As String
            Get
                Return _ErrMessage
            End Get
            Set(ByVal Value As String)
                _ErrMessage = Value
            End Set
        End Property


        Sub New()

            MyBase.New()

        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose

        End Sub

        Public Function isExistTable() As Boolean

            Dim BlnRet As Boolean

            ' Relies on DB and _TableName both having been set, and this class assigns neither.
            BlnRet = DB.IsExistsTable(_TableName)

            Return BlnRet

        End Function

        ''' <summary>
        ''' SQL文字列リテラル用に単一引用符をエスケープする
        ''' </summary>
        Protected Shared Function EscapeSql(ByVal prmValue As String) As String

            If prmValue Is Nothing Then
                Return Nothing
            End If

            ' Doubling each quote keeps the value inside its literal, so ab'c becomes ab''c.
            Return prmValue.Replace("'", "''")

        End Function


    End Class
End Namespace
