' A WPF window that displays a BGDataUnit through a POCTReserveDataViewModel and keeps its shape
' close to 16:9. The constructor applies the display mode, may restore the saved size, position
' and state from My.Settings, then creates the view model and binds it to GridBase. When a
' BGDataUnit arrives as DataContext it is passed to the view model. On closing without IsSaveBtn
' set, the unit's list is cleared. Aspect control has two layers: SizeChanged snaps an
' out-of-range height, and when SizeVariableFlg is not "0" a Win32 hook reshapes the rectangle
' while the user drags an edge.
Imports System.Windows
Imports System.Windows.Input
Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Runtime.InteropServices
Imports LogLib
Imports POCTMng.Common.DataInfDisplayModeDao
Imports POCTMng.POCTDataDao

Public Class POCTReserveDataView
    Inherits Window

    Private Const CLASS_NAME As String = "POCTReserveDataView" 'ローカルログ用クラス名

    ''' <summary>
    ''' Width and height ratio shared by the size restore, the SizeChanged snap and the drag hook;
    ''' 16:9 means a 1600-wide window is 900 high.
    ''' </summary>
    Private Const WIDTH_RATIO As Double = 16.0 '幅比率
    Private Const HEIGHT_RATIO As Double = 9.0 '高さ比率
    ''' <summary>
    ''' Set in the constructor, which runs before OnSourceInitialized reads it, so the hook decision
    ''' always sees the display mode's value.
    ''' </summary>
    Private SizeVariableFlg As String 'サイズ可変フラグ

    Dim Messager As KeyMessage = New KeyMessage

    Private _ViewModel As POCTReserveDataViewModel

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDisplayMode">画面表示制御Dao</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDisplayMode As InfDisplayMode)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' 画面表示制御を行います。
        ExSMBG.Display.SetDisplayMode(Me, prmDisplayMode)

        ' Geometry is restored only when PositionSaveFlg is not "0" and Common.Form.IsLoadFormInfo
        ' returns True; otherwise the display mode's layout stands.
        If prmDisplayMode.PositionSaveFlg <> "0" AndAlso Common.Form.IsLoadFormInfo(Me) = True Then

            '画面のサイズと位置を復元する
            Dim sz As System.Drawing.Size
            Dim sl As System.Collections.Specialized.StringCollection

            'サイズ復元
            sz = My.Settings.MENU_SIZE
            ' A negative saved height is treated as no saved size: the height comes from the
            ' current width, e.g. width 1600 gives 9 × 1600 / 16 = 900.
            If (sz.Height < 0) Then
                Me.Height = CInt(HEIGHT_RATIO * Me.Width / WIDTH_RATIO)
            Else
                Me.Height = sz.Height
                Me.Width = sz.Width
            End If

            '位置を復元する
            sl = My.Settings.MENU_LOCATION
            If sl IsNot Nothing Then
                ' Both Left and Top are needed, so a collection with fewer than two entries leaves
                ' the position unchanged.
                If sl.Count > 1 Then
                    Me.Left = CDbl(sl(0))
                    Me.Top = CDbl(sl(1))
                End If
            End If

            'Window状態復元（最小化はしない）
            If My.Settings.MENU_STATE <> "" Then
                ' The saved string is converted to an integer and assigned as the WindowState enum
                ' value.
                Me.WindowState = CInt(My.Settings.MENU_STATE)
            End If

        End If

        'サイズ可変フラグをセット
        SizeVariableFlg = prmDisplayMode.SizeVariableFlg

        ' 初期設定(ViewModel生成)
        _ViewModel = New POCTReserveDataViewModel()
        ' 初期設定
        GridBase.DataContext = _ViewModel

    End Sub  ' New

#Region " Event Behavior "  ' イベント動作

    ''' <summary>
    ''' 画面を閉じるタイミング
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub POCTDataView_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        Try
            '更新ボタンを押されず閉じる場合（右上の「X」で閉じる場合や別の画面に移る場合など）

            If _ViewModel.IsSaveBtn = False Then
                ' Dropping DataList here means whatever the view model holds is not kept when the
                ' window closes without saving; no Cancel is set, so closing always proceeds.
                _ViewModel.DataUnit.DataList = Nothing
            End If

        Catch ex As Exception
            ' Each handler logs failures to both the action log and the error log and then
            ' swallows them, so the window keeps running.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.AccessToCategoryMaintenance, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    '画面サイズ変更に合わせてウィンドウサイズを自動調整する制御を追加
    Private Sub MainWindow_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' The height may range from 8/16 to 10/16 of the width; for width 1600 that is 800 to
            ' 1000, so a height of 1100 is snapped to 900.
            If (Me.Height < Me.Width / WIDTH_RATIO * 8 _
                Or Me.Height > Me.Width / WIDTH_RATIO * 10) Then
                Me.Height = Me.Width / WIDTH_RATIO * HEIGHT_RATIO
            End If
        Catch ex As Exception

            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.AccessToCategoryMaintenance, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

        End Try
    End Sub

    ''' <summary>
    ''' ソースが初期化された時に発生するイベント
    ''' </summary>
    ''' <param name="e">イベント状態</param>
    ''' <remarks>ウィンドウのSource初期化後フック登録</remarks>
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' With "0" no hook is installed, so only the SizeChanged snap limits the shape.
        If SizeVariableFlg = "0" Then
            ' 可変でない(最大化ボタン押下も無効)ならば返る
            Exit Sub
        End If
        Dim handle As System.Windows.Interop.HwndSource
        ' clientメッセージの取得
        handle = CType(PresentationSource.FromVisual(CType(Me, Media.Visual)), System.Windows.Interop.HwndSource)
        ' The hook sees raw window messages before WPF handles them, which lets WndHookProc change
        ' the rectangle during a drag.
        handle.AddHook(New System.Windows.Interop.HwndSourceHook(AddressOf WndHookProc))
    End Sub

    ''' <summary>
    ''' ウィンドウのサイズ変更中を捕捉する
    ''' </summary>
    ''' <param name="hwnd">フックされたウィンドウのハンドル</param>
    ''' <param name="msg">フックされたメッセージ番号</param>
    ''' <param name="wParam">メッセージの付加情報1</param>
    ''' <param name="lParam">メッセージの付加情報2</param>
    ''' <param name="handled">メッセージ処理ハンドラで処理された事を示す結果を代入する ByRef パラメータ</param>
    ''' <returns>ウィンドウプロシージャ用の結果</returns>
    ''' <remarks></remarks>
    Private Function WndHookProc(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr
        Try
            ' 532 is WM_SIZING; lParam points to the proposed window rectangle and wParam names
            ' the edge being dragged.
            If msg = 532 Then
                ' サイズ中なら
                Dim rect As Common.Form.RECT = Marshal.PtrToStructure(lParam, GetType(Common.Form.RECT))
                Select Case wParam.ToInt32
                    ' For left or right edge drags the width leads: a 1600-pixel width sets the
                    ' bottom 900 below the top.
                    Case 1, 2
                        ' 左右であれば
                        rect.bottom = rect.top + CInt(HEIGHT_RATIO * (rect.right - rect.left) / WIDTH_RATIO) ' 高さを幅から計算
                    ' For top or bottom edge drags the height leads: a 900-pixel height sets the
                    ' right edge 1600 from the left.
                    Case 3, 6
                        ' 上下であれば
                        rect.right = rect.left + CInt(WIDTH_RATIO * (rect.bottom - rect.top) / HEIGHT_RATIO) ' 幅を高さから計算
                    Case 8
                        ' 右下であれば
                        rect.bottom = rect.top + CInt(HEIGHT_RATIO * (rect.right - rect.left) / WIDTH_RATIO) ' 高さを幅から計算
                    ' Top-left corner: the right edge stays fixed and the left edge moves so the
                    ' width follows the height. Other wParam values, such as 5 and 7, leave the
                    ' rectangle as dragged.
                    Case 4
                        ' 左上であれば
                        rect.left = rect.right - CInt(WIDTH_RATIO * (rect.bottom - rect.top) / HEIGHT_RATIO) ' 幅を高さから計算
                End Select
                ' Writing the rectangle back makes Windows use the adjusted size; handled is never
                ' set and the default IntPtr is returned, so WPF still processes the message.
                Marshal.StructureToPtr(rect, lParam, True)
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.AccessToCategoryMaintenance, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' バインドしているデータが切り替わったときに呼ばれる処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">実行イベント</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub POCTReserveDataView_DataContextChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        ' The wait cursor is set before Try so that Finally always clears it, even after an error.
        Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait
        Try

            Dim DataToDisplay As BGDataUnit = TryCast(DataContext, BGDataUnit)
            ' A DataContext that is not a BGDataUnit is ignored, and the view model keeps its
            ' previous unit.
            If DataToDisplay IsNot Nothing Then
                _ViewModel.DataUnit = DataToDisplay

                '登録ボタンにフォーカスをあてる
                If btnRegist.IsEnabled = True Then
                    btnRegist.Focus()
                End If

            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.AccessToCategoryMaintenance, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        Finally
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' XAMLにバインドしたKeyDownイベントを定義します
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Enterキー押下時に登録ボタンにフォーカスを当てます
    ''' </remarks>
    Private Sub POCTReserveDataView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.Key

                ' ENTERキー押下  
                Case Key.Enter

                    ' Enter is consumed only when the register button is enabled; otherwise the
                    ' key passes on to the focused control.
                    If btnRegist.IsEnabled() Then
                        btnRegist.Focus()
                        e.Handled = True
                        Exit Sub
                    End If

            End Select

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.AccessToCategoryMaintenance, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try

    End Sub

    Private Sub lblTitleSerial_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles lblTitleSerial.MouseLeftButtonDown
        Try
            ' The WinForms ModifierKeys property reads the keyboard state at click time; Ctrl and
            ' Alt must both be held.
            If ((System.Windows.Forms.Control.ModifierKeys And Forms.Keys.Control) = Forms.Keys.Control AndAlso _
                (System.Windows.Forms.Control.ModifierKeys And Forms.Keys.Alt) = Forms.Keys.Alt) Then                                'Ctrlキーを押しながらマウスクリック＆Alt

                ' The two delete grids are only ever made visible here; nothing in this window
                ' hides them again.
                grdIsAllReserveDelete.Visibility = Windows.Visibility.Visible
                grdIsAllAlertDelete.Visibility = Windows.Visibility.Visible

            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.AccessToCategoryMaintenance, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

#End Region

End Class
