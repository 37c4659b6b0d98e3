Namespace My
    ''' <summary>
    ''' My.Application of this library: the error report the linked DBCommonKarte calls.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MyWpfExtension
        Private ReadOnly s_Application As New MyApplication

        Friend ReadOnly Property Application() As MyApplication
            Get
                Return s_Application
            End Get
        End Property
    End Module

    Friend Class MyApplication
        ''' <summary>
        ''' エラーログ出力とエラーメッセージ表示
        ''' </summary>
        ''' <param name="prmIsDbErr">database error (True from DBCommonKarte); both kinds are reported alike here</param>
        Public Sub ErrMsg(ByVal errMsg As String, ByVal ex As Exception, ByVal prmIsDbErr As Boolean)
            MainWindow.OutPutErr(errMsg, ex)
        End Sub
    End Class
End Namespace
