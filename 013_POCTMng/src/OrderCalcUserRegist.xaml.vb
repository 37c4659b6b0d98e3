' Collects the person who did the measurement for a set of orders, then stamps that person onto
' every unauthenticated record in the shared data list before returning to the order view. An ID
' typed or scanned into the ID box is looked up on focus loss, and SetCtrlEnable turns the
' resulting name into colour, prompt text and whether Register is enabled. Two modal dialogs can
' also supply the ID and name: a search view, which exchanges values through shared static
' properties, and a registration view. A one-second timer pulls focus back to the ID box while the
' window is in the foreground, and is stopped while either dialog is open. IsFormClose decides
' whether closing asks for confirmation and reopens the order view.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports LogLib
Imports LogLib.LogWriter
Imports POCTMng.Common
Imports System.Windows.Threading

''' <summary>
''' OrderCalcUserRegist.xaml の相互作用ロジック
''' </summary>
Partial Public Class OrderCalcUserRegist
    Private Const CLASS_NAME As String = "OrderCalcUserRegist"

    Private Messager As KeyMessage
    Private POCTCom As New POCTCommon
    Private POCTMasterRec As Common.DataInfPOCTMasterDao.Record
    Private PoctData As POCTDataDao
    ''' <summary>
    ''' True means the window is being closed some other way than the buttons, so Closing asks Q035
    ''' and Closed reopens the order view; Cancel and Register set it False and open the order view
    ''' themselves.
    ''' </summary>
    Private IsFormClose As Boolean = True
    Private befSearchUserId As String = String.Empty ' 前回検索した測定者ID

    Private _timer As New DispatcherTimer

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

        Messager = New KeyMessage
        ' Ticks once per second; TimerTick may move focus on every tick, so the timer is stopped
        ' around modal dialogs and when the window closes.
        _timer.Interval = New TimeSpan(0, 0, 1)
        AddHandler _timer.Tick, AddressOf TimerTick
        _timer.Start()
    End Sub
    ''' <summary>
    ''' Must run before Register is clicked, because BtnRegist_Click reads
    ''' POCTMasterRec.NameCheckUseKbn and passes PoctData on.
    ''' </summary>
    Public Sub SetData(ByVal prmPOCTMasterRec As POCTMng.Common.DataInfPOCTMasterDao.Record, prmPoctDataDao As POCTDataDao)
        POCTMasterRec = prmPOCTMasterRec
        PoctData = prmPoctDataDao

        SetCtrlEnable()

    End Sub

    Private Sub OrderCalcUserRegist_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Unhooking the tick stops TimerTick from firing against a closed window.
        _timer.Stop()
        RemoveHandler _timer.Tick, AddressOf TimerTick
        Try
            If IsFormClose Then
                POCTCom.OrderViewOpen()
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub OrderCalcUserRegist_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If IsFormClose Then
                ' Any answer other than Yes cancels the close and keeps the window open.
                If Not Messager.Show("Q035", My.Application.Resources("TitleCalcUserRegist")) = System.Windows.Forms.DialogResult.Yes Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub txtMeasUserId_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtMeasUserId.KeyDown
        Try
            If System.Windows.Input.Keyboard.Modifiers = ModifierKeys.None And e.Key = Key.Enter Then
                Dim control As UIElement = TryCast(sender, UIElement)
                ' Removing before adding keeps repeated Enter presses from stacking up more than
                ' one added subscription.
                RemoveHandler control.PreviewLostKeyboardFocus, AddressOf txtMeasUserId_PreviewLostKeyboardFocus
                AddHandler control.PreviewLostKeyboardFocus, AddressOf txtMeasUserId_PreviewLostKeyboardFocus
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub txtMeasUserId_PreviewLostKeyboardFocus(sender As Object, e As System.Windows.Input.KeyboardFocusChangedEventArgs) Handles txtMeasUserId.PreviewLostKeyboardFocus
        Try
            ' Skips the lookup when the text still equals the ID last returned by the search
            ' dialog, so that dialog's name is not overwritten.
            If befSearchUserId <> String.Empty AndAlso befSearchUserId = txtMeasUserId.Text Then
                Return
            End If

            ' The trimmed ID goes through getConvMeasIdDigit before the name lookup;
            ' UpdateMeasUserData stores an ID converted the same way.
            Dim measUserName = POCTCom.GetUserName(POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text)))

            If measUserName = String.Empty Then
                ' An unknown ID gets this marker, which SetCtrlEnable shows in the error colour
                ' with Register disabled.
                measUserName = "SV not registered data"
            End If
            txtMeasUserName.Text = measUserName

            SetCtrlEnable()

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnCancel.Click
        Try
            If Messager.Show("Q035", My.Application.Resources("TitleCalcUserRegist")) = System.Windows.Forms.DialogResult.Yes Then
                ' Cleared before Close so Closing does not ask the same question again and Closed
                ' does not open the order view a second time.
                IsFormClose = False
                Me.Close()
                POCTCom.OrderViewOpen()
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Method, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub BtnRegist_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnRegist.Click
        Try
            ' Cleared before Close for the same reason as in Cancel: there is no confirmation
            ' prompt, and the order view is opened at the end of this method instead.
            IsFormClose = False
            Me.Close()
            UpdateMeasUserData()

            ' With the name-check setting at "1", the NG-data confirmation opens whenever IsNGData
            ' reports NG data, before the order view.
            If POCTMasterRec.NameCheckUseKbn = "1" Then
                If POCTCom.IsNGData(PoctData) = True Then
                    POCTCom.ConfirmNGDataOpen()
                End If
            End If
            POCTCom.OrderViewOpen()

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Method, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Unlike the other handlers, errors here go to the application error message as well
            ' as the action log.
            My.Application.ErrMsg(CLASS_NAME & "." & MethodBase.GetCurrentMethod().Name & " Error:", ex, False)
        End Try
    End Sub

    Private Sub BtnSetMeasUser_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnSetMeasUser.Click
        Try
            _timer.Stop()

            Dim rec As New MeasUserSearchViewModel
            Dim f As New MeasUserSearchView()
            ' Owner is the single active window; SingleOrDefault yields Nothing when no window is
            ' active.
            Dim wnd As Window = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(w) w.IsActive)
            f.Owner = wnd
            f.GrdHome.DataContext = rec
            ' The search view reads and writes these shared static properties, so the current
            ' values are seeded first and read back after the dialog closes, whatever the dialog
            ' result.
            MeasUserSearchViewModel.RetMeasUserId = txtMeasUserId.Text
            MeasUserSearchViewModel.RetMeasUserName = txtMeasUserName.Text
            f.ShowDialog()
            txtMeasUserId.Text = MeasUserSearchViewModel.RetMeasUserId
            txtMeasUserName.Text = MeasUserSearchViewModel.RetMeasUserName
            ' Remembering the returned ID lets the next focus-loss lookup be skipped while the
            ' text is unchanged.
            befSearchUserId = txtMeasUserId.Text

            SetCtrlEnable()

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Method, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        Finally
            _timer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Only records whose MeasUserAuthType is No are changed; records already authenticated keep
    ''' their measurer.
    ''' </summary>
    Private Sub UpdateMeasUserData()
        For i = 0 To POCTCommon.CommonDataUnit.DataList.Count - 1
            Dim rec = POCTCommon.CommonDataUnit.DataList(i)

            If rec.MeasUserAuthType = Structures.POCTAuthType.No Then
                rec.MeasUserName = txtMeasUserName.Text
                rec.CalcUserId = POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text))
                rec.MeasUserAuthType = Structures.POCTAuthType.Ok
                rec.MeasUserAuth = "OK"
                ' The edit-button type is recalculated with the new Ok status; if the result is
                ' None, it falls back to Ok.
                rec.EditBtnType = POCTCom.GetEditBtnTypeOrder(rec.MeasUserAuthType, rec.OrderUnreadFlg, rec.IsExistsOrderNo)
                If rec.EditBtnType = Structures.EditBtnType.None Then
                    rec.EditBtnType = Structures.EditBtnType.Ok
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Starts from the scan prompt with Register disabled and a white name. An ID that is blank
    ''' after trimming (for example "   ") clears both boxes. A name of "Unread data" or "SV not
    ''' registered data" gets a marker colour in bold and keeps Register disabled. Any other
    ''' non-empty name enables Register and shows the confirmation prompt.
    ''' </summary>
    Private Sub SetCtrlEnable()
        Dim msg As String = "測定者IDをバーコードでスキャンしてください"
        Dim isEnabledRegist As Boolean = False
        Dim brush As SolidColorBrush = Brushes.White
        txtMeasUserName.FontWeight = FontWeights.Normal

        If Trim(txtMeasUserId.Text) = String.Empty Then
            txtMeasUserId.Text = String.Empty
            txtMeasUserName.Text = String.Empty
        Else
            Select Case Trim(txtMeasUserName.Text)
                Case "Unread data"
                    brush = CType(My.Application.Resources("NODataColor"), SolidColorBrush)
                    txtMeasUserName.FontWeight = FontWeights.Bold
                Case "SV not registered data"
                    brush = CType(My.Application.Resources("ErrDataColor"), SolidColorBrush)
                    txtMeasUserName.FontWeight = FontWeights.Bold
                Case "SV not registered data"
                    brush = CType(My.Application.Resources("NGDataColor"), SolidColorBrush)
                    txtMeasUserName.FontWeight = FontWeights.Bold
                Case Else
                    msg = "この測定者で登録してよければ、「登録」ボタンを押してください"
                    isEnabledRegist = True
            End Select

        End If

        txtMsg.Text = msg
        BtnRegist.IsEnabled = isEnabledRegist
        txtMeasUserName.Foreground = brush
    End Sub


    Private Sub OrderCalcUserRegist_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Try

            ' Focus goes to the ID box first, then moves to Register when SetData has already
            ' enabled it.
            txtMeasUserId.Focus()

            If BtnRegist.IsEnabled Then
                BtnRegist.Focus()
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub BtnRegistMeasUser_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnRegistMeasUser.Click
        Try
            _timer.Stop()

            Dim rec As New RegistMeasUserViewModel
            Dim f As New RegistMeasUserView()
            Dim wnd As Window = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(w) w.IsActive)
            f.Owner = wnd
            Dim id = Trim(txtMeasUserId.Text)
            ' The "Unread data" marker means the ID box holds no usable ID, so the registration
            ' view opens with an empty ID.
            If txtMeasUserName.Text = "Unread data" Then
                id = String.Empty
            End If

            rec.MeasUserId = id
            f.GrdHome.DataContext = rec
            f.ShowDialog()
            ' Only a True dialog result copies the new ID and name back; cancelling leaves the
            ' boxes as they were.
            If f.DialogResult = True Then
                txtMeasUserId.Text = rec.MeasUserId
                txtMeasUserName.Text = rec.MeasUserName
                SetCtrlEnable()
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Method, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        Finally
            _timer.Start()
        End Try
    End Sub

    Private Sub OrderCalcUserRegist_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.Key
                Case Key.Enter
                    ' Enter only moves focus to Register and marks the key handled; it does not
                    ' press the button.
                    If BtnRegist.IsEnabled Then
                        BtnRegist.Focus()
                        e.Handled = True
                    End If
            End Select

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try

    End Sub

    Private Sub TimerTick()
        Try
            ' Refocusing happens only when IsSetFocusForegroundWindow returns True for this
            ' window's title.
            If Common.Process.IsSetFocusForegroundWindow(Me.Title) Then
                SetFocusDefault()
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub


    Public Sub SetFocusDefault()
        ' Leaves focus on either button so the timer cannot pull it away while the user is about
        ' to press one.
        If BtnCancel.IsFocused Then Return
        If BtnRegist.IsFocused Then Return

        txtMeasUserId.Focus()
    End Sub
End Class
