Namespace Common

Public Class BaseDao
    Implements IDisposable

#Region " Field "

    Public _TableName As String
    Public Property ErrMessage As String
    ''' <summary>
    ''' The connection every DAO of this library uses; MainWindow.Display connects it and hands it on.
    ''' Shared, like MainWindow.DB.
    ''' </summary>
    Public Shared Property DB As DBCommon

#End Region

#Region " Public Eventns "

#End Region

#Region " Implements IDisposable members "

    ''' <summary>
    ''' Empty: holds nothing to release, so disposing has no effect.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

#End Region

End Class

End Namespace
