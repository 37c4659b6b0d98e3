' Sets this header to 28 by 1050. The constructor's argument then decides the label: when the code
' is "1", lblByoto shows the "OrderNo" application resource, and for any other value it shows
' "Byoto".
Partial Public Class R001Header
    '-------------------------------------------------------
    '   定数定義
    '-------------------------------------------------------
    ''' <summary>クラス名</summary>
    Private Const CLASS_NAME As String = "R001Header"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal prmBarCordId As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Height = 28
        Me.Width = 1050
        If prmBarCordId = "1" Then
            lblByoto.Content = My.Application.Resources("OrderNo")
        Else
            lblByoto.Content = My.Application.Resources("Byoto")
        End If

    End Sub

End Class
