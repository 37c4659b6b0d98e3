''' <summary>
''' メーター接続などの案内。Cancel raises Canceled and closes the window.
''' </summary>
Public Class MessageForm

    Public Event Canceled()

    Public Sub New(ByVal prmMsg As String, ByVal prmSubMsg As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        lblMessage.Text = prmMsg
        lblSubMessage.Text = prmSubMsg
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent Canceled()
        ' A Canceled handler may already have closed this window.
        If Not Me.IsDisposed Then Me.Close()
    End Sub

End Class
