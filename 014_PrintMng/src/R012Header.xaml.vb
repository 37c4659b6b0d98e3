' Header control for the print layout; its constructor only loads the XAML.
Imports System.Windows.Controls

''' <summary>
''' R012Header.xaml の相互作用ロジック
''' </summary>
Partial Public Class R012Header
    Inherits UserControl
    Private Const CLASS_NAME As String = "R012Header"

    Public Sub New()

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

    End Sub
End Class
