Namespace Common
    ''' <summary>
    ''' Base for the DAOs of the dialog libraries (004, and 008 through a link): the connection is the
    ''' one a constructor hands in, or else MainWindow.DB, the one the dialog's Display opened.
    ''' </summary>
    Public Class BaseDao
        Implements IDisposable

        ''' <summary>
        ''' Set by subclass constructors; isExistTable reads it.
        ''' </summary>
        Public _TableName As String
        Private _ErrMessage As String
        Private _DB As DBCommon

        Public Sub New()
        End Sub

        Public Property ErrMessage() As String
            Get
                Return _ErrMessage
            End Get
            Set(ByVal value As String)
                _ErrMessage = value
            End Set
        End Property

        Public Property DB() As DBCommon
            Get
                If _DB Is Nothing Then
                    Return MainWindow.DB
                End If
                Return _DB
            End Get
            Set(ByVal value As DBCommon)
                _DB = value
            End Set
        End Property

        ''' <summary>
        ''' Holds no resources, so there is nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' 指定のテーブルが存在するか？
        ''' </summary>
        Public Function isExistTable() As Boolean
            Return DB.IsExistsTable(Me._TableName)
        End Function

        ''' <summary>
        ''' SQL文字列リテラル用に単一引用符をエスケープする
        ''' </summary>
        Protected Shared Function EscapeSql(ByVal prmValue As String) As String
            If prmValue Is Nothing Then
                Return prmValue
            End If
            Return prmValue.Replace("'", "''")
        End Function

    End Class
End Namespace
