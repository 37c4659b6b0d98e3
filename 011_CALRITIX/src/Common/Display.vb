Namespace Common
    ''' <summary>
    ''' 画面表示の設定を調べるクラス
    ''' </summary>
    Public Class Display

        ''' <summary>
        ''' 画面の拡大率が125%(120dpi)か
        ''' </summary>
        Public Shared Function IsScreenMagnification125() As Boolean
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                ' IntPtr.Zero gives a Graphics for the whole screen. A horizontal 120 dpi is 125%
                ' of the standard 96 dpi; any other value returns False.
                Return g.DpiX = 120
            End Using
        End Function

    End Class
End Namespace
