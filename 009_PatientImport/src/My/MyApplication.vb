Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' エラー内容をログ(PatientLog)に出力する。prmNonMessage=False のときは画面にも表示する。
        ''' </summary>
        ''' <param name="strMsg">出力文字列（呼び出し元）</param>
        ''' <param name="ex">発生した例外</param>
        ''' <param name="prmNonMessage">True:画面表示しない</param>
        Public Sub ErrMsg(ByVal strMsg As String, ByVal ex As Exception, ByVal prmNonMessage As Boolean)
            ' The log line is always written, whatever prmNonMessage is, and ex.Message is
            ' appended straight after strMsg with nothing between them, so any separator has to be
            ' part of strMsg.
            Common.Log.Output_LocalLogMsg(strMsg & ex.Message)
            If Not prmNonMessage Then
                ' The box shows the same text as the log line and waits until the user closes it.
                MessageBox.Show(strMsg & ex.Message, GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

    End Class
End Namespace
