Namespace ExSMBG
''' <summary>
''' 画面の表示モードを設定するクラス
''' </summary>
Friend Class Display

    ''' <summary>
    ''' ディスプレイモード一括設定
    ''' </summary>
    ''' <param name="prmWindow">対象画面</param>
    ''' <param name="prmDisplayMode">端末の表示モード(INF_DISPLAY_MODE)</param>
    ''' <remarks>
    ''' Title bar and maximizing follow the terminal's row, as Form.SetDisplayMode does in
    ''' MeterSetting. Position and size (PositionSaveFlg, SizeVariableFlg) are left to the screens.
    ''' </remarks>
    Public Shared Sub SetDisplayMode(ByVal prmWindow As System.Windows.Window, ByVal prmDisplayMode As Common.DataInfDisplayModeDao.InfDisplayMode)
        '１．タイトルバー("1"で表示)
        If prmDisplayMode.TitleBar = "1" Then
            prmWindow.WindowStyle = System.Windows.WindowStyle.SingleBorderWindow
        Else
            prmWindow.WindowStyle = System.Windows.WindowStyle.None
        End If

        '２．全画面最大化("1"で最大化)
        If prmDisplayMode.EveryMaximized = "1" Then
            prmWindow.WindowState = System.Windows.WindowState.Maximized
            prmWindow.ResizeMode = System.Windows.ResizeMode.NoResize
        Else
            prmWindow.WindowState = System.Windows.WindowState.Normal
            prmWindow.ResizeMode = System.Windows.ResizeMode.CanResize
        End If
    End Sub

End Class
End Namespace
