''' <summary>
''' 測定器との通信中に表示する進捗ダイアログ（ロック画面を使わない場合）
''' </summary>
Public Class DialogMsgForm
    Dim LockMessager As New LockMessage

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Both labels take LockMessage's second message pair once, at construction.
        lblMessage.Text = LockMessager.GetMessage2
        lblSubMessage.Text = LockMessager.GetSubMessage2

    End Sub

End Class
