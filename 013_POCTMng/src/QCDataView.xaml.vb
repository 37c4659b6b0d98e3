' Restores the window's saved size and position and keeps it near 16:9, both after each size
' change and, when resizing is enabled, during the drag itself through a WM_SIZING hook. A
' BGQCUnit that the caller sets as the window's DataContext is passed on to the QCDataViewModel.
' Errors in each handler are written to both logs instead of propagating.
Imports System.Runtime.InteropServices
Imports System.Windows.Input
Imports POCTMng.POCTQCDao

''' <summary>
''' QCDataView.xaml の相互作用ロジック
''' </summary>
Partial Public Class QCDataView
    Private Const WIDTH_RATIO As Double = 16
    Private Const HEIGHT_RATIO As Double = 9

    Private SizeVariableFlg As String

    ''' <summary>クラス名</summary>
    Private Const CLASS_NAME As String = "QCDataView"

    'View Model
    Private _ViewModel As QCDataViewModel

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Sub New(ByVal prmDisplayMode As Common.DataInfDisplayModeDao.InfDisplayMode)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ExSMBG.Display.SetDisplayMode(Me, prmDisplayMode)

        'ウィンドウ位置,サイズの復元
        If prmDisplayMode.PositionSaveFlg <> "0" AndAlso Common.Form.IsLoadFormInfo(Me) = True Then
            ' A negative saved height counts as no saved size: the width stays as it is and the
            ' height becomes 9/16 of it, so a width of 1280 gives a height of 720.
            If My.Settings.MENU_SIZE.Height < 0 Then
                Me.Height = CInt(9 * Me.Width / WIDTH_RATIO)
            Else
                Me.Height = My.Settings.MENU_SIZE.Height
                Me.Width = My.Settings.MENU_SIZE.Width
            End If
            Dim Positions As System.Collections.Specialized.StringCollection = My.Settings.MENU_LOCATION
            If Positions IsNot Nothing AndAlso Positions.Count > 1 Then
                Me.Left = CDbl(Positions(0))
                Me.Top = CDbl(Positions(1))
            End If
            If My.Settings.MENU_STATE <> "" Then
                WindowState = CInt(My.Settings.MENU_STATE)
            End If

        End If
        SizeVariableFlg = prmDisplayMode.SizeVariableFlg

        'ViewModel初期化
        _ViewModel = New QCDataViewModel
        ' The view model goes on GridBase rather than on the window, because the window's own
        ' DataContext is later replaced by a BGQCUnit; the grid keeps the view model instead of
        ' inheriting that unit.
        Me.GridBase.DataContext = _ViewModel

    End Sub

    Private Sub MainWindow_SizeChanged(ByVal sender As System.Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' Height is corrected only when it leaves 8/16 to 10/16 of the width. At width 1600
            ' any height from 800 to 1000 is kept, and 1100 is reset to 900, which lies inside the
            ' band, so the repeated SizeChanged stops there.
            If Me.Height < Me.Width / WIDTH_RATIO * 8 Or Me.Height > Me.Width / WIDTH_RATIO * 10 Then
                Me.Height = Me.Width / WIDTH_RATIO * 9
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DefaultID, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub
    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)

        Call MyBase.OnSourceInitialized(e)

        ' With SizeVariableFlg "0" no hook is installed, so a drag resizes freely and only the
        ' SizeChanged band applies.
        If SizeVariableFlg = "0" Then
            Exit Sub
        End If
        ' Windows メッセージのシンク登録
        Dim hWndSource As System.Windows.Interop.HwndSource = System.Windows.Interop.HwndSource.FromVisual(Me)
        hWndSource.AddHook(AddressOf WndHookProc)


    End Sub

    Private Function WndHookProc(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr
        Try
            ' wParam carries the WM_SIZING edge code: 1 left, 2 right, 3 top, 4 top-left, 6
            ' bottom, 8 bottom-right. Dragging the right edge to a width of 1600 sets bottom to
            ' top plus 900. Dragging the top-left corner at a height of 450 moves left to right
            ' minus 800.
            If msg = &H214 Then                                       'サイズの制御 (WM_SIZING)
                Dim dragrc As Common.Form.RECT
                dragrc = CType(Marshal.PtrToStructure(lParam, GetType(Common.Form.RECT)), Common.Form.RECT)
                Dim iDragDirect As Integer = wParam.ToInt32()         'マウスの動かす方向と場所を取得
                If iDragDirect = 1 OrElse iDragDirect = 2 Then        'マウスの移動方向がウィンドウ左辺、右辺の場合
                    dragrc.bottom = dragrc.top + CInt(9 * (dragrc.right - dragrc.left) / WIDTH_RATIO)
                ElseIf iDragDirect = 3 OrElse iDragDirect = 6 Then    'マウスの移動方向がウィンドウ上辺、下辺の場合
                    dragrc.right = dragrc.left + CInt(WIDTH_RATIO * (dragrc.bottom - dragrc.top) / HEIGHT_RATIO)
                ElseIf iDragDirect = 8 Then                           'マウスの移動方向がウィンドウ右下の場合
                    dragrc.bottom = dragrc.top + CInt(9 * (dragrc.right - dragrc.left) / WIDTH_RATIO)
                ElseIf iDragDirect = 4 Then                           'マウスの移動方向がウィンドウ左上の場合
                    dragrc.left = dragrc.right - CInt(WIDTH_RATIO * (dragrc.bottom - dragrc.top) / HEIGHT_RATIO)
                End If
                ' Windows applies the size only after the adjusted rectangle is written back into
                ' lParam. The function returns zero and leaves handled False.
                Marshal.StructureToPtr(dragrc, lParam, True)
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DefaultID, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Function

    Private Sub QCDataView_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        System.Windows.Input.Mouse.OverrideCursor = Cursors.Wait
        Try
            Dim unit As BGQCUnit = TryCast(Me.DataContext, BGQCUnit)
            If unit IsNot Nothing Then
                ' The unit is stored through the view model into QCDataModel.DataUnit. The wait
                ' cursor covers that call, and Finally clears it even when the call throws.
                _ViewModel.DataUnit = unit

                If Me.BtnClose.IsEnabled Then
                    Me.BtnClose.Focus()
                End If
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DefaultID, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        Finally
            System.Windows.Input.Mouse.OverrideCursor = Nothing
        End Try
    End Sub

    Private Sub QCDataView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.Key
                Case Key.Enter
                    If Me.BtnClose.IsEnabled Then
                        Me.BtnClose.Focus()
                        ' Handled is set only when the close button can take focus; while the
                        ' button is disabled, Enter passes on to other handlers.
                        e.Handled = True
                    End If
            End Select
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DefaultID, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub
End Class
