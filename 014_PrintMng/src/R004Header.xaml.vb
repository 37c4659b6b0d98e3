Imports System.Windows.Controls
Imports PrintMng.Common

''' <summary>
''' R004Header.xaml の相互作用ロジック
''' </summary>
Partial Public Class R004Header
    Inherits UserControl


    ''' <summary>
    ''' クラス名
    ''' </summary>
    Private Const CLASS_NAME As String = "R004Header"


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' R004Report reads Height as the column-heading height and Width as the row width; 750
        ' equals the six column widths 35+120+80+80+335+100.
        Me.Height = 20
        Me.Width = 750
    End Sub

End Class
