' Code-behind for a window that edits a set of measurement data. It restores a saved size and
' position, keeps the window near a 16:9 shape, and hands a POCTDataDao.BGDataUnit that arrives as
' the window's DataContext to its OrderDataViewModel. The view model is bound to GridBase rather
' than to the window, so the window's own DataContext stays free for the incoming data unit.
' Closing without a save asks for confirmation and discards the data list if the user agrees.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.ComponentModel

Imports LogLib
Partial Public Class OrderDataView

    Inherits System.Windows.Window

    Private Const CLASS_NAME As String = "OrderDataView"

    Private Const WIDTH_RATIO As Double = 16
    Private Const HEIGHT_RATIO As Double = 9

    ''' <summary>
    ''' Copied from the display mode in the constructor and read in OnSourceInitialized, which runs
    ''' later; "0" means no aspect-ratio hook is installed.
    ''' </summary>
    Dim SizeVariableFlg As String

    Private Messager As New KeyMessage
    Private _ViewModel As OrderDataViewModel

    Public Sub New(ByVal prmDisplayMode As Common.DataInfDisplayModeDao.InfDisplayMode)
        MyBase.New()
        InitializeComponent()
        '共通設定
        Call ExSMBG.Display.SetDisplayMode(Me, prmDisplayMode)

        '位置・サイズ保存フラグ
        If prmDisplayMode.PositionSaveFlg <> "0" Then
            ''位置・サイズ保存有の場合(隠れるメニュー用ウィンドウ)
            ''初回起動時、画面サイズがMISAラインを変更していれば保存しない
            Dim blLoadFormInfo As Boolean = Common.Form.IsLoadFormInfo(Me)
            ' Saved geometry is applied only when Common.Form.IsLoadFormInfo allows it; otherwise
            ' the current size and position stay.
            If blLoadFormInfo Then
                Dim clsSize As System.Drawing.Size
                Dim clsLocate As Collections.Specialized.StringCollection

                clsSize = My.Settings.MENU_SIZE
                ' A negative saved height means no saved size: the height is derived as 9/16 of
                ' the current width, so width 1280 gives 720, and the width is left unchanged.
                If clsSize.Height < 0 Then
                    Me.Height = CInt(9 * Me.Width / WIDTH_RATIO)
                Else
                    Me.Height = clsSize.Height
                    Me.Width = clsSize.Width
                End If

                clsLocate = My.Settings.MENU_LOCATION
                If clsLocate IsNot Nothing Then
                    ' The location needs at least two entries, left then top; shorter lists are
                    ' ignored.
                    If clsLocate.Count > 1 Then
                        Me.Left = clsLocate(0)
                        Me.Top = clsLocate(1)
                    End If
                End If

                If My.Settings.MENU_STATE <> "" Then
                    Me.WindowState = My.Settings.MENU_STATE
                End If
            End If

        End If
        SizeVariableFlg = prmDisplayMode.SizeVariableFlg
        _ViewModel = New OrderDataViewModel
        ' The window's own DataContext is left for the data unit handled in
        ' OrderDataView_DataContextChanged.
        GridBase.DataContext = _ViewModel
    End Sub

    ''' <summary>
    ''' 保存ボタンの押下フラグがセットされていない場合、確認メッセージを表示
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub OrderDataView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Without a save, answering Yes to message Q037 clears the view model's data list and
            ' lets the window close, and any other answer cancels the close. After a save, the
            ' window closes without asking.
            If Not _ViewModel.IsSaveBtn Then
                Dim rtn As System.Windows.Forms.DialogResult = Messager.Show("Q037")
                If rtn = System.Windows.Forms.DialogResult.Yes Then
                    _ViewModel.DataUnit.DataList = Nothing
                Else
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Form_ApplicationException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex)
        End Try

    End Sub

    Private Sub MainWindow_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' Keeps the height between 8/16 and 10/16 of the width and snaps it to 9/16 when it
            ' falls outside. For example, width 1600 allows heights from 800 to 1000, and a height
            ' of 1100 becomes 900.
            If Me.Height < ((Me.Width / WIDTH_RATIO) * 8) Or Me.Height > ((Me.Width / WIDTH_RATIO) * 10) Then
                Me.Height = (Me.Width / WIDTH_RATIO) * HEIGHT_RATIO
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Form_ApplicationException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex)
        End Try
    End Sub

    Protected Overrides Sub OnSourceInitialized(ByVal e As System.EventArgs)
        ' With SizeVariableFlg "0" no hook is added, so only the SizeChanged check limits the
        ' shape.
        If SizeVariableFlg = "0" Then Exit Sub
        Dim mySource As HwndSource = TryCast(PresentationSource.FromVisual(Me), HwndSource)
        mySource.AddHook(New HwndSourceHook(AddressOf WndHookProc))
    End Sub

    Private Function WndHookProc(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, _
                                 ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr


        ' The hook leaves handled False and returns zero, so the message still goes through normal
        ' processing, now with the edited rectangle.
        If msg = &H214 Then
            ''0x0214がWM_SIZINGメッセージ

            'Struct RECT構造体にマーシャリング
            'RECT構造体 ： http://msdn.microsoft.com/ja-jp/library/cc410792.aspx
            Dim Rect As Common.Form.RECT = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(lParam, GetType(Common.Form.RECT)), Common.Form.RECT)

            ' wParam gives the edge or corner being dragged, and lParam points to the proposed
            ' window rectangle, which is rewritten in place. Codes without a case, such as 5 and
            ' 7, keep the dragged rectangle.
            Select Case wParam.ToInt32

                ' Height follows the dragged width at 9:16. For example, width 800 gives bottom =
                ' top + 450.
                Case 1, 2
                    ''0x0001がWMSZ_LEFT 、0x0002がWMSZ_RIGHT
                    ''xを固定して幅をリサイズしている最中
                    ''bottomをtopに追加する
                    Rect.bottom = Rect.top + CInt(9 * (Rect.right - Rect.left) / 16)

                ' Width follows the dragged height at 16:9. For example, height 450 gives right =
                ' left + 800.
                Case 3, 6
                    ''0x0003がWMSZ_TOP、0x0006がWMSZ_TOPRIGHT
                    ''yを固定して高さをリサイズしている最中
                    ''rightをleftに16/9を掛けた値を追加する
                    Rect.right = Rect.left + CInt(16 * (Rect.bottom - Rect.top) / 9)

                ' Code 8 rebuilds the height from the unchanged width; for example, width 800
                ' keeps bottom at top + 450.
                Case 8
                    ''0x0008がWMSZ_BOTTOM
                    ''yを固定して高さをリサイズしている最中
                    ''bottomをtopに16/9を掛けた値を追加する
                    Rect.bottom = Rect.top + CInt(9 * (Rect.right - Rect.left) / 16)


                ' The right edge stays put and the left edge moves, so the width becomes 16/9 of
                ' the dragged height.
                Case 4
                    ''0x0004がWMSZ_BOTTOMLEFT、0x0005がWMSZ_BOTTOMRIGHT
                    ''xを固定して幅をリサイズしている最中
                    ''leftをbottomに16/9をかけた値を追加する
                    Rect.left = Rect.right - CInt(16 * (Rect.bottom - Rect.top) / 9)


            End Select

            'Struct RECT構造体をアンマーシャリング
            System.Runtime.InteropServices.Marshal.StructureToPtr(Rect, lParam, True)
        End If
    End Function

    Private Sub OrderDataView_DataContextChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        Mouse.OverrideCursor = Cursors.Wait
        Try

            ' Only a BGDataUnit is accepted; any other context, including Nothing, leaves the view
            ' model's data as it was.
            Dim data As POCTDataDao.BGDataUnit = TryCast(Me.DataContext, POCTDataDao.BGDataUnit)

            If data IsNot Nothing Then
                _ViewModel.DataUnit = data
                If btnRegist.IsEnabled Then
                    btnRegist.Focus()
                End If
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Form_ApplicationException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex)
        Finally
            Mouse.OverrideCursor = Nothing
        End Try

    End Sub
    Private Sub OrderDataView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.Key
                Case Key.Enter
                    ' Enter only moves focus to the register button without pressing it, and is
                    ' marked handled so it goes no further; when the button is disabled, Enter
                    ' passes through.
                    If btnRegist.IsEnabled Then

                        btnRegist.Focus()
                        e.Handled = True
                    End If

            End Select
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Form_ApplicationException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex)
        End Try
    End Sub
End Class
