' Hosts a CommManager built from the first command-line argument, listens to its events, and shows
' its state in labels, in a client list, and in three capped log lists. CommManager events can
' arrive off the UI thread, so each handler wraps its control work in Me.Invoke, or BeginInvoke
' for shutdown. At most one MessageForm prompt is held in _MsgForm, and every path that opens one
' first clears the previous one. The window starts hidden and is reached by a Ctrl-click on the
' tray icon. Closing only hides it unless isEndByContextMenu was set first, which turns the close
' into shutting down the server and ending the process.
Imports LogLib.LogWriter

Public Class commMngForm

    Private Const CLASS_NAME As String = "commMngForm"

    '通信管理
    Private _server As CommManager

    ''' <summary>
    ''' The current meter prompt, or Nothing. OpenMsgForm overwrites this reference without closing
    ''' the old form, so each caller runs ClearMsgForm first.
    ''' </summary>
    Private _MsgForm As MessageForm

    ''' <summary>
    ''' GetCommandLineArgs puts the executable path at index 0, so the first user argument is at
    ''' index 1.
    ''' </summary>
    Private Cmds As String() = Nothing

    ''' <summary>
    ''' Read by FormClosing: while it is False, a close that reports UserClosing only hides the
    ''' form.
    ''' </summary>
    Public isEndByContextMenu As Boolean = False
    ''' <summary>
    ''' Stays Nothing when no argument is given and is passed to CommManager unchanged.
    ''' </summary>
    Private _serverPort As String

    ''' <summary>
    ''' The single error window. It is reset to Nothing when that window closes, so the next error
    ''' creates a new one.
    ''' </summary>
    Private emf As ErrMessageForm = Nothing

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Cmds = Environment.GetCommandLineArgs()

        ' For example, a start with one argument "5000" gives Cmds = {exe path, "5000"}, and
        ' _serverPort becomes "5000".
        If Cmds.Length > 1 Then
            _serverPort = Cmds(1)
        End If

        ' Running this in the constructor means _server already exists when the Load handler
        ' checks IsOK.
        OpenServer()


    End Sub
    ''' <summary>
    ''' Creates the manager and routes each of its events to one handler on this form. The handlers
    ''' read their data back from _server or from the sender, not from the event arguments.
    ''' </summary>
    Private Sub OpenServer()
        _server = New CommManager(_serverPort)

        AddHandler _server.ModeChenged, AddressOf DispModeChenge
        AddHandler _server.CommConnected, AddressOf AddClientList
        AddHandler _server.CommDisConnected, AddressOf DelClientList
        AddHandler _server.SMBGConnected, AddressOf SMBGConnect
        AddHandler _server.SMBGDisConnected, AddressOf SMBGDisconnect
        AddHandler _server.StatusChenged, AddressOf DispServerStatus
        AddHandler _server.DataRecived, AddressOf WriteReciveLog
        AddHandler _server.DataSended, AddressOf WriteSendLog
        AddHandler _server.TargetChenged, AddressOf DispTarget
        AddHandler _server.SerialNoChenged, AddressOf DispSeriaiNo
        AddHandler _server.MeterConnected, AddressOf MerterConnectProcess
        AddHandler _server.ErrorOccurred, AddressOf ErrorMessageShow
        AddHandler _server.PatientFileDetect, AddressOf PatientFileDetectProcess
        AddHandler _server.commMngEnd, AddressOf CommMngEndProcess
        AddHandler _server.SMBGDataRecived, AddressOf WriteSmbgReciveLog
        AddHandler _server.SMBGDataSended, AddressOf WriteSmbgSendLog
        AddHandler _server.MeterSettingClosed, AddressOf WriteSettingCloseLog
        AddHandler _server.PatientReadStart, AddressOf RequestMeterConnect
        AddHandler _server.PatientReadEnd, AddressOf PatientReadEndProcess
        AddHandler _server.RevisionReadStart, AddressOf RequestRevisionReadConnect
        AddHandler _server.RevisionReadEnd, AddressOf RevisionReadEndProcess
        AddHandler _server.CommReConected, AddressOf WriteCommStartLog

        ' Shows the stored interval. btnSetInterval_Click writes the edited value back to the same
        ' setting.
        CommInterval.Value = My.Settings.COMM_INTERVAL

    End Sub
    Private Sub commMngForm_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed

    End Sub
    ''' <summary>
    ''' When the server did not start, ProcessEnd ends the process through Environment.Exit, so the
    ''' display steps below do not run.
    ''' </summary>
    Private Sub commMngForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'サーバ起動
            If Not _server.IsOK Then
                ProcessEnd()
            End If

            'SMBG接続してたら表示
            If _server.SMBGConnect = True Then
                lblSmbg.Text = "SMBG is connected." & _server.SMBGPortNo
                lblPort.Text = _server.SMBGPortNo
                lblSmbg.BackColor = Color.CornflowerBlue
            Else
                lblSmbg.Text = "SMBG is not connected."
                lblSmbg.BackColor = Color.Gray
            End If

            '初期はたたんだ状態に
            Me.WindowState = FormWindowState.Minimized
            Me.ShowInTaskbar = False
            Me.Visible = False
        Catch ex As Exception
            ' Startup failures are written to the action log and also shown in the error window
            ' before the close is requested.
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMessage("Startup error occurred:" & ex.Message)
            Me.Close()
        End Try
    End Sub


#Region "Sub Form Process"
    ''' <summary>
    ''' Does nothing when no prompt is open. It closes, disposes and drops the reference, so a later
    ''' OpenMsgForm starts from Nothing.
    ''' </summary>
    Private Sub ClearMsgForm()
        If IsNothing(_MsgForm) = False Then
            _MsgForm.Close()
            _MsgForm.Dispose()
            _MsgForm = Nothing
        End If
    End Sub
#End Region

#Region "Event Receiver"

    ''' <summary>
    ''' End-of-step events only dismiss the prompt. Invoke blocks the raising thread until the UI
    ''' thread has run the delegate.
    ''' </summary>
    Private Sub PatientReadEndProcess()
        Me.Invoke(Sub() ClearMsgForm())
    End Sub
    Private Sub RevisionReadEndProcess()
        Me.Invoke(Sub() ClearMsgForm())
    End Sub
    Private Sub MerterConnectProcess()
        Me.Invoke(Sub() ClearMsgForm())
    End Sub
    ''' <summary>
    ''' ErrorMsg is read on the UI thread when the delegate runs, so the text is whatever the
    ''' manager holds at that moment.
    ''' </summary>
    Private Sub ErrorMessageShow()
        Me.Invoke(Sub()
                      ClearMsgForm()
                      OpenMsgForm(_server.ErrorMsg)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Replaces any open prompt with the request to connect a meter for a data import.
    ''' </summary>
    Private Sub RequestMeterConnect()
        Me.Invoke(Sub()
                      ClearMsgForm()
                      OpenMsgForm("Connect the meter.", "Import data from the connected meter.")
                  End Sub)
    End Sub
    Private Sub RequestRevisionReadConnect()
        Me.Invoke(Sub()
                      ClearMsgForm()
                      OpenMsgForm("Connect the meter.", "Correct date of the connected meter and import it.")
                  End Sub)
    End Sub

    ''' <summary>
    ''' In VB, a Nothing string compares equal to "", so both an empty and a missing serial number
    ''' show "No".
    ''' </summary>
    Private Sub DispSeriaiNo()
        Me.Invoke(Sub()
                      Dim ser As String = "No"
                      If _server.SerialNo <> "" Then
                          ser = _server.SerialNo
                      End If
                      lblSerial.Text = ser
                  End Sub)
    End Sub
    ''' <summary>
    ''' With no current target, the label reads "Current communication target is [No]."
    ''' </summary>
    Private Sub DispTarget()
        Me.Invoke(Sub()
                      Dim TargetName As String = "No"
                      If IsNothing(_server.TargetServer) = False Then
                          TargetName = _server.TargetServer.TargetName
                      End If
                      lblTarget.Text = "Current communication target is [" & TargetName & "]."
                  End Sub)
    End Sub

    ''' <summary>
    ''' The sender is the CommManager. Its SendTarget and SendCommand are read when the UI delegate
    ''' runs, not when the event was raised.
    ''' </summary>
    Private Sub WriteSendLog(sender As Object, e As EventArgs)
        Dim objSever As CommManager = sender
        Me.Invoke(
            Sub()
                Dim LogMessage As String = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "]" & objSever.SendTarget.TargetName & "(" & objSever.SendTarget.Port & ")" & " is sent to " & "[" & objSever.SendCommand & "]"
                AddWriteLog(LogMessage)
            End Sub)

    End Sub
    ''' <summary>
    ''' The SMBG port and last command are taken from the manager to build the line for the send
    ''' log.
    ''' </summary>
    Private Sub WriteSmbgSendLog(sender As Object, e As EventArgs)
        Dim objSever As CommManager = sender
        Me.Invoke(Sub()
                      Dim LogMessage As String = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "]SMBG(" & objSever.SMBGPortNo & ") is sent to [" & objSever.SendCommand & "]"
                      AddWriteLog(LogMessage)
                  End Sub)

    End Sub
    Private Sub WriteSettingCloseLog(sender As Object, e As EventArgs)
        Dim objSever As CommManager = sender
        Me.Invoke(Sub()
                      Dim LogMessage As String = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "] Meter settings screen is completed."
                      AddWriteLog(LogMessage)
                  End Sub)

    End Sub
    ''' <summary>
    ''' Clears only when the count is already above 1000, so the list holds at most 1001 lines. With
    ''' 1001 lines, the next add leaves just 1. Selecting the last index keeps the newest line in
    ''' view.
    ''' </summary>
    Private Sub AddWriteLog(prmItem As String)
        With lstWriteLog
            If .Items.Count > 1000 Then
                .Items.Clear()
            End If
            .Items.Add(prmItem)
            .SelectedIndex = .Items.Count - 1
        End With
    End Sub

    ''' <summary>
    ''' Same cap-and-scroll rule as AddWriteLog, applied to the receive list.
    ''' </summary>
    Private Sub AddReciveLog(prmItem As String)
        With lstReciveLog
            If .Items.Count > 1000 Then
                .Items.Clear()
            End If

            .Items.Add(prmItem)
            .SelectedIndex = .Items.Count - 1
        End With
    End Sub

    ''' <summary>
    ''' Here the sender is a per-connection server object, not the CommManager, so the name, port
    ''' and data come from the connection that raised the event.
    ''' </summary>
    Private Sub WriteReciveLog(sender As Object, e As EventArgs)
        Dim objServer As server = sender

        Me.Invoke(
            Sub()
                Dim LogMessage As String = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "] From " & objServer.TargetName & "(" & objServer.Port & ")" & " to " & "[" & objServer.ReciveData & "]" & " are received."
                AddReciveLog(LogMessage)
            End Sub)
    End Sub
    ''' <summary>
    ''' SMBG receipts come from the manager itself, so the port and command are read from
    ''' CommManager.
    ''' </summary>
    Private Sub WriteSmbgReciveLog(sender As Object, e As EventArgs)
        Dim objSever As CommManager = sender
        Me.Invoke(Sub()
                      Dim LogMessage As String = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "] From SMBG (" & objSever.SMBGPortNo & ") to [" & objSever.SMBGReciveCommand & "] are received."
                      AddReciveLog(LogMessage)
                  End Sub)

    End Sub

    ''' <summary>
    ''' Same cap-and-scroll rule as AddWriteLog, applied to the connection-event list.
    ''' </summary>
    Private Sub AddCommLog(prmItem As String)
        With lstCommOpenLog
            If .Items.Count > 1000 Then
                .Items.Clear()
            End If

            .Items.Add(prmItem)
            .SelectedIndex = .Items.Count - 1
        End With
    End Sub

    ''' <summary>
    ''' Raised on CommReConected with a server object as sender. It logs that connection's name and
    ''' port to the connection list.
    ''' </summary>
    Private Sub WriteCommStartLog(sender As Object, e As EventArgs)
        Dim objServer As server = sender

        Me.Invoke(
            Sub()
                Dim LogMessage As String = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "]" & objServer.TargetName & "(" & objServer.Port & ")" & " rebooted"
                AddCommLog(LogMessage)
            End Sub)
    End Sub
    ''' <summary>
    ''' Sets both the port label and the status label. SMBGDisconnect changes only the status, so
    ''' lblPort keeps the last port shown.
    ''' </summary>
    Private Sub SMBGConnect(sender As Object, e As EventArgs)
        Me.Invoke(Sub()
                      lblPort.Text = _server.SMBGPortNo
                      lblSmbg.Text = "SMBG is connected:" & _server.SMBGPortNo
                      lblSmbg.BackColor = Color.CornflowerBlue
                  End Sub)
    End Sub
    Private Sub SMBGDisconnect(sender As Object, e As EventArgs)
        Me.Invoke(Sub()
                      lblSmbg.Text = "SMBG is not connected."
                      lblSmbg.BackColor = Color.LightGray
                  End Sub)
    End Sub

    ''' <summary>
    ''' Rebuilds the client list from scratch and shows only the ServerList entries whose IsConnect
    ''' is True. st records the last step reached and is added to the error text. For example, a
    ''' failure while adding an item reports code 4. Control.Invoke rethrows an exception from the
    ''' delegate on the calling thread, which is how it reaches this Catch.
    ''' </summary>
    Private Sub AddClientList(sender As Object, e As EventArgs)

        Dim st As String = "0"
        Try

            Me.Invoke(
                Sub()
                    st = "1"

                    lstClient.Items.Clear()

                    st = "2"
                    For i As Integer = 0 To _server.ServerList.Count - 1
                        st = "3"
                        If _server.ServerList(i).IsConnect Then
                            st = "4"

                            lstClient.Items.Add(_server.ServerList(i).TargetName.ToString & "(" & _server.ServerList(i).Port & ")" & " is connected.")
                            st = "5"
                            lstClient.Refresh()
                            st = "6"
                        Else
                            st = "6.5"
                        End If
                        st = "7"
                    Next
                    st = "8"

                End Sub)
            st = "9"
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMessage("Comm display error:" & ex.Message & " Error code:" & st)
        End Try

    End Sub

    ''' <summary>
    ''' Same rebuild as AddClientList without step tracking, so a connect and a disconnect both
    ''' leave the list matching the current IsConnect flags.
    ''' </summary>
    Private Sub DelClientList(sender As Object, e As EventArgs)
        Me.Invoke(Sub()
                      lstClient.Items.Clear()
                      For i As Integer = 0 To _server.ServerList.Count - 1
                          If _server.ServerList(i).IsConnect Then
                              lstClient.Items.Add(_server.ServerList(i).TargetName.ToString & "(" & _server.ServerList(i).Port & ")" & " is connected.")
                          End If
                      Next
                  End Sub)

    End Sub

    ''' <summary>
    ''' Detecting a patient file only dismisses any open prompt.
    ''' </summary>
    Private Sub PatientFileDetectProcess()
        Me.Invoke(Sub() ClearMsgForm())
    End Sub

    ''' <summary>
    ''' Unlike Invoke, BeginInvoke queues the call and returns, so the raising thread does not wait
    ''' while ProcessEnd ends the process.
    ''' </summary>
    Private Sub CommMngEndProcess()
        ' UNLOAD arrives on the socket thread: the close and the tray icon's removal run on the UI thread.
        Me.BeginInvoke(Sub() ProcessEnd())
    End Sub

#End Region

#Region "Open Msg Process"

    ''' <summary>
    ''' Opens without a modal loop and stays on top. The Canceled event is routed to ProcessCancel
    ''' so the user can abort the pending meter step.
    ''' </summary>
    Private Sub OpenMsgForm(ByVal prmMsg As String, Optional ByVal prmSubMsg As String = "")
        _MsgForm = New MessageForm(prmMsg, prmSubMsg)
        AddHandler _MsgForm.Canceled, AddressOf ProcessCancel
        _MsgForm.TopMost = True
        _MsgForm.Show()
    End Sub

    ''' <summary>
    ''' The prompt's cancel is passed straight to the manager.
    ''' </summary>
    Private Sub ProcessCancel()
        _server.ProcessCancel()
    End Sub
#End Region


#Region "Form Methods"
    ''' <summary>
    ''' ステータス変更イベント時処理
    ''' </summary>
    Private Sub DispServerStatus(sender As Object, e As EventArgs)

        ' lblStatusCd shows the raw enum name. The Select sets a readable text and decides whether
        ' a prompt opens. States that wait for a meter open one, and the in-progress states
        ' (Writing, Updating, ReadySettingRead) leave any current prompt in place.
        Me.Invoke(Sub()
                      lblStatusCd.Text = _server.ServerStatus.ToString

                      Select Case _server.ServerStatus

                          Case CommManager.StatusType.Normal
                              lblServerStatus.Text = "Normal"
                              ClearMsgForm()
                          ' WaitSetting closes the prompt but does not change lblServerStatus, so
                          ' the previous status text stays.
                          Case CommManager.StatusType.WaitSetting

                              ClearMsgForm()

                          Case CommManager.StatusType.WaitEditConnect
                              lblServerStatus.Text = "Meter connection standby (Edit setting)"
                              ClearMsgForm()
                              OpenMsgForm("Connect the meter.", "Import settings from the connected meter.")

                          Case CommManager.StatusType.ReadyEdit
                              lblServerStatus.Text = "Meter connection standby (Overwrite setting)"
                              ClearMsgForm()
                              OpenMsgForm("Connect the meter.", "Update settings of the connected meter.")

                          Case CommManager.StatusType.ReadyWrite
                              lblServerStatus.Text = "Writing setting"
                              ClearMsgForm()
                              OpenMsgForm("Connect the meter.")

                          Case CommManager.StatusType.Writing
                              lblServerStatus.Text = "Writing setting..."

                          Case CommManager.StatusType.Updating
                              lblServerStatus.Text = "Overwrite settings in..."

                          Case CommManager.StatusType.ReadySettingRead
                              lblServerStatus.Text = "Reading setting"

                          Case CommManager.StatusType.Editing
                              ClearMsgForm()
                              lblServerStatus.Text = "Editing settings"

                          Case CommManager.StatusType.WaitConnect
                              lblServerStatus.Text = "Meter connection standby (Patient select)"
                              ClearMsgForm()
                              OpenMsgForm("Connect the meter.")

                          Case CommManager.StatusType.WaitClearConnect
                              lblServerStatus.Text = "Meter connection standby (Clear process)"
                              ClearMsgForm()
                              ' The clear-process prompt uses the two message texts prepared by
                              ' the manager instead of a fixed string.
                              OpenMsgForm(_server.Message1, _server.Message2)

                          Case Else
                              lblServerStatus.Text = "Other"

                      End Select

                  End Sub)

    End Sub
    ''' <summary>
    ''' Called on ModeChenged. IsSerial picks between the two mode labels.
    ''' </summary>
    Private Sub DispModeChenge()
        Me.Invoke(Sub()
                      If _server.IsSerial = True Then
                          lblCommMode.Text = "Serial communication"
                      Else
                          lblCommMode.Text = "Patient select communication"
                      End If
                  End Sub)
    End Sub
    Private Sub btnLogClear_Click(sender As System.Object, e As System.EventArgs) Handles btnLogClear.Click
        Me.lstReciveLog.Items.Clear()
    End Sub


    Private Sub btnwriteLogClear_Click(sender As System.Object, e As System.EventArgs) Handles btnwriteLogClear.Click
        Me.lstWriteLog.Items.Clear()
    End Sub

    Private Sub btnCommLogClear_Click(sender As System.Object, e As System.EventArgs) Handles btnCommLogClear.Click
        Me.lstCommOpenLog.Items.Clear()
    End Sub


    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs)
        If Me.Visible = True Then
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Form.Close called from code also reports CloseReason.UserClosing, so isEndByContextMenu is
    ''' what separates a real exit from a hide. In the exit branch, the tray icon is hidden and
    ''' disposed so it does not stay in the notification area, the server is closed, and End
    ''' terminates the process.
    ''' </summary>
    Private Sub commMngForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            '終了時
            If e.CloseReason = CloseReason.UserClosing AndAlso isEndByContextMenu = False Then
                'ユーザーがクローズを選択した場合
                Me.Visible = False
                ' Cancelling keeps the form and its event handlers alive while it is hidden.
                e.Cancel = True
            Else
                Me.NotifyIcon.Visible = False
                Me.NotifyIcon.Dispose()
                If IsNothing(_server) = False Then
                    _server.CloseMng()
                End If
                GC.Collect()
                End
            End If
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMessage("commMng Closing Error:" & ex.Message)
        End Try

    End Sub

    Private Sub EndToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EndToolStripMenuItem.Click
        ProcessEnd()
    End Sub

    ''' <summary>
    ''' Sets the flag before Close so FormClosing takes its exit branch. CloseMng runs here and
    ''' again in that branch. Environment.Exit(-1) ends the process with exit code -1 if the close
    ''' returns.
    ''' </summary>
    Private Sub ProcessEnd()
        Try
            isEndByContextMenu = True
            _server.CloseMng()
            'イベント処理
            Me.Close()
            Environment.Exit(-1)
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMessage("ProcessEnd Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the program through FormClosing's exit branch instead of through Environment.Exit.
    ''' </summary>
    Private Sub btnSystemEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnSystemEnd.Click
        ' Set before Me.Close, as in ProcessEnd, so the close ends the program instead of hiding it.
        isEndByContextMenu = True
        _server.CloseMng()
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' A plain click does nothing. Only a Ctrl-click restores a minimized or hidden window to
    ''' Normal, or brings an already visible window to the front.
    ''' </summary>
    Private Sub NotifyIcon_Click(sender As System.Object, e As System.EventArgs) Handles NotifyIcon.Click
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then


            '最小化されていたら表示
            If Me.WindowState = FormWindowState.Minimized Then
                Me.Visible = True
                Me.WindowState = FormWindowState.Normal
            Else
                If Me.Visible = False Then
                    Me.Visible = True
                    Me.WindowState = FormWindowState.Normal
                ElseIf Me.Visible = True Then
                    Me.Activate()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' These numbered buttons call the manager's test and timer methods directly, without any
    ''' status check.
    ''' </summary>
    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        _server.SettingModeTest()

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        _server.DataClearTest()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        _server.NameClearTest()

    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        _server.CustomImageClearTest()

    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        _server.ConfigInigTest()
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        _server.AllInigTest()
    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        _server.ImageWriteTest()
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        _server.TimerOn()
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        _server.TimerOFF()
    End Sub

    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click

    End Sub

    ''' <summary>
    ''' The NumericUpDown value is a Decimal, and CInt rounds it to an Integer. The setting is
    ''' written before SetTimerValue is called.
    ''' </summary>
    Private Sub btnSetInterval_Click(sender As System.Object, e As System.EventArgs) Handles btnSetInterval.Click
        My.Settings.COMM_INTERVAL = CInt(CommInterval.Value)
        _server.SetTimerValue()
    End Sub
#End Region

    ''' <summary>
    ''' Keeps one error window. A later error replaces the shown text through ReSetMsg and raises
    ''' the window instead of stacking a new one.
    ''' </summary>
    Private Sub ShowErrMessage(ByVal errMsg As String)
        If emf Is Nothing Then
            emf = New ErrMessageForm(errMsg)
            emf.Show()
            emf.TopMost = True
            emf.Activate()
            emf.Focus()
            AddHandler emf.FormClosed, AddressOf emf_FormClosed
        Else
            emf.ReSetMsg(errMsg, "")
            emf.Activate()
            emf.Focus()
        End If
    End Sub

    ''' <summary>
    ''' VB's relaxed delegate conversion lets this parameterless method handle FormClosed. Clearing
    ''' emf makes the next error create a fresh window.
    ''' </summary>
    Private Sub emf_FormClosed()
        emf = Nothing
    End Sub

End Class
