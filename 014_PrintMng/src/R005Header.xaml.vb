' Sets up the report header with fixed two-line captions, five count texts taken in order from
' SetCount, and a fixed size.
Imports System.Windows.Controls

Public Class R005Header
    Private Const CLASS_NAME As String = "R005Header"
    Public Sub New(ByVal SetCount() As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        txtErrorCount1.Text = "No. of error" & vbCrLf & "in past month"
        txtCount1.Text = "No. of meas." & vbCrLf & "in past month"
        ' SetCount needs at least five items; a shorter array throws here, and nothing in this
        ' constructor catches it.
        txtCount2.Text = SetCount(0)
        txtCount3.Text = SetCount(1)
        txtCount4.Text = SetCount(2)
        txtCount5.Text = SetCount(3)
        txtCount6.Text = SetCount(4)

        Me.Height = 32
        Me.Width = 1050
    End Sub
End Class
