Namespace Common
''' <summary>
''' Base class dao. ExSMBG2's DAOs each hold their own DBCommonVer2, so the base holds no connection.
''' </summary>
''' <remarks></remarks>
Public Class BaseDao : Implements IDisposable
    Public _TableName As String
    Private _ErrMessage As String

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
