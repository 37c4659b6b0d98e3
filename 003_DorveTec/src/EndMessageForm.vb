''' <summary>
''' 処理終了メッセージ（ロック画面を使わない場合）。OK で閉じる。
''' </summary>
Public Class EndMessageForm
    Dim LockMessager As New LockMessage

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Shows LockMessage's third message, read once when the form is built.
        Label1.Text = LockMessager.GetMessage3

    End Sub

End Class
