''' <summary>
''' 測定器への書込み・クリア中に表示する進捗ダイアログ
''' </summary>
Public Class DialogWriteMsgForm
    Dim LockMessager As New LockMessage

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Both labels take LockMessage's second message pair once, at construction.
        lblMessage.Text = LockMessager.GetMessage2
        lblSubMessage.Text = LockMessager.GetSubMessage2

    End Sub

End Class
