Imports MeterSetting.Common

Namespace Common
    ''' <summary>
    ''' Dispose releases nothing, so DB stays usable after this object is disposed.
    ''' </summary>
    Public Class BaseDao : Implements IDisposable

        Public DB As DBCommon

        ''' <summary>
        ''' Set by subclass constructors to the table they work on.
        ''' </summary>
        Public _TableName As String

        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub

    End Class
End Namespace
