Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' エラー通知（ログ出力と、blDisp が True のときメッセージ表示）
        ''' </summary>
        ''' <param name="strMsg">発生個所のメッセージ</param>
        ''' <param name="ex">例外</param>
        ''' <param name="blDisp">メッセージを表示するか</param>
        Friend Sub ErrMsg(ByVal strMsg As String, ByVal ex As Exception, ByVal blDisp As Boolean)
            ' The log line joins strMsg and ex.Message with no separator and is written whether or
            ' not blDisp is set; the box below puts a line break between the two.
            MyCommon.OutputLog("MyApplication", "ErrMsg", MyConstants.LOG_LEVEL_ERROR, strMsg & ex.Message)
            If blDisp Then
                ' SystemModal keeps the critical box above other windows until the user dismisses
                ' it.
                MsgBox(strMsg & vbCrLf & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, MyCommon.MY_PG)
            End If
        End Sub

    End Class

End Namespace
