' Fixes the header control at 20 high and 1050 wide.
Imports LogLib.LogWriter

Public Class R011Header
    Private Const CLASS_NAME As String = "R011Header"

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Height = 20
        Me.Width = 1050
    End Sub

End Class
