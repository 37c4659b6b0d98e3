Namespace Common
    ''' <summary>
    ''' メッセージボックス表示クラス(POCTMngのエラーメッセージ画面)
    ''' </summary>
    Partial Public Class MSGB

        ''' <summary>
        ''' エラーメッセージ画面を開く
        ''' </summary>
        ''' <param name="prmMessage">メッセージ</param>
        Public Shared Sub OpenMessageForm(ByVal prmMessage As String)
            ' The ErrorMessage window only loads its XAML; the text is set here before it is shown.
            Dim frm As New ErrorMessage
            frm.txtMessage.Text = prmMessage
            frm.ShowDialog()
        End Sub

    End Class
End Namespace
