Namespace Common
''' <summary>
''' Base class dao
''' </summary>
''' <remarks></remarks>
Public Class BaseDao : Implements IDisposable
    Public _TableName As String
    Private _ErrMessage As String
    Private _DB As DBCommon

    ''' <summary>
    ''' The connection the DAO works through: the one a constructor hands in, or else
    ''' My.Application.DB.
    ''' </summary>
    Public Property DB() As DBCommon
        Get
            If _DB Is Nothing Then
                Return ApplicationDB()
            End If
            Return _DB
        End Get
        Set(ByVal value As DBCommon)
            _DB = value
        End Set
    End Property

    ''' <summary>
    ''' My.Application.DB, in a method of its own: My.Application is the WPF application, so a DAO
    ''' handed a connection never touches that type (the DAOs then run without WPF, as under Mono).
    ''' </summary>
    Private Shared Function ApplicationDB() As DBCommon
        Return My.Application.DB
    End Function

    ''' <summary>
    ''' Error message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrMessage() As String
        Get
            Return _ErrMessage
        End Get
        Set(ByVal value As String)
            _ErrMessage = value
        End Set
    End Property

#Region "IDisposable Support"
    ''' <summary>
    ''' Dispose releases nothing, so wrapping a DAO in Using only marks its scope.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

End Class
End Namespace
