Imports System.Windows.Controls
''' <summary>
''' R010ヘッダー　UserControl
''' </summary>
''' <remarks></remarks>
Public Partial Class R010Header
    Inherits UserControl

#Region "定数･変数定義"

    ''' <summary>クラス名(エラーログ出力用)</summary>
    Private Const CLASS_NAME As String = "R010Header"

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        InitializeComponent()

        ' This fixed print size applies because the canvas declares no size of its own; it is
        ' three units narrower than the R005 header.
        Me.Height = 28
        Me.Width = 1050

    End Sub

#End Region

End Class
