''' <summary>
''' エラーメッセージ。ReSetMsg replaces the text of the open window.
''' </summary>
Public Class ErrMessageForm

    Public Sub New(ByVal prmMsg As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ReSetMsg(prmMsg, "")
    End Sub

    Public Sub ReSetMsg(ByVal prmMsg As String, ByVal prmSubMsg As String)
        lblMessage.Text = prmMsg
        lblSubMessage.Text = prmSubMsg
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
