' Lets an operator enter or pick a user ID, shows the matching name, and then writes that ID and
' name onto every not-yet-authenticated record in the shared POCTCommon data list. The caller
' passes a master record and a data object through SetData. Every path that changes the ID or name
' ends in SetCtrlEnable, so one set of rules decides the message, the name color and whether
' Register is enabled. The IsFormClose flag links the button handlers to the Closing and Closed
' events. A one-second timer pulls focus back to the ID box while this window is in the
' foreground, and it is paused while a child dialog is open.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading

Partial Public Class CalcUserRegist
    Inherits Window

    ''' <summary>
    ''' Name written as the source of every action log entry from this window.
    ''' </summary>
    Private Const CLASS_NAME As String = "CalcUserRegist"

    Private Messager As KeyMessage
    Private POCTCom As POCTCommon

    '引数
    Private POCTMasterRec As Common.DataInfPOCTMasterDao.Record
    Private PoctData As POCTDataDao

    ''' <summary>
    ''' True while a close counts as the user closing the window: Closing then asks for confirmation
    ''' and Closed reopens the POCT view. Button handlers set it to False before calling Close so
    ''' neither step runs a second time.
    ''' </summary>
    Private IsFormClose As Boolean
    ''' <summary>
    ''' ID last returned by the search dialog. The lost-focus lookup is skipped while the box still
    ''' holds this value, so a name picked from the list is not replaced. While it is empty the
    ''' check does not apply.
    ''' </summary>
    Private befSearchUserId As String

    ''' <summary>
    ''' Ticks every second from construction. It is stopped when the window closes and paused around
    ''' child dialogs.
    ''' </summary>
    Private _timer As DispatcherTimer

    Public Sub New()
        InitializeComponent()
        POCTCom = New POCTCommon       '共通処理クラス
        Messager = New KeyMessage
        IsFormClose = True
        befSearchUserId = String.Empty
        '操作状態監視タイマーを開始
        Me._timer = New DispatcherTimer
        Me._timer.Interval = New TimeSpan(0, 0, 1)
        AddHandler Me._timer.Tick, AddressOf Me.TimerTick
        Me._timer.Start()
    End Sub

    ''' <summary>
    ''' Call before showing the window: BtnRegist_Click reads POCTMasterRec.NameCheckUseKbn and
    ''' passes PoctData to the NG check. SetCtrlEnable then sets the first message and button state
    ''' from the current text boxes.
    ''' </summary>
    Public Sub SetData(ByVal prmPOCTMasterRec As Common.DataInfPOCTMasterDao.Record, _
                       ByVal prmPoctDataDao As POCTDataDao)
        'ポインタ
        POCTMasterRec = prmPOCTMasterRec
        PoctData = prmPoctDataDao
        SetCtrlEnable()
    End Sub

    ''' <summary>
    ''' The timer is stopped first so no tick runs against a closed window. The POCT view is
    ''' reopened only for closes that no button started.
    ''' </summary>
    Private Sub CalcUserRegist_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            Me._timer.Stop()
            If IsFormClose Then
                'POCT検査画面を再表示、上位許可画面を表示
                POCTCom.PoctViewOpen()
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Covers closes not started by a button. Any answer other than Yes cancels the close.
    ''' </summary>
    Private Sub CalcUserRegist_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If IsFormClose Then
                '画面クロース前にメッセージにて確認
                If Not Messager.Show("Q035", My.Application.Resources.Item("TitleCalcUserRegist")) = System.Windows.Forms.DialogResult.Yes Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enter with no modifier makes sure the lookup handler is attached before focus moves away.
    ''' Removing before adding keeps repeated Enter presses from piling up extra subscriptions from
    ''' this line.
    ''' </summary>
    Private Sub txtMeasUserId_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtMeasUserId.KeyDown
        Try
            'モディファイヤキーを伴わない場合
            If Keyboard.Modifiers = ModifierKeys.None Then
                '単に"ENTER"キーのみの場合
                If e.Key = Key.Enter Then
                    Dim c = TryCast(sender, UIElement)
                    RemoveHandler c.PreviewLostKeyboardFocus, AddressOf txtMeasUserId_PreviewLostKeyboardFocus
                    AddHandler c.PreviewLostKeyboardFocus, AddressOf txtMeasUserId_PreviewLostKeyboardFocus
                End If
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the typed ID to a name just before the box loses focus. Example: after an ID is
    ''' picked in the search dialog, befSearchUserId equals the text, so this returns and keeps the
    ''' listed name. Otherwise the trimmed ID goes through getConvMeasIdDigit before GetUserName. An
    ''' empty result becomes the "SV not registered data" marker, which SetCtrlEnable shows bold in
    ''' the error color with Register disabled.
    ''' </summary>
    Private Sub txtMeasUserId_PreviewLostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles txtMeasUserId.PreviewLostKeyboardFocus
        Try
            Dim userName As String
            '検索入力IDが前回検索と同一であった場合
            If Not befSearchUserId = String.Empty Then
                If befSearchUserId = txtMeasUserId.Text Then
                    Return
                End If
            End If
            userName = POCTCom.GetUserName(POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text)))
            '名称が無かったら、"SV not registered data"
            If userName = String.Empty Then
                userName = "SV not registered data" 'メッセージ出力のため
            End If
            txtMeasUserName.Text = userName

            SetCtrlEnable()
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks the same question as the Closing handler. On Yes, IsFormClose is cleared first so Close
    ''' skips the second prompt and the reopen in Closed, and PoctViewOpen runs once here.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        Try
            'メッセージ表示
            If Messager.Show("Q035", My.Application.Resources.Item("TitleCalcUserRegist")) = System.Windows.Forms.DialogResult.Yes Then
                'POCT検査画面を再表示、上位許可画面を表示
                IsFormClose = False
                Close()
                POCTCom.PoctViewOpen()
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID3, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' IsFormClose is cleared before Close so no prompt appears. The text box values are still read
    ''' after Close by UpdateMeasUserData. When NameCheckUseKbn is "1" and IsNGData reports NG for
    ''' PoctData, the NG confirmation opens before the POCT view is reopened.
    ''' </summary>
    Private Sub BtnRegist_Click(sender As Object, e As RoutedEventArgs) Handles BtnRegist.Click
        Try
            IsFormClose = False
            Close()

            '測定者データ更新
            UpdateMeasUserData()

            '2015.07.24 名前確認機能に対応
            If POCTMasterRec.NameCheckUseKbn = "1" Then
                If POCTCom.IsNGData(PoctData) Then
                    POCTCom.ConfirmNGDataOpen()
                End If
            End If
            'POCT検査画面を再表示、上位許可画面を表示
            POCTCom.PoctViewOpen()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID3, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' The active window, or Nothing if none is active, becomes the dialog's owner. The current ID
    ''' and name are placed in the shared RetMeasUserId and RetMeasUserName before the modal dialog
    ''' opens. The values copied back afterwards are therefore the same unless the dialog replaces
    ''' them.
    ''' </summary>
    Private Sub BtnSetMeasUser_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnSetMeasUser.Click
        Dim Viewmodel As MeasUserSearchViewModel
        Dim View As MeasUserSearchView

        Try
            '操作状態監視を停止
            Call Me._timer.Stop()
            ' モデルの生成
            Viewmodel = New MeasUserSearchViewModel
            View = New MeasUserSearchView()

            Dim win As Window = (From w In Application.Current.Windows.OfType(Of Window)() Where w.IsActive).SingleOrDefault()
            View.Owner = win

            View.GrdHome.DataContext = Viewmodel

            '2014/09/09 一覧より選択された場合の設定（呼び出し元にて画面オープン前に設定）
            POCTMng.MeasUserSearchViewModel.RetMeasUserId = txtMeasUserId.Text
            POCTMng.MeasUserSearchViewModel.RetMeasUserName = txtMeasUserName.Text

            View.ShowDialog()

            '2014/09/09 一覧より選択された場合の設定
            txtMeasUserId.Text = POCTMng.MeasUserSearchViewModel.RetMeasUserId
            txtMeasUserName.Text = POCTMng.MeasUserSearchViewModel.RetMeasUserName

            '検索入力IDを退避（ディフォーカス後に再検索の対応）
            befSearchUserId = txtMeasUserId.Text

            SetCtrlEnable()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID3, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, False)
        Finally
            ''操作状態監視を再開
            Me._timer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Changes only records whose MeasUserAuthType is NO; records already authenticated keep their
    ''' user. Each changed record gets the entered name, the converted ID in CalcUserId, and auth
    ''' set to OK. Its edit button type is then recomputed from the patient auth and the new user
    ''' auth.
    ''' </summary>
    Private Sub UpdateMeasUserData()
        For i As Integer = 0 To POCTCommon.CommonDataUnit.DataList.Count - 1
            With POCTCommon.CommonDataUnit.DataList(i)
                '測定者が未認証の場合のみ
                If (.MeasUserAuthType = Structures.POCTAuthType.NO) Then
                    .MeasUserName = txtMeasUserName.Text
                    .CalcUserId = POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text))
                    .MeasUserAuthType = Structures.POCTAuthType.OK
                    .MeasUserAuth = "OK"
                    '2014.05.04 端末許可（未登録）の場合に対応
                    .EditBtnType = POCTCom.GetEditBtnType(.PatientAuthType, .MeasUserAuthType)
                    ' A recomputed type of None is still turned into OK, so every record changed
                    ' here leaves with an edit button type other than None.
                    If (.EditBtnType = Structures.EditBtnType.None) Then
                        .EditBtnType = Structures.EditBtnType.OK
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Decides the message, the name's brush and weight, and whether Register is enabled, all from
    ''' the two text boxes. The defaults are the scan prompt, white text, normal weight and Register
    ''' disabled. A name equal to a marker text keeps Register disabled and gets a resource brush in
    ''' bold. Any other name text, an empty one included, enables Register and shows the register
    ''' prompt.
    ''' </summary>
    Private Sub SetCtrlEnable()
        Dim msg As String = "Scan HCP ID barcode."
        Dim flag As Boolean = False
        Dim brush As System.Windows.Media.SolidColorBrush = Brushes.White

        txtMeasUserName.FontWeight = FontWeights.Normal
        'データの有無
        If Trim(txtMeasUserId.Text) = String.Empty Then
            txtMeasUserId.Text = String.Empty
            txtMeasUserName.Text = String.Empty
        Else
            Select Case Trim(txtMeasUserName.Text)
                Case "Unread data"
                    brush = CType(My.Application.Resources.Item("NODataColor"), System.Windows.Media.SolidColorBrush)
                    txtMeasUserName.FontWeight = FontWeights.Bold
                Case "SV not registered data"
                    brush = CType(My.Application.Resources.Item("ErrDataColor"), System.Windows.Media.SolidColorBrush)
                    txtMeasUserName.FontWeight = FontWeights.Bold
                Case "SV not registered data"
                    brush = CType(My.Application.Resources.Item("NGDataColor"), System.Windows.Media.SolidColorBrush)
                    txtMeasUserName.FontWeight = FontWeights.Bold
                Case Else
                    msg = "Press [Register] button to register this HCP."
                    '2015.03.29
                    flag = True
            End Select
        End If
        Me.txtMsg.Text = msg
        BtnRegist.IsEnabled = flag
        txtMeasUserName.Foreground = brush
    End Sub

    ''' <summary>
    ''' Focus goes to the ID box first and then moves to Register when that button is enabled. A
    ''' window opened with a usable user is then ready for Register.
    ''' </summary>
    Private Sub CalcUserRegist_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Try
            '初期項目設定
            txtMeasUserId.Focus()
            If BtnRegist.IsEnabled Then
                BtnRegist.Focus()
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The registration dialog receives the trimmed ID, blanked when the name shows the "Unread
    ''' data" marker. Its ID and name are copied back only when DialogResult is True. The outer
    ''' Finally restarts the timer even when the inner Catch has handled an error.
    ''' </summary>
    Private Sub BtnRegistMeasUser_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnRegistMeasUser.Click
        Try
            Dim Viewmodel As RegistMeasUserViewModel
            Dim View As RegistMeasUserView

            Try
                '操作状態監視を停止
                Call Me._timer.Stop()

                ' モデルの生成
                Viewmodel = New RegistMeasUserViewModel
                View = New RegistMeasUserView()

                Dim win As Window = (From w In Application.Current.Windows.OfType(Of Window)() Where w.IsActive).SingleOrDefault()
                View.Owner = win

                'MeasUserId
                Dim tempMeasUserId As String = Trim(txtMeasUserId.Text)
                If txtMeasUserName.Text = "Unread data" Then
                    tempMeasUserId = String.Empty
                End If
                Viewmodel.MeasUserId = tempMeasUserId

                View.GrdHome.DataContext = Viewmodel

                View.ShowDialog()

                If View.DialogResult = True Then
                    txtMeasUserId.Text = Viewmodel.MeasUserId
                    txtMeasUserName.Text = Viewmodel.MeasUserName
                    SetCtrlEnable()
                End If

            Catch ex As Exception
                LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID3, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, False)
            End Try

        Finally
            ''操作状態監視を再開
            Call Me._timer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Enter anywhere in the window moves focus to Register when it is enabled. The event is marked
    ''' handled so the key goes no further.
    ''' </summary>
    Private Sub CalcUserRegist_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Try
            '-------------------------------------------------------
            '入力キー[Enter] / ボタン名[Button各種]
            '-------------------------------------------------------
            Select Case e.Key
                Case Key.Enter
                    If Me.BtnRegist.IsEnabled Then
                        Me.BtnRegist.Focus()
                        e.Handled = True    'フォーカスのセットが終了したイベントを終了させる
                    End If
            End Select
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Each tick does something only when IsSetFocusForegroundWindow reports true for this window's
    ''' title.
    ''' </summary>
    Private Sub TimerTick()
        Try
            '呼出し元のFOREGROUND WINDOWS判定
            If Not Common.Process.IsSetFocusForegroundWindow(Me.Title) Then
                '規定タイトルでない場合は、スルー
                Exit Sub
            End If
            'フォーカスセット処理
            Call SetFocusDefault()
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ID1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' 初期フォーカスセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFocusDefault()

        ' Focus on either button is left alone so the timer never pulls it away. Otherwise focus
        ' returns to the ID box, where the next scanned ID will land.
        With Me
            If .BtnCancel.IsFocused Then Exit Sub
            If .BtnRegist.IsFocused Then Exit Sub

            .txtMeasUserId.Focus()
        End With

    End Sub

End Class
