Imports System.Runtime.InteropServices

Namespace Common
    ''' <summary>
    ''' 他プロセス・ウィンドウの操作クラス
    ''' </summary>
    ''' <remarks>The one copy for CALRITIX and POCTMng; POCTMng links this file.</remarks>
    Public Class Process

        ''' <summary>印刷プログラムのプロセス名</summary>
        Private Const PRINT_MNG_NAME As String = "PrintMng"

        Private Const SW_RESTORE As Integer = 9

        <DllImport("user32.dll")>
        Private Shared Function GetForegroundWindow() As IntPtr
        End Function

        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function GetWindowText(ByVal hWnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
        End Function

        <DllImport("user32.dll")>
        Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        End Function

        <DllImport("user32.dll")>
        Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
        End Function

        <DllImport("user32.dll")>
        Private Shared Function IsIconic(ByVal hWnd As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' 起動中の印刷プログラム(PrintMng)の画面を前面に表示する
        ''' </summary>
        ''' <remarks>Nothing happens when PrintMng is not running or has no window.</remarks>
        Public Shared Sub PrintMngActivate()
            For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName(PRINT_MNG_NAME)
                Dim hWnd As IntPtr = p.MainWindowHandle
                If hWnd <> IntPtr.Zero Then
                    ' A minimized preview is restored before it is brought to the front.
                    If IsIconic(hWnd) Then
                        ShowWindow(hWnd, SW_RESTORE)
                    End If
                    SetForegroundWindow(hWnd)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 前面のウィンドウが指定のタイトルか
        ''' </summary>
        ''' <param name="prmTitle">画面タイトル</param>
        ''' <returns>True=指定のタイトルの画面が前面にある</returns>
        Public Shared Function IsSetFocusForegroundWindow(ByVal prmTitle As String) As Boolean
            Dim title As New System.Text.StringBuilder(256)
            GetWindowText(GetForegroundWindow(), title, title.Capacity)
            Return title.ToString() = prmTitle
        End Function

    End Class
End Namespace
