' Header control for R013 that loads its XAML layout and fixes its size at 1050 by 28.
Imports System.Printing

Partial Public Class R013Header
#Region "Constant and Members"
    Private Const CLASS_NAME As String = "R013Header"
#End Region

#Region "P/G Header"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.Height = 28.0
        Me.Width = 1050.0
    End Sub
#End Region

End Class
