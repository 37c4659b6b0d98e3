' Window for the POCT data screen: the constructor applies the display mode, optionally restores
' saved size, position and state, then creates a POCTDataViewModel bound to GridBase. When the
' window's own DataContext is set to a BGDataUnit, that unit is handed to the view model, while
' GridBase keeps the view model as its context. Resizing is held near 16:9 in two ways: a
' WM_SIZING hook adjusts the dragged rectangle when the size-variable flag is not "0", and the
' SizeChanged handler snaps the height back whenever the ratio drifts out of range. Closing
' without the save button asks for confirmation and drops the data list on Yes.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Input

Partial Public Class POCTDataView
    Inherits Window

    '/// *****************************************************************
    '/// * 各クラス名
    '/// *****************************************************************
    Private Const CLASS_NAME As String = "POCTDataView"

    ''' <summary>
    ''' Aspect ratio shared by the constructor, the resize hook and the SizeChanged check.
    ''' </summary>
    Private Const WIDTH_RATIO As Double = 16
    Private Const HEIGHT_RATIO As Double = 9

    ''' <summary>
    ''' Display-mode flag; "0" means no resize hook is installed.
    ''' </summary>
    Private SizeVariableFlg As String
    Private Messager As New KeyMessage
    Dim _ViewModel As POCTDataViewModel

    Sub New(ByVal prmDisplayMode As Common.DataInfDisplayModeDao.InfDisplayMode)
        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Call ExSMBG.Display.SetDisplayMode(Me, prmDisplayMode)

        '退避した位置で描画する
        If prmDisplayMode.PositionSaveFlg <> "0" Then
            ' Saved geometry is restored only when position saving is on and IsLoadFormInfo allows
            ' it.
            If Common.Form.IsLoadFormInfo(Me) Then
                Dim size As System.Drawing.Size
                size = My.Settings.MENU_SIZE
                ' A negative saved height means no usable size, so height is derived from width,
                ' e.g. width 1600 gives 900.
                If size.Height < 0 Then
                    Me.Height = CInt(HEIGHT_RATIO * Me.Width / WIDTH_RATIO)
                Else
                    Me.Height = CDbl(size.Height)
                    Me.Width = CDbl(size.Width)
                End If

                Dim loc As System.Collections.Specialized.StringCollection = My.Settings.MENU_LOCATION
                ' Needs at least two entries, read as left then top.
                If Not loc Is Nothing AndAlso loc.Count > 1 Then
                    Me.Left = CDbl(loc(0))
                    Me.Top = CDbl(loc(1))
                End If

                If My.Settings.MENU_STATE <> "" Then
                    ' The state is stored as the integer text of a WindowState value.
                    Me.WindowState = CType(CInt(My.Settings.MENU_STATE), WindowState)
                End If
            End If
        End If

        ' Kept for OnSourceInitialized, which runs after the constructor and decides whether to
        ' install the hook.
        SizeVariableFlg = prmDisplayMode.SizeVariableFlg

        '// ViewModelの作成
        _ViewModel = New POCTDataViewModel

        '// Windowに対してVMをバインド
        GridBase.DataContext = _ViewModel
    End Sub

    '****************************************************************************
    '*　機能：閉じるボタン押下時確認画面表示
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private Sub POCTDataView_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            'OKボタン押下していない場合、確認画面表示
            If Not _ViewModel.IsSaveBtn Then
                ' Any answer other than Yes cancels the close.
                Dim result = Messager.Show("Q037")
                If result <> Forms.DialogResult.Yes Then
                    e.Cancel = True
                    Return
                End If
                ' On Yes the unit's data list is cleared so unsaved rows are dropped; when
                ' IsSaveBtn is set the window closes with no prompt.
                _ViewModel.DataUnit.DataList = Nothing
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    '****************************************************************************
    '*　機能：SizeChangedイベントハンドラ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private Sub MainWindow_SizeChanged(ByVal sender As System.Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' Allowed band is 8/16 to 10/16 of the width, e.g. width 1600 allows 800 to 1000;
            ' outside it height becomes 900, which lies inside the band, so the nested SizeChanged
            ' stops.
            If Me.Height < Me.Width / WIDTH_RATIO * 8 Or Me.Height > Me.Width / WIDTH_RATIO * 10 Then
                Me.Height = Me.Width / WIDTH_RATIO * 9
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    '****************************************************************************
    '*　機能：SizeChangedイベント制御用（SizeVariableFlgで制御）
    '*　引数：
    '*　戻値：
    '*****************************************************************************
    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        Try
            '//可変サイズでない場合
            If SizeVariableFlg = "0" Then
                ' Without the hook only the SizeChanged snap keeps the ratio.
                Exit Sub
            End If

            '//可変サイズのフックプロシージャを追加
            Dim src As HwndSource = DirectCast(PresentationSource.FromVisual(Me), HwndSource)
            ' The hook sees every window message; only WM_SIZING is changed and handled stays
            ' False, so default processing continues.
            src.AddHook(New HwndSourceHook(AddressOf WndHookProc))
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    '****************************************************************************
    '*　機能：Windowフックプロシージャ / Window Message Hook Procedure
    '*　引数：
    '*　戻値：
    '*****************************************************************************
    Private Function WndHookProc(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr
        Try
            'Window Message定数
            Const WM_SIZING As Integer = 532

            'リサイズ中のメッセージか確認する
            If msg = WM_SIZING Then

                ''RECTをManaged用の「Common.Form.vb」に用意した構造体に置き換え
                Dim rc As Common.Form.RECT = CType(Marshal.PtrToStructure(lParam, GetType(Common.Form.RECT)), Common.Form.RECT)
                ' The other dimension is derived from the rectangle being dragged (in pixels),
                ' not from the window's current Width or Height. For example, width 1280 gives height
                ' 720. The top-right (5) and bottom-left (7) corners are not adjusted here and
                ' are left to the SizeChanged check.
                Select Case wParam.ToInt32()

                    ''//Top,Bottom Wndow size Fix
                    Case 1, 2 'WMSZ_LEFT, WMSZ_RIGHT
                        rc.bottom = rc.top + CInt(HEIGHT_RATIO * (rc.right - rc.left) / WIDTH_RATIO)

                        ''//Left,Right Window size Fix
                    Case 3, 6 'WMSZ_TOP, WMSZ_BOTTOM
                        ' Dragging the top or bottom edge recomputes the width instead, e.g.
                        ' height 720 gives width 1280.
                        rc.right = rc.left + CInt(WIDTH_RATIO * (rc.bottom - rc.top) / HEIGHT_RATIO)

                    Case 8 'WMSZ_BOTTOMRIGHT
                        rc.bottom = rc.top + CInt(HEIGHT_RATIO * (rc.right - rc.left) / WIDTH_RATIO)

                    Case 4 'WMSZ_TOPLEFT
                        ' The top-left corner keeps the right edge fixed and moves the left edge
                        ' to fit the height.
                        rc.left = rc.right - CInt(WIDTH_RATIO * (rc.bottom - rc.top) / HEIGHT_RATIO)

                    Case Else
                End Select
                '//RECTの値を反映する
                Marshal.StructureToPtr(rc, lParam, True)
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try

    End Function

    '****************************************************************************
    '*　機能：contentしたBGDataUnitをカスタマイズ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private Sub POCTDataView_DataContextChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' The wait cursor is cleared in Finally, even when an exception is logged.
        Mouse.OverrideCursor = Cursors.Wait
        Try
            ' A DataContext that is not a BGDataUnit, or Nothing, is ignored and the view model
            ' keeps its previous unit.
            Dim Item As POCTDataDao.BGDataUnit = TryCast(DataContext, POCTDataDao.BGDataUnit)

            If Not Item Is Nothing Then
                _ViewModel.DataUnit = Item
                ' Focus moves to the register button only when it is enabled.
                If btnRegist.IsEnabled Then
                    btnRegist.Focus()
                End If
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        Finally
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub


    '****************************************************************************
    '*　機能：キー押下イベント
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private Sub POCTDataView_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case (e.Key)
                ' Enter is consumed only when the register button is enabled; otherwise it reaches
                ' the focused control as usual.
                Case Key.Enter
                    If btnRegist.IsEnabled Then
                        btnRegist.Focus()
                        e.Handled = True
                    End If
            End Select
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

End Class
