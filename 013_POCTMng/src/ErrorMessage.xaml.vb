''' <summary>
''' エラーメッセージFormの処理
''' </summary>
''' <remarks></remarks>
Public Class ErrorMessage

    ''' <summary>
    ''' Only loads the XAML; nothing here fills txtMessage.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        Me.InitializeComponent()

    End Sub

End Class
