Imports System.Windows.Forms

Namespace Common
''' <summary>
''' Opens the on-screen keyboard by starting TabTip from a fixed path. It closes the keyboard by
''' killing every process named TabTip, including ones this class did not start.
''' </summary>
Public Class SoftKeyBoard

    ''' <summary>
    ''' ソフトウェアキーボード表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Open()
        ' ソフトウェアキーボードのを表示する。
        Process.Start("C:\Program Files\Common Files\microsoft shared\ink\TabTip.exe")
    End Sub

    ''' <summary>
    ''' ソフトウェアキーボードを閉じる
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Close()
        ' 起動しているプロセスの取得
        Dim ps As System.Diagnostics.Process()

        ' ソフトウェアキーボードのを終了する。
        ps = Process.GetProcessesByName("TabTip")
        Dim p As Process

        ' An empty process list just leaves the loop without doing anything.
        For Each p In ps
            p.Kill()
        Next p
    End Sub

End Class
End Namespace
