' Shows a BGDataUnit in a window that keeps a 16:9 shape. The constructor applies the display
' mode, restores the saved size, position and state, then binds GridBase to a new view model. When
' the window's own DataContext later receives a BGDataUnit, it is handed to that view model; on
' closing, its DataList is cleared unless the view model reports the save button was used. A
' WM_SIZING hook, installed only when the size-variable flag is not "0", reshapes the rectangle
' being dragged, and the SizeChanged handler snaps back any other height drift. Errors in the
' handlers are logged, not rethrown.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Interop

''' <summary>
''' OrderReserveDataView.xaml の相互作用ロジック
''' </summary>
Public Class OrderReserveDataView
    ''= 定数定義
    ''クラス名
    Private Const CLASS_NAME As String = "OrderReserveDataView"
    ''ワイドサイズ
    Private Const WIDTH_RATIO As Double = 16.0#
    ''ハイトサイズ
    Private Const HEIGHT_RATIO As Double = 9.0#

    ''= フィールド定義
    ''ウィンドウサイズ可変フラグ
    Private SizeVariableFlg As String
    ''メッセージ管理クラス
    Private Messager As New KeyMessage
    ''ビューモデル
    Private _ViewModel As OrderReserveDataViewModel

#Region "初期処理"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDisplayMode As Common.DataInfDisplayModeDao.InfDisplayMode)

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' すべての初期化を InitializeComponent() 呼び出しの後で追加します。
        ExSMBG.Display.SetDisplayMode(Me, prmDisplayMode)
        ''位置情報保存・連動フラグが立っていない場合または、
        ''対象メニューの位置情報を保持していない場合は処理をしない。
        If prmDisplayMode.PositionSaveFlg <> "0" AndAlso Common.Form.IsLoadFormInfo(Me) Then
            Dim prmSize As System.Drawing.Size    'サイズ設定値を受け取るための変数
            Dim prmLocation As Collections.Specialized.StringCollection 'ウィンドウ座標を受け取るための変数

            ''ウィンドウサイズ取得
            prmSize = My.Settings.MENU_SIZE
            ' A negative stored height means no saved size, so only the height is derived from the
            ' current width: width 1600 gives height 900.
            If prmSize.Height < 0 Then
                Me.Height = CInt(HEIGHT_RATIO * Me.Width / WIDTH_RATIO)
            Else
                Me.Height = CDbl(prmSize.Height)
                Me.Width = CDbl(prmSize.Width)
            End If

            ''ウィンドウ座標取得
            prmLocation = My.Settings.MENU_LOCATION
            ' The location is applied only when at least two entries exist, read as left then top.
            If Not prmLocation Is Nothing AndAlso prmLocation.Count > 1 Then
                Me.Left = CDbl(prmLocation(0))
                Me.Top = CDbl(prmLocation(1))
            End If

            ''ウィンドウステータス　取得
            If My.Settings.MENU_STATE <> "" Then
                ' The stored text is converted to a WindowState; an empty setting leaves the
                ' default state.
                Me.WindowState = CType(My.Settings.MENU_STATE, WindowState)
            End If
        End If

        ''ウィンドウサイズ可変フラグの設定
        SizeVariableFlg = prmDisplayMode.SizeVariableFlg

        ''ビューモデル作成
        _ViewModel = New OrderReserveDataViewModel()
        ' GridBase binds to the view model, while the window's own DataContext stays free to
        ' receive the data unit handled in DataContextChanged.
        GridBase.DataContext = _ViewModel

    End Sub

#End Region

#Region "画面イベント"
    ''' <summary>
    ''' 閉じる処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub POCTDataView_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Unless the view model reports the save button was used, the data unit's DataList is
            ' dropped on close; closing itself is never cancelled here.
            If _ViewModel.IsSaveBtn = False Then
                _ViewModel.DataUnit.DataList = Nothing
            End If
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.E, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' サイズ変更後イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainWindow_SizeChanged(sender As System.Object, e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' Height may drift between 8/16 and 10/16 of the width before being snapped to 9/16:
            ' at width 1600, heights 800 to 1000 are kept and 1100 becomes 900. This catches
            ' changes the WM_SIZING hook does not shape, such as the corners it leaves alone or
            ' any resize when the hook is off.
            If Me.Height < (Me.Width / WIDTH_RATIO * 8.0#) Or Me.Height > (Me.Width / WIDTH_RATIO * 10.0#) Then
                Me.Height = Me.Width / WIDTH_RATIO * HEIGHT_RATIO
            End If
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.E, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' ウィンドウサイズ変更のためにフックを仕掛ける
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnSourceInitialized(ByVal e As System.EventArgs)
        ' A flag of "0" leaves the window without the hook, so drags are corrected only afterwards
        ' by SizeChanged.
        If SizeVariableFlg = "0" Then Exit Sub

        ''my codeここから--------------------
        Dim src As HwndSource = DirectCast(System.Windows.PresentationSource.FromVisual(Me), HwndSource)
        ' The hook sees every message sent to this window; WndHookProc acts only on WM_SIZING.
        src.AddHook(New HwndSourceHook(AddressOf Me.WndHookProc))
        ''my codeここまで--------------------
    End Sub

    ''' <summary>
    ''' フックプロシージャ
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <param name="msg"></param>
    ''' <param name="wParam"></param>
    ''' <param name="lParam"></param>
    ''' <param name="handled"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function WndHookProc(ByVal hwnd As IntPtr, ByVal msg As Integer, _
                                 ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr
        Const WM_SIZING As Integer = &H214


        ' For WM_SIZING, lParam points to the screen rectangle being dragged and wParam names the
        ' dragged edge; changing that rectangle changes the size Windows applies.
        If (msg = WM_SIZING) Then
            Dim position As Common.Form.RECT = DirectCast(Marshal.PtrToStructure(lParam, GetType(Common.Form.RECT)), Common.Form.RECT)
            Select Case wParam.ToInt32
                'WMSZ_LEFT, WMSZ_RIGHT
                Case 1, 2
                    ' Side drags set the height from the dragged rectangle's width. At width 1600,
                    ' bottom becomes top + 900.
                    position.bottom = position.top + CInt(HEIGHT_RATIO * (position.right - position.left) / WIDTH_RATIO)
                    'WMSZ_TOP, WMSZ_BOTTOM
                Case 3, 6
                    ' Top or bottom drags set the width from the dragged height, keeping the left
                    ' edge fixed.
                    position.right = position.left + CInt(WIDTH_RATIO * (position.bottom - position.top) / HEIGHT_RATIO)
                    'WMSZ_BOTTOMRIGHT
                Case 8
                    ' Bottom-right drags follow the width, like the side drags.
                    position.bottom = position.top + CInt(HEIGHT_RATIO * (position.right - position.left) / WIDTH_RATIO)
                    'WMSZ_TOPLEFT
                Case 4
                    ' Top-left drags follow the height and move the left edge so the right edge
                    ' stays put: a height of 900 gives left = right - 1600.
                    position.left = position.right - CInt(WIDTH_RATIO * (position.bottom - position.top) / HEIGHT_RATIO)
            End Select
            ' The rectangle is written back for every WM_SIZING, so edges not listed pass through
            ' unchanged. handled stays False and IntPtr.Zero is returned, so WPF still processes
            ' the message.
            Marshal.StructureToPtr(position, lParam, True)
        End If

    End Function

    ''' <summary>
    ''' DataContext変化時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OrderReserveDataView_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' The wait cursor covers the hand-off, and the Finally clears it even on error.
        Mouse.OverrideCursor = Cursors.Wait

        Try
            ''DataContextからアイテムデータモデルを取得する
            Dim DataContext As POCTDataDao.BGDataUnit = TryCast(Me.DataContext, POCTDataDao.BGDataUnit)
            ' A DataContext of any other type, or Nothing, is ignored, and the view model keeps
            ' its previous DataUnit.
            If DataContext IsNot Nothing Then
                ''取得したアイテムデータモデルをViewModelに設定
                _ViewModel.DataUnit = DataContext

                ' Focus goes to the register button only when it is enabled.
                If btnRegist.IsEnabled = True Then
                    btnRegist.Focus()
                End If
            End If
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.E, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call Common.Log.AddErrLog(ex, "")
        Finally
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' 画面上でのキーダウン操作（Enterボタンを押した）時のイベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OrderReserveDataView_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.Key
                Case Key.Enter
                    If btnRegist.IsEnabled = True Then
                        btnRegist.Focus()
                        ' Marking Enter handled stops it reaching other handlers once focus has
                        ' moved to the register button; when the button is disabled, Enter passes
                        ' through.
                        e.Handled = True
                    End If
            End Select

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.E, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' シリアル番号表示ラベルマウスクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblTitleSerial_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles lblTitleSerial.MouseLeftButtonDown
        Try
            ' Both Ctrl and Alt must be held, read from the Windows Forms modifier state rather
            ' than the WPF event. The two delete grids are then shown, and nothing here hides them
            ' again.
            If (Forms.Control.ModifierKeys And Forms.Keys.Control) = Forms.Keys.Control AndAlso _
               (Forms.Control.ModifierKeys And Forms.Keys.Alt) = Forms.Keys.Alt Then
                grdIsAllOrderDelete.Visibility = Windows.Visibility.Visible
                grdIsSameOrderDelete.Visibility = Windows.Visibility.Visible
            End If

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.E, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call Common.Log.AddErrLog(ex, "")
        End Try

    End Sub
#End Region

End Class
