' Runs a tray form that connects a USB HID meter to a local TCP peer: text commands arriving on
' the socket set a mode, and the next meter connection carries that mode out. The constructor
' opens the HID wrapper, registers for device notifications and connects the socket to localhost
' on the port given as the first command-line argument. WM_DEVICECHANGE messages then reach
' OnDeviceChange and Connect_HID, which dispatch on _commMode to the data-receive, setting-read,
' setting-write or clear routine. Each routine starts a worker object, polls its ExecFlg while
' updating a progress form, reports the outcome in a message box and sends result strings back on
' the socket. _commMode, _clearMode and the patient fields are written by the socket callback and
' the buttons, and read by those routines.
Imports System.IO
Imports SVHIDCS
Imports System.Net
Imports System.Net.Sockets

Public Class frmMain

    ''' <summary>
    ''' Set only by EndProcess. frmMain_FormClosing reads it to tell a real shutdown apart from the
    ''' user closing the window, which only hides the form to the tray.
    ''' </summary>
    Public isEndByContextMenu As Boolean

    ''' <summary>
    ''' Per-receive state passed through BeginReceive. Bytes from each receive are appended to
    ''' ReceivedData until ReceiveDataCallback decides a whole message has arrived, then the stream
    ''' is replaced.
    ''' </summary>
    Private Class AsyncStateObject
        Public Socket As Socket
        Public ReceiveBuffer As Byte()
        Public ReceivedData As MemoryStream

        Public Sub New(ByVal soc As Socket)
            Me.Socket = soc
            ' New Byte(1023) gives 1024 elements, so each receive call reads at most 1024 bytes;
            ' longer messages span several callbacks and are joined in ReceivedData.
            Me.ReceiveBuffer = New Byte(1023) {}
            Me.ReceivedData = New MemoryStream
        End Sub
    End Class


    ''' <summary>
    ''' Both strings are handed unchanged to the SVHID constructor in Init_HID.
    ''' </summary>
    Private Const VENDER_ID As String = "3835,3835"
    Private Const PRODUCT_ID As String = "20,24"
    ''' <summary>
    ''' Commands the socket peer sends. SetMode compares them against the part of the message before
    ''' REP_STR.
    ''' </summary>
    Private Const SOCKET_CMD_DATA_RECEIVE As String = "ModeDataRecive"
    Private Const SOCKET_CMD_READ_SETTING As String = "ReadStart"
    Private Const SOCKET_CMD_WRITE_SETTING As String = "WriteEditSetting"
    Private Const SOCKET_CMD_CLEAR_DATA As String = "CLEAR"
    Private Const SOCKET_CMD_CLEAR_IMG_NAME As String = "NAME_CLEAR"
    Private Const SOCKET_CMD_CLEAR_IMG_CUSTOM As String = "IMAGE_CLEAR"
    Private Const SOCKET_CMD_CLEAR_SETTING As String = "CONFIG_CLEAR"
    Private Const SOCKET_CMD_CLEAR_ALL As String = "ALL_CLEAR"
    Private Const SOCKET_CMD_WRITE_IMAGE As String = "ImageWriteStart"
    Private Const SOCKET_CMD_REVISION_READ As String = "RevisionRead"
    Private Const SOCKET_CMD_PATIENT_READ As String = "PatientRead"
    Private Const SOCKET_CMD_UNLOAD As String = "UNLOAD"

    ''' <summary>
    ''' Replies written to client. The five clear replies share the text "ClearEnd", so the peer
    ''' cannot tell from the reply alone which clear ran.
    ''' </summary>
    Private Const SOCKET_RES_READ_SETTING As String = "SettingReadEnd"
    Private Const SOCKET_RES_WRITE_SETTING As String = "MeterWriteEnd"
    Private Const SOCKET_RES_CLEAR_DATA As String = "ClearEnd"
    Private Const SOCKET_RES_CLEAR_IMG_NAME As String = "ClearEnd"
    Private Const SOCKET_RES_CLEAR_IMG_CUSTOM As String = "ClearEnd"
    Private Const SOCKET_RES_CLEAR_SETTING As String = "ClearEnd"
    Private Const SOCKET_RES_CLEAR_ALL As String = "ClearEnd"
    Private Const SOCKET_RES_WRITE_IMAGE As String = "MeterWriteEnd"
    Private Const SOCKET_RES_PATIENT_READ_END As String = "PatientReadEnd"
    Private Const SOCKET_RES_REVISION_READ_END As String = "RevisionReadEnd"
    Private Const SOCKET_RES_REVISION_READ_CANCEL As String = "RevisionReadCancel"
    Private Const SOCKET_RES_SERIAL_READ_END As String = "SerialReadEnd"

    ''' <summary>
    ''' Field separator. In commands it divides the command from its argument (the patient ID of
    ''' PatientRead); in replies it comes before the appended True/False flag.
    ''' </summary>
    Private Const REP_STR As String = Chr(&H4)

    ''' <summary>
    ''' Passed to mSVHID.Init and compared, ignoring case, against the device path in removal
    ''' notifications so that only this meter's removal closes the connection.
    ''' </summary>
    Public mMyDevicePathName As String
    Public mSVHID As SVHID
    Public mReadTermID As String
    Public mReadSerialNo As String
    Public mReadSetting As Setting.Info
    ''' <summary>
    ''' Chooses what Connect_HID runs when the meter connects. Every routine except a successful
    ''' StartReadSetting sets it back to dataRecive before returning.
    ''' </summary>
    Private _commMode As modeType
    ''' <summary>
    ''' Which clear StartDataClear asks for; set by SetMode from the clear commands and by
    ''' ComboBox1.
    ''' </summary>
    Private _clearMode As ClearData.clearType

    ''' <summary>
    ''' Socket to the local peer. Replies are sent on it, and it is closed and set to Nothing when a
    ''' receive fails with a disposed or socket exception.
    ''' </summary>
    Private client As Socket = Nothing
    Private Cmds() As String = Nothing
    ''' <summary>
    ''' First command-line argument, converted with CInt in InitSocket. With no argument it stays
    ''' Nothing.
    ''' </summary>
    Private _serverPort As String
    Private _isPatientMode As Boolean = False
    Private _IsDtRevision As Boolean = False
    ''' <summary>
    ''' Set True by PatientRead and False by ModeDataRecive; passed to DataReciver so it knows
    ''' whether a patient was picked before the read.
    ''' </summary>
    Private isPatientSelected As Boolean = False
    ''' <summary>
    ''' Patient ID from the PatientRead argument. Cleared in the Finally of StartDataRecive so a
    ''' later read cannot reuse it.
    ''' </summary>
    Private recivePatientId As String = ""
    Private reciveSerialNo As String = ""
    Dim DialogMsgForm As DialogMsgForm
    Dim MaximumMsgForm As MaximumMsgForm
    ''' <summary>
    ''' Records which progress form OpenReadMsgForm or OpenMsgForm opened, so that UpdateReadMsg and
    ''' ShowEndMessage update and close the same one.
    ''' </summary>
    Private _IsMaximumOpen As Boolean
    ''' <summary>
    ''' Last count drawn by UpdateReadMsg. Starting at -1 lets the first count of 0 through the
    ''' duplicate check in UpdateReadMsgForm.
    ''' </summary>
    Private _BefCount As Integer = -1
    Private DialogWriteMsgForm As DialogWriteMsgForm

    ''' <summary>
    ''' Starts the asynchronous receive chain on soc with a fresh state object; ReceiveDataCallback
    ''' posts every later receive, so this is called once per connection.
    ''' </summary>
    Private Sub StartReceive(ByVal soc As Socket)

        'データを受信する状態オブジェクトを作成する
        Dim ar As New AsyncStateObject(soc)
        'データを受信する
        soc.BeginReceive(ar.ReceiveBuffer, 0, ar.ReceiveBuffer.Length, _
            SocketFlags.None, _
            AddressOf ReceiveDataCallback, ar)
    End Sub

    ''' <summary>
    ''' Begins accepting connections on a listening socket; AcceptCallback takes the result and
    ''' queues the next accept.
    ''' </summary>
    Private Sub StartAccept(ByVal server As Socket)
        '非同期で待ち受け開始
        server.BeginAccept(AddressOf AcceptCallback, server)
    End Sub


    ''' <summary>
    ''' Sets the default mode before Init_HID and Connect_HID, so a meter that is already plugged in
    ''' at start-up is read as a data receive.
    ''' </summary>
    Public Sub New()
        Try
            ' この呼び出しはデザイナーで必要です。
            InitializeComponent()
            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            Cmds = System.Environment.GetCommandLineArgs
            ' Only the first argument after the executable name is used, as the port.
            If Cmds.Length > 1 Then
                _serverPort = Cmds(1)
            End If
            _commMode = modeType.dataRecive
            Init_HID()
            ' Tries the meter at once, because no arrival notification will come for a device that
            ' was connected before the form existed.
            Connect_HID()
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Creates the HID wrapper, asks for device-change messages to this form's window and opens the
    ''' socket. Any failure is shown in a message box and leaves mSVHID or client unset.
    ''' </summary>
    Private Sub Init_HID()
        Try
            mSVHID = New SVHID(VENDER_ID, PRODUCT_ID)
            ' Registration needs the window handle, which is why this runs after
            ' InitializeComponent in the constructor; without it WndProc receives no device
            ' notifications for the meter.
            mSVHID.RegisterNotification(Me.Handle)
            InitSocket()
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Intercepts device-change messages for meter arrival and removal before normal message
    ''' handling.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            If m.Msg = DeviceManagement.WM_DEVICECHANGE Then
                OnDeviceChange(m)
            End If
            ' Called for every message, device change or not, so the form keeps its normal window
            ' behaviour.
            MyBase.WndProc(m)
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On arrival it reconnects only when the wrapper reports no connection; on removal it closes
    ''' only when the notification names this meter's path. Other wParam values are ignored.
    ''' </summary>
    Private Sub OnDeviceChange(ByVal m As Message)
        Try
            If m.WParam.ToInt32() = &H8000 Then   'A device added
                ' Guards against re-running Connect_HID, and with it a whole read, when some other
                ' device arrives while the meter is already connected.
                If mSVHID.GetHIDConnectStatus = SVHIDConstants.HID_CONNECT_STATUS_NG Then
                    mSVHID.Init(mMyDevicePathName)
                    Connect_HID()
                End If
            ElseIf m.WParam.ToInt32() = &H8004 Then   'A device removed
                ' Removal notifications come for any device interface, so the path is checked
                ' first; Close returning True triggers the status refresh.
                If (CheckMyDeviceNotification(m)) Then
                    If mSVHID.Close = True Then
                        UpdateStatus()
                    End If
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes and forgets the read progress dialog when the meter disconnects, so it does not stay
    ''' on top after the device is gone.
    ''' </summary>
    Private Sub ProcessInterSeption()
        Try
            If Not IsNothing(DialogMsgForm) Then
                DialogMsgForm.Close()
                DialogMsgForm = Nothing
            End If
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the HID state in lblMeterStatus and copies it into BaseProcess's connection flag. The
    ''' disconnected branch also closes any open DialogMsgForm.
    ''' </summary>
    Private Sub UpdateStatus()
        If mSVHID.GetHIDConnectStatus = SVHIDConstants.HID_CONNECT_STATUS_OK Then
            lblMeterStatus.Text = "Connecting"
            lblMeterStatus.ForeColor = System.Drawing.Color.Green
            BaseProcess.SetHidConnFlg(True)
        Else
            lblMeterStatus.Text = "Not connected"
            lblMeterStatus.ForeColor = System.Drawing.Color.Red
            BaseProcess.SetHidConnFlg(False)
            ' Only DialogMsgForm is closed here; MaximumMsgForm and DialogWriteMsgForm are left as
            ' they are.
            ProcessInterSeption()
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the meter, refreshes the status and, if the connection is up, runs the routine chosen
    ''' by _commMode. The routine runs on the UI thread and returns only when its worker has
    ''' finished.
    ''' </summary>
    Private Sub Connect_HID()
        Try
            ' 状態を表示する
            mSVHID.Init(mMyDevicePathName)
            UpdateStatus()
            ' Nothing runs when the meter failed to open; the mode is kept for the next arrival.
            If mSVHID.GetHIDConnectStatus = SVHIDConstants.HID_CONNECT_STATUS_OK Then
                ' Start を自動実行
                Select Case _commMode
                    Case modeType.dataRecive
                        StartDataRecive()
                    Case modeType.ReadSetting
                        StartReadSetting()
                    Case modeType.WriteSettig
                        StartWriteSetting()
                    Case modeType.DataClear
                        StartDataClear()
                End Select

            End If

        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Connects as a TCP client to the peer on this machine and starts receiving its commands.
    ''' Errors, such as no peer listening on the port, are shown and leave client as Nothing.
    ''' </summary>
    Private Sub InitSocket()
        Try
            ' Takes the first address that "localhost" resolves to; the socket below is IPv4, so
            ' the connect fails if that address is not IPv4.
            Dim ipadrs As IPAddress = Dns.Resolve("localhost").AddressList(0)

            Dim ep As IPEndPoint = New IPEndPoint(ipadrs, CInt(_serverPort))
            '通信するためのソケットの作成
            client = New Socket(AddressFamily.InterNetwork, _
                SocketType.Stream, _
                ProtocolType.Tcp)

            client.Connect(ep)
            StartReceive(client)
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads measurement data from the meter and tells the peer how the read ended. Settings come
    ''' from this machine's INF_ENVIRONMENT row and from INF_MASTER, DataReciver does the reading,
    ''' and the outcome picks one of several end messages and replies.
    ''' </summary>
    Private Sub StartDataRecive()
        Try
            ' Both counters are zeroed first, so the progress form opens with a total of 0 and its
            ' count labels hidden until the worker reports a total.
            BaseProcess.SetProcessCount(0)
            BaseProcess.SetAllProcessCount(0)
            OpenReadMsgForm(BaseProcess.GetAllProcessCount)

            Dim isEndByMenu As Boolean = False
            Dim isSendSetting As Boolean = False
            Dim isAllSend As Boolean = False
            Dim isWeb As Boolean = False

            ' With no INF_ENVIRONMENT row for this machine both flags stay False.
            Dim dt As DataTable = GetEnviromentData()
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0)("AUTO_SYNC_CLOCK")) Then
                    isEndByMenu = dt.Rows(0)("AUTO_SYNC_CLOCK") = "1"
                End If
                If Not IsDBNull(dt.Rows(0)("ALL_DOWNLOAD")) Then
                    ' ALL_DOWNLOAD "0" turns isAllSend on and any other value turns it off, the
                    ' reverse of the "1" test used for AUTO_SYNC_CLOCK.
                    isAllSend = dt.Rows(0)("ALL_DOWNLOAD") = "0"
                End If
            End If
            ' RECEIVE_MODE "1" in INF_MASTER sets web mode, and the same value is kept as the
            ' patient-mode flag for this read.
            If GetCommValue() = "1" Then
                isWeb = True
            End If
            _isPatientMode = isWeb
            _IsDtRevision = _IsDtRevision
            Dim MyDataReciver As New DataReciver(Me, mSVHID)
            ' isSendSetting is never changed from False in this method, and the sixth argument is
            ' fixed at False.
            MyDataReciver.SetParameter(isEndByMenu, isSendSetting, isAllSend, isWeb, isPatientSelected, False, recivePatientId, reciveSerialNo)
            MyDataReciver.ExecFlg = True
            MyDataReciver.NormalEnd = False
            MyDataReciver.DataReadStart()
            ' Busy-waits on the UI thread until the worker clears ExecFlg. UpdateReadMsgForm only
            ' redraws when the count changes, and its Invoke and DoEvents keep the form responsive
            ' meanwhile.
            Do While MyDataReciver.ExecFlg
                UpdateReadMsgForm(BaseProcess.GetProcessCount, BaseProcess.GetAllProcessCount)
            Loop
            ' Unsupported meters skip every reply below except the PatientReadEnd sent by
            ' UnTargetConnectProcess.
            If MyDataReciver.IsNonTargetMeter Then
                CloseMsgForm()
                UnTargetConnectProcess()
                Exit Sub
            End If
            ' A revision read replies with end or cancel according to NormalEnd; other reads reply
            ' PatientReadEnd only in patient mode.
            If MyDataReciver.IsDtRevisionRead = True Then
                If MyDataReciver.NormalEnd Then
                    client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_REVISION_READ_END))
                    addLog("Socket", "CommManに'RevisionReadEnd'を送信")
                Else
                    client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_REVISION_READ_CANCEL))
                    addLog("Socket", "CommManに'RevisionReadCancel'を送信")
                End If
            Else
                If MyDataReciver.IsPatientMode Then
                    ' The Boolean is concatenated as text, so the reply reads "PatientReadEnd",
                    ' the separator, then "True" or "False".
                    client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_PATIENT_READ_END & REP_STR & MyDataReciver.IsNextRevisionRead))
                    addLog("Socket", "CommManに'PatientReadEnd'を送信")
                End If
            End If

            ' Picks one outcome in order: patient not selected, then no new data, then no data at
            ' all, and otherwise a successful read, which is the only case that sends
            ' SerialReadEnd.
            If (MyDataReciver.IsPatientMode = True And MyDataReciver.IsPatientSelected = False) Then
                MessageBox.Show("Patient is not selected." & vbCrLf & _
                                "Select a patient from the patient list and press the meter reception button. ", _
                                "Message ", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1, _
                                MessageBoxOptions.DefaultDesktopOnly)
            ElseIf MyDataReciver.IsDiffrence And MyDataReciver.IsZeroData Then
                ' IsDiffrence with IsZeroData means nothing new was imported; CalcDataCount 0
                ' means the meter held no measurements at all. For example, a count of 12 shows
                ' the "does not exist" message.
                If MyDataReciver.CalcDataCount = 0 Then
                    ShowEndMessage("No mesurement data found. Please disconnect the cable.")
                Else
                    ShowEndMessage("Newly imported data does not exist. ")
                End If
            ElseIf MyDataReciver.IsZeroData Then
                ShowEndMessage("No mesurement data found. Please disconnect the cable.")
            Else
                ' Sent even when ErrFlg is set; only the end dialog is skipped on error.
                client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_SERIAL_READ_END & REP_STR & MyDataReciver.IsNextRevisionRead))

                ' On error no end dialog is shown here, and CloseMsgForm below still removes the
                ' progress form.
                If Not MyDataReciver.ErrFlg Then  'エラーでない時
                    ShowEndMessage("")
                End If

            End If
            CloseMsgForm()
        Catch ex As Exception
            ShowErrorMessage(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error " + vbNewLine + ex.Message)
        Finally
            ' Runs on every path, including the early exit for unsupported meters and exceptions.
            recivePatientId = ""
        End Try

    End Sub
    ''' <summary>
    ''' Replies PatientReadEnd with no flag appended, then shows an error. All four routines call it
    ''' when their worker reports an unsupported meter.
    ''' </summary>
    Private Sub UnTargetConnectProcess()
        client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_PATIENT_READ_END))
        MessageBox.Show("This meter is not supported. Please connect a supported meter.", _
                        "Message", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error, _
                        MessageBoxDefaultButton.Button1, _
                        MessageBoxOptions.DefaultDesktopOnly)
    End Sub
    ''' <summary>
    ''' Returns LAST_METER_DATE followed directly by LAST_METER_TIME for the patient whose card
    ''' serial matches, or "" when the serial is empty, no row matches, the date is null, or any
    ''' exception occurs.
    ''' </summary>
    Public Function GetLastDateTime(ByVal mStrSerialNo As String) As String
        Dim strRtn As String = ""
        Dim strsql As String = ""
        Dim myDb As DorveTec.Common.DBCommon = Nothing
        Try
            myDb = New DorveTec.Common.DBCommon
            myDb.Connect()
            If mStrSerialNo = "" Then
                Return strRtn
            End If
            ' Doubling each quote keeps the serial inside the SQL literal; for example AB'12
            ' becomes 'AB''12'.
            strsql = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL ='" & Replace(mStrSerialNo, "'", "''") & "'"
            Dim dt As DataTable = myDb.GetDataTable(strsql)
            If dt.Rows.Count = 0 Then
                Return strRtn
            Else
                If IsDBNull(dt.Rows(0)("LAST_METER_DATE")) Then
                    Return strRtn
                End If
                ' The two columns are joined without a separator, so the result is only as ordered
                ' as their stored formats.
                strRtn = dt.Rows(0)("LAST_METER_DATE") & dt.Rows(0)("LAST_METER_TIME")
                Return strRtn
            End If


        Catch ex As Exception
            ' Any database failure returns the empty string rather than raising; the Finally still
            ' disconnects.
            Return strRtn
        Finally
            If Not IsNothing(myDb) Then
                myDb.Disconnect()
                myDb = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Looks up CARD_SERIAL for a patient ID; an empty ID returns "" without opening the database,
    ''' as do no row, a null serial and any exception.
    ''' </summary>
    Public Function GetSerialNo(ByVal prmPatientId As String) As String
        Dim strRtn As String = ""
        Dim strsql As String = ""
        Dim myDb As DorveTec.Common.DBCommon = Nothing
        Try
            If prmPatientId = "" Then
                Return strRtn
            End If
            myDb = New DorveTec.Common.DBCommon
            myDb.Connect()
            strsql = "SELECT * FROM INF_PATIENT WHERE PATIENT_ID ='" & Replace(prmPatientId, "'", "''") & "'"
            Dim dt As DataTable = myDb.GetDataTable(strsql)
            If dt.Rows.Count = 0 Then
                Return strRtn
            Else
                If IsDBNull(dt.Rows(0)("CARD_SERIAL")) Then
                    Return strRtn
                End If
                strRtn = dt.Rows(0)("CARD_SERIAL")
                Return strRtn
            End If


        Catch ex As Exception
            Return strRtn
        Finally
            If Not IsNothing(myDb) Then
                myDb.Disconnect()
                myDb = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens a new DBCommon connection; callers must hand it to ReleaseDb when done.
    ''' </summary>
    Private Function ConnectDb() As Common.DBCommon
        Dim myDb As New Common.DBCommon
        myDb.Connect()
        Return myDb
    End Function
    ''' <summary>
    ''' Disconnects a connection from ConnectDb and ignores Nothing. Setting prmDb to Nothing clears
    ''' only this ByVal copy, so callers that release early also clear their own variable.
    ''' </summary>
    Private Sub ReleaseDb(ByVal prmDb As Common.DBCommon)
        If Not IsNothing(prmDb) Then
            prmDb.Disconnect()
            prmDb = Nothing
        End If
    End Sub
    ''' <summary>
    ''' True when at least one INF_PATIENT row has the card serial; False for an empty serial, no
    ''' rows or any exception.
    ''' </summary>
    Public Function isExistPatient(ByVal prmSerial As String) As Boolean
        Dim rtnValu As Boolean = False
        Dim strsql As String = ""
        Dim myDb As Common.DBCommon = Nothing
        Try
            If prmSerial = "" Then
                Return rtnValu
            End If
            myDb = ConnectDb()
            strsql = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL ='" & Replace(prmSerial, "'", "''") & "'"
            Dim dt As DataTable = myDb.GetDataTable(strsql)

            If dt.Rows.Count = 0 Then
                rtnValu = False
            Else
                rtnValu = True
            End If
            Return rtnValu

        Catch ex As Exception
            Return rtnValu
        Finally
            ReleaseDb(myDb)
        End Try

    End Function

    ''' <summary>
    ''' Returns the PATIENT_ID of the first patient with this card serial, or "" when the serial is
    ''' empty, nothing matches or the query fails.
    ''' </summary>
    Public Function GetPatientID(ByVal prmSerial As String) As String
        Dim rtnValu As String = ""
        Dim strsql As String = ""
        Dim myDb As Common.DBCommon = Nothing
        Try
            If prmSerial = "" Then
                Return rtnValu
            End If

            myDb = ConnectDb()
            strsql = "SELECT * FROM INF_PATIENT WHERE CARD_SERIAL ='" & Replace(prmSerial, "'", "''") & "'"
            Dim dt As DataTable = myDb.GetDataTable(strsql)

            If dt.Rows.Count = 0 Then
            Else
                ' Takes only the first row if several patients share a serial.
                rtnValu = dt.Rows(0)("PATIENT_ID")
            End If
            Return rtnValu

        Catch ex As Exception
            Return rtnValu
        Finally
            ReleaseDb(myDb)
        End Try
    End Function

    ''' <summary>
    ''' Reads the meter's settings, stores them in the database and keeps the terminal ID, serial
    ''' and settings for StartWriteSetting. The database is opened before the Try, so a connect
    ''' failure escapes to the caller's handler.
    ''' </summary>
    Private Sub StartReadSetting()

        Dim myDb As Common.DBCommon = Nothing
        ' One connection serves the whole routine and is passed to SettingReader.UpdateDataBase;
        ' early exits inside the Try still release it in the Finally.
        myDb = ConnectDb()
        Try
        lstLog.Items.Clear()
        BaseProcess.SetProcessCount(0)
        ' A total of 25 steps; the worker advances BaseProcess's process count against it, and it
        ' is set to 25 after the database update.
        OpenMsgForm(25)
        Dim SettingReader As New SettingReader(Me, mSVHID)
        SettingReader.ExecFlg = True
        SettingReader.ReadStart()
        ' Polls every 50 ms, redrawing the bar from the shared process count until the worker
        ' clears ExecFlg.
        Do While SettingReader.ExecFlg
            System.Threading.Thread.Sleep(50)
            UpdateMsgForm(BaseProcess.GetProcessCount)
        Loop
        ' For an unsupported meter the mode stays ReadSetting, so the next connection repeats the
        ' read.
        If SettingReader.IsNonTargetMeter Then
            CloseMsgForm()
            UnTargetConnectProcess()
            Exit Sub
        End If
        If SettingReader.ErrFlg = True Then
            MessageBox.Show("Unable to import setting information. " & SettingReader.Message, _
                            "Error ", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button1, _
                            MessageBoxOptions.DefaultDesktopOnly)
            ' On a read failure nothing is written and the next connection goes back to receiving
            ' data.
            _commMode = modeType.dataRecive
            CloseMsgForm()
            Exit Sub
        End If
        'DBアップデート処理
        Dim blnRes As Boolean = SettingReader.UpdateDataBase(myDb)
        ' Jumps the bar to 25 of 25 whether the update worked or not; the message box follows on
        ' failure.
        UpdateMsgForm(25)
        If Not blnRes Then
            MessageBox.Show("Unable to export setting information to database. " & SettingReader.Message, _
                            "Error ", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button1, _
                            MessageBoxOptions.DefaultDesktopOnly)
            _commMode = modeType.dataRecive
            CloseMsgForm()
            Exit Sub
        End If
        ' Kept for StartWriteSetting, which loads the row of this terminal and serial and compares
        ' the serial; Nothing becomes "".
        mReadTermID = SettingReader.GetTermID
        If mReadTermID Is Nothing Then
            mReadTermID = ""
        End If
        mReadSerialNo = SettingReader.GetSerialNo
        If mReadSerialNo Is Nothing Then
            mReadSerialNo = ""
        End If
        ' These three fields are the only hand-off to StartWriteSetting, which reads them later.
        mReadSetting = SettingReader.GetSettingInfo

        CloseMsgForm()
        ' ReleaseDb cannot clear the local, so it is set to Nothing here and the Finally's
        ' ReleaseDb then does nothing.
        ReleaseDb(myDb)
        myDb = Nothing
        MessageBox.Show("Import of settings is completed. Disconnect the cable.", _
                       "Message ", _
                       MessageBoxButtons.OK, MessageBoxIcon.Information, _
                       MessageBoxDefaultButton.Button1, _
                       MessageBoxOptions.DefaultDesktopOnly)
        client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_READ_SETTING))
        addLog("Socket", "CommManに'SettingReadEnd'を送信")
        ' Unlike the other routines this success path leaves the mode at ReadSetting, so another
        ' connection reads the settings again until a command changes the mode.
        _commMode = modeType.ReadSetting
        Finally
            ' Covers every exit from the Try: normal, early Exit Sub and exception.
            ReleaseDb(myDb)
        End Try

    End Sub

    ''' <summary>
    ''' Loads stored settings for the last read terminal and serial, asks for confirmation when the
    ''' connected meter's serial differs, writes the settings to the meter and replies
    ''' MeterWriteEnd. Every exit returns the mode to dataRecive except the unsupported-meter path.
    ''' </summary>
    Private Sub StartWriteSetting()

        Dim myDb As Common.DBCommon = ConnectDb
        Try
        BaseProcess.SetProcessCount(0)
        OpenWriteMsgForm(25)
        Dim SettingWriter As New SettingWriter(Me, mSVHID)
        ' Guards against StartReadSetting never having run, so GetSettingData and Equals below get
        ' "" rather than Nothing.
        mReadTermID = If(mReadTermID Is Nothing, "", mReadTermID)
        mReadSerialNo = If(mReadSerialNo Is Nothing, "", mReadSerialNo)

        ' A null TermID in the result is treated as "no stored settings found" just below.
        Dim dtSetting As Setting.Info = SettingWriter.GetSettingData(myDb, mReadTermID, mReadSerialNo)
        UpdateWriteMsgForm(1)
        ' Failure here happens before anything is written to the meter.
        If IsNothing(dtSetting.TermID) = True Then
            MessageBox.Show("Unable to import setting information. " & SettingWriter.Message, _
                            "Error", _
                           MessageBoxButtons.OK, MessageBoxIcon.Error, _
                           MessageBoxDefaultButton.Button1, _
                           MessageBoxOptions.DefaultDesktopOnly)
            _commMode = modeType.dataRecive
            CloseWriteMsgForm()
            Exit Sub
        End If

        ' GetSerialNo is compared before the write starts; for example a read serial of "" never
        ' matches a real serial, so the user is always asked after no prior read.
        If Not mReadSerialNo.Equals(SettingWriter.GetSerialNo) Then
            If MessageBox.Show("Meter serial No. is different. Are you sure to rewrite? ", _
                               "Check", _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                               MessageBoxDefaultButton.Button1, _
                               MessageBoxOptions.DefaultDesktopOnly) = Windows.Forms.DialogResult.No Then

                MessageBox.Show("Registry of setting information is cancelled. ", _
                                "Message", _
                               MessageBoxButtons.OK, MessageBoxIcon.Information, _
                               MessageBoxDefaultButton.Button1, _
                               MessageBoxOptions.DefaultDesktopOnly)

                _commMode = modeType.dataRecive
                CloseWriteMsgForm()
                Exit Sub
            End If
        End If

        ' Counting starts at 1 because the load above already drew step 1 of 25.
        BaseProcess.SetProcessCount(1)
        SettingWriter.ExecFlg = True
        SettingWriter.WriteStart(dtSetting)
        Do While SettingWriter.ExecFlg
            System.Threading.Thread.Sleep(50)
            UpdateWriteMsgForm(BaseProcess.GetProcessCount)
        Loop
        ' As in the other routines, the mode is left unchanged for unsupported meters.
        If SettingWriter.IsNonTargetMeter Then
            CloseWriteMsgForm()
            UnTargetConnectProcess()
            Exit Sub
        End If
        If SettingWriter.ErrFlg = True Then
            MessageBox.Show("Unable to export setting information. " & SettingWriter.Message, _
                            "Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button1, _
                            MessageBoxOptions.DefaultDesktopOnly)
            _commMode = modeType.dataRecive
            CloseWriteMsgForm()
            Exit Sub
        End If
        ' The reply goes out before the progress form closes and before the completion message is
        ' acknowledged.
        client.Send(System.Text.Encoding.UTF8.GetBytes(SOCKET_RES_WRITE_SETTING))
        addLog("Socket", "CommManに'" & SOCKET_RES_WRITE_SETTING & "'を送信")
        CloseWriteMsgForm()
        ReleaseDb(myDb)
        myDb = Nothing
        MessageBox.Show("Export is completed. Disconnect the cable. Receive the current settings to set new ones. ", _
                        "Message", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1, _
                        MessageBoxOptions.DefaultDesktopOnly)
        ' A finished write returns to data receiving, so the next connection reads data rather
        ' than writing again.
        _commMode = modeType.dataRecive
        Finally
            ReleaseDb(myDb)
        End Try
    End Sub

    ''' <summary>
    ''' Clears either stored measurements or settings on the meter, depending on _clearMode, and
    ''' replies "ClearEnd". It has no Try, so exceptions reach Connect_HID's handler.
    ''' </summary>
    Private Sub StartDataClear()
        BaseProcess.SetProcessCount(0)
        ' A total of 3 steps, driven by the worker through BaseProcess's process count.
        OpenWriteMsgForm(3)
        Dim ClearData As New ClearData(Me, mSVHID)
        Dim strMsg As String = ""
        Dim strCmd As String = ""
        ClearData.ExecFlg = True
        ' _clearMode is read once here and again below to pick the messages.
        ClearData.ClearStart(_clearMode)
        Do While ClearData.ExecFlg
            System.Threading.Thread.Sleep(50)
            UpdateWriteMsgForm(BaseProcess.GetProcessCount)
        Loop
        If ClearData.IsNonTargetMeter Then
            CloseWriteMsgForm()
            UnTargetConnectProcess()
            Exit Sub
        End If
        ' Only MeasData and SettingData have error texts; for any other value the box shows just
        ' the worker's message.
        If ClearData.ErrFlg = True Then
            Select Case _clearMode
                Case ClearData.clearType.MeasData
                    strMsg = "Unable to delete memory data. "
                Case ClearData.clearType.SettingData
                    strMsg = "Unable to initialize settings. "
            End Select
            MessageBox.Show(strMsg & ClearData.Message, _
                            "Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button1, _
                            MessageBoxOptions.DefaultDesktopOnly)
            _commMode = modeType.dataRecive
            CloseWriteMsgForm()
            Exit Sub
        End If
        ' Both clear types send the same reply text; only the user message differs.
        Select Case _clearMode
            Case ClearData.clearType.MeasData
                strMsg = "Memory data is deleted. Disconnect the cable. "
                strCmd = "ClearEnd"
            Case ClearData.clearType.SettingData
                strMsg = "Settings are initialized. Disconnect the cable. "
                strCmd = "ClearEnd"
        End Select
        ' For a clear type other than the two listed strCmd stays "" and an empty byte array is
        ' sent.
        client.Send(System.Text.Encoding.UTF8.GetBytes(strCmd))
        addLog("Socket", "CommManに'" + strCmd + "'を送信")
        CloseWriteMsgForm()
        MessageBox.Show(strMsg, _
                       "Message", _
                       MessageBoxButtons.OK, MessageBoxIcon.Information, _
                       MessageBoxDefaultButton.Button1, _
                       MessageBoxOptions.DefaultDesktopOnly)
        ' Every finished clear returns to data receiving.
        _commMode = modeType.dataRecive
    End Sub

    ''' <summary>
    ''' Decides whether a removal notification concerns this meter by reading the broadcast header,
    ''' then the full interface structure with its name, and comparing that name to
    ''' mMyDevicePathName ignoring case. Errors show a message and return False.
    ''' </summary>
    Public Function CheckMyDeviceNotification(ByVal m As Message) As Boolean

        Try
            Dim devBroadcastDeviceInterface As New DeviceManagement.DEV_BROADCAST_DEVICEINTERFACE_1()
            Dim devBroadcastHeader = New DeviceManagement.DEV_BROADCAST_HDR
            ' The header alone is marshalled first to learn the device type and total size before
            ' the variable-length name is read.
            System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, devBroadcastHeader)

            ' Only device-interface broadcasts carry a path name; other types return False at
            ' once.
            If (devBroadcastHeader.dbch_devicetype = DeviceManagement.DBT_DEVTYP_DEVICEINTERFACE) Then
                Dim strSize As Integer
                ' The dbch_name is declared as a 1 character array but is really a variable length string
                ' that can be read in C++ as a null-terminated string. To read it,
                ' marshal the LParam into the beginning of the string, and then
                ' marshal that into the header.
                strSize = ((devBroadcastHeader.dbch_size - 32) / 2)
                ' For example a dbch_size of 100 gives (100 - 32) / 2 = 34 characters; New
                ' Char(34) makes 35 slots, and only the first 34 are compared below.
                devBroadcastDeviceInterface.dbcc_name = New Char(strSize) {}

                'LParamからdevBroadcastDeviceInterfaceに変換
                System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, devBroadcastDeviceInterface)

                ' Compare with True ignores case, so paths differing only in letter case still
                ' match.
                If String.Compare(New String(devBroadcastDeviceInterface.dbcc_name, 0, strSize), mMyDevicePathName, True) = 0 Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("CheckMyDeviceNotification Error:" & vbCrLf & ex.Message, _
                                                 "Error", _
                                                 MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                                 MessageBoxDefaultButton.Button1, _
                                                 MessageBoxOptions.DefaultDesktopOnly)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends a timestamped "p1 --&gt; p2" line to lstLog and scrolls to it. It touches the
    ''' control directly, so callers on socket threads go through BeginInvoke.
    ''' </summary>
    Public Sub addLog(ByVal p1 As String, ByVal p2 As String)
        Try
            ' The list is emptied once it holds more than 1000 lines; for example the call that
            ' finds 1001 lines leaves just the new line.
            If lstLog.Items.Count > 1000 Then
                lstLog.Items.Clear()
            End If

            Dim strMsg As String = Now.ToString("HH:mm:ss") & " " & p1 & " --> " & p2
            lstLog.Items.Add(strMsg)
            ' Selecting the last item keeps the newest entry in view.
            lstLog.SelectedIndex = lstLog.Items.Count - 1
            lstLog.Refresh()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("addLog Error" + vbNewLine + ex.Message, _
                                              "Error", _
                                              MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                              MessageBoxDefaultButton.Button1, _
                                              MessageBoxOptions.DefaultDesktopOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Returns this machine's INF_ENVIRONMENT rows, keyed by MachineName; the connection is
    ''' released even if the query throws, and the exception then propagates.
    ''' </summary>
    Private Function GetEnviromentData() As DataTable
        Dim dtRtn As DataTable
        Dim myDb As DorveTec.Common.DBCommon = ConnectDb()
        Dim sqlSelect As String

        Try
            ' MachineName is put into the literal without doubling quotes, unlike the patient
            ' lookups.
            sqlSelect = "SELECT * FROM INF_ENVIRONMENT WHERE TERM_ID ='" & System.Environment.MachineName & "'"
            dtRtn = myDb.GetDataTable(sqlSelect)
        Finally
            ReleaseDb(myDb)
        End Try
        Return dtRtn
    End Function

    ''' <summary>
    ''' True only when the first INF_MASTER row has SEND_SETTING_KBN "1"; null, other values or any
    ''' exception, including an empty table, give False.
    ''' </summary>
    Private Function GetIsSettingSend() As Boolean
        Dim dtRtn As DataTable
        Dim rtnBool As Boolean = False
        Try
            dtRtn = GetMasterRec()
            If Not IsDBNull(dtRtn.Rows(0)("SEND_SETTING_KBN")) Then
                If dtRtn.Rows(0)("SEND_SETTING_KBN") = "1" Then
                    rtnBool = True
                End If
            End If
            Return rtnBool
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Normalises RECEIVE_MODE of the first INF_MASTER row to "1" or "0", with null giving "0";
    ''' StartDataRecive treats "1" as web mode.
    ''' </summary>
    Public Function GetCommValue() As String
        Dim dtMaster As DataTable = GetMasterRec()
        Dim rtnValue As String

        If IsDBNull(dtMaster.Rows(0)("RECEIVE_MODE")) Then
            rtnValue = "0"
            Return rtnValue
        End If
        If dtMaster.Rows(0)("RECEIVE_MODE") = "1" Then
            rtnValue = "1"
        Else
            rtnValue = "0"
        End If
        Return rtnValue
    End Function
    ''' <summary>
    ''' Reads the whole INF_MASTER table; callers look only at its first row.
    ''' </summary>
    Private Function GetMasterRec() As DataTable
        Dim dtRtn As DataTable
        Dim myDb As DorveTec.Common.DBCommon = ConnectDb()
        Dim sqlSelect As String

        Try
            Dim term As String = System.Environment.MachineName


            sqlSelect = "SELECT * FROM INF_MASTER "
            dtRtn = myDb.GetDataTable(sqlSelect)
            ' Returns Nothing when the table is empty; the Finally still releases the connection.
            If dtRtn.Rows.Count = 0 Then
                Return Nothing
            End If
        Finally
            ReleaseDb(myDb)
        End Try
        Return dtRtn
    End Function

    ''' <summary>
    ''' Runs on the socket callback thread. It parses one command message and updates the mode and
    ''' patient fields that the next Connect_HID reads, except UNLOAD, which shuts the program down
    ''' through EndProcess.
    ''' </summary>
    Private Sub SetMode(ByVal strMode As String)
        Dim strWork As String
        ' BeginInvoke moves the log write to lstLog's UI thread without waiting for it.
        lstLog.BeginInvoke(Sub() addLog("Socket", strMode + "受信"))

        ' Only the text before the first separator is matched; for example "PatientRead",
        ' separator, "P001" matches PatientRead.
        If strMode.Contains(REP_STR) Then
            strWork = Split(strMode, REP_STR)(0)
        Else
            strWork = strMode
        End If
        ' Commands only set state; nothing starts until the meter is next connected, except
        ' UNLOAD.
        Select Case strWork
            Case SOCKET_CMD_DATA_RECEIVE
                _commMode = modeType.dataRecive
                ' A plain data-receive command drops any earlier patient selection.
                isPatientSelected = False
                reciveSerialNo = ""
            Case SOCKET_CMD_READ_SETTING
                _commMode = modeType.ReadSetting
            Case SOCKET_CMD_WRITE_SETTING
                _commMode = modeType.WriteSettig
            Case SOCKET_CMD_CLEAR_DATA
                _commMode = modeType.DataClear
                _clearMode = ClearData.clearType.MeasData
            Case SOCKET_CMD_CLEAR_SETTING
                _commMode = modeType.DataClear
                _clearMode = ClearData.clearType.SettingData
            Case SOCKET_CMD_PATIENT_READ
                _commMode = modeType.dataRecive
                isPatientSelected = True
                ' Takes the second field as the patient ID; a PatientRead without a separator
                ' throws here.
                recivePatientId = Split(strMode, REP_STR)(1)
                reciveSerialNo = ""
            Case SOCKET_CMD_UNLOAD
                ' EndProcess closes the socket that this callback is reading from and posts the
                ' form's close to the UI thread.
                EndProcess()
            Case Else
                lstLog.BeginInvoke(Sub() addLog("Socket", strMode + "は未対応コマンド!!"))
        End Select

    End Sub


    ''' <summary>
    ''' Completes a receive, appends the bytes and, once nothing more is waiting on the socket,
    ''' hands the joined text to SetMode as one command before posting the next receive. Any other
    ''' exception ends the chain silently.
    ''' </summary>
    Private Sub ReceiveDataCallback(ByVal ar As IAsyncResult)
        Try
            Dim ar2 As AsyncStateObject = _
                CType(ar.AsyncState, AsyncStateObject)
            Dim n As Integer
            Try
                '受信する
                n = ar2.Socket.EndReceive(ar)
            Catch ex As ObjectDisposedException
                ' Disposed or reset connections close client and stop receiving; no new receive is
                ' posted after these.
                client.Close()
                client = Nothing
                addLog("Socket", "クライアントは切断されました。")
                Exit Sub
            Catch ex As System.Net.Sockets.SocketException
                client.Close()
                client = Nothing
                addLog("Socket", "クライアントは強制的に切断されました。")
                Exit Sub
            End Try

            ' Zero bytes means the peer closed its side; the socket is closed and the chain stops.
            If n <= 0 Then
                '切断された
                ar2.Socket.Close()
                Exit Sub
            End If
            'データを蓄積する
            ar2.ReceivedData.Write(ar2.ReceiveBuffer, 0, n)


            ' A message counts as complete when Available is 0, so two commands arriving together
            ' are decoded as one string.
            If ar2.Socket.Available = 0 Then
                SetMode(System.Text.Encoding.UTF8.GetString(ar2.ReceivedData.ToArray()))
                ar2.ReceivedData.Close()
                ar2.ReceivedData = New MemoryStream
            End If

            ' Reuses the same state object, so partial data kept in ReceivedData carries over to
            ' the next callback.
            ar2.Socket.BeginReceive(ar2.ReceiveBuffer, 0, ar2.ReceiveBuffer.Length, _
            SocketFlags.None, _
            AddressOf ReceiveDataCallback, ar2)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Completes an accept, replaces client with the new connection either way, queues the next
    ''' accept and starts receiving on the new socket. A failed EndAccept stops accepting.
    ''' </summary>
    Private Sub AcceptCallback(ByVal ar As IAsyncResult)
        Try
            Dim soc As Socket = CType(ar.AsyncState, Socket)
            'ConnectionRequestCallbackが呼び出されたとき、
            ' 接続済みのSocketを作成する
            'ObjectDisposedExceptionが発生した場合は、終了する
            Try
                ' The two branches differ only in the log text: a first connection or a repeated
                ' one.
                If IsNothing(client) Then
                    client = soc.EndAccept(ar)
                    addLog("Socket", "クライアントが接続しました。")
                Else
                    client = soc.EndAccept(ar)
                    addLog("Socket", "接続再要求がありました。")
                End If

            Catch ex As Exception
                Exit Sub
            End Try
            ' 再び接続要求を受け付ける
            soc.BeginAccept(AddressOf AcceptCallback, soc)
            'データを受信する
            StartReceive(client)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Opens the read progress form: the full-screen MaximumMsgForm when this machine's LOCK_STATUS
    ''' and START_LOCK are both "1", otherwise DialogMsgForm. Failures, such as no environment row,
    ''' are swallowed and leave no form open.
    ''' </summary>
    Private Sub OpenReadMsgForm(ByVal prmProcess As Integer)
        Try
            Dim dt As DataTable = GetEnviromentData()
            ' VB's And evaluates both columns; a null in either makes the comparison throw into
            ' the empty Catch.
            If dt.Rows(0)("LOCK_STATUS") = "1" And dt.Rows(0)("START_LOCK") = "1" Then
                _IsMaximumOpen = True
                MaximumMsgForm = New MaximumMsgForm
                With MaximumMsgForm
                    .StartPosition = FormStartPosition.Manual
                    .Location = New Point(0, 0)
                    .TopMost = True
                    .Show()
                    .Visible = True
                    .PnlProgressChild.Visible = True
                    .PnlProgress.Visible = True
                    .lblCount.Text = "0"
                    .lblProgressPercent.Text = "0"
                    .PnlProgressChild.Width = 0
                    .lblAllcount.Text = CStr(prmProcess)
                    ' A total of 0 hides the count display; UpdateReadMsg shows it again when the
                    ' worker reports a positive total.
                    If .lblAllcount.Text = "0" Then
                        .pnlValue.Visible = False
                    Else
                        .pnlValue.Visible = True
                    End If
                End With
            Else
                _IsMaximumOpen = False
                DialogMsgForm = New DialogMsgForm
                With DialogMsgForm
                    .StartPosition = FormStartPosition.Manual
                    .Location = New Point(0, 0)
                    .TopMost = True
                    .Show()
                    .Visible = True
                    .PnlProgressChild.Visible = True
                    .PnlProgress.Visible = True
                    .lblCount.Text = "0"
                    .PnlProgressChild.Width = 0
                    .lblAllcount.Text = CStr(prmProcess)
                    If .lblAllcount.Text = "0" Then
                        .lblCount.Visible = False
                        .Label2.Visible = False
                        .lblAllcount.Visible = False
                    Else
                        .lblCount.Visible = True
                        .Label2.Visible = True
                        .lblAllcount.Visible = True

                    End If
                End With
            End If
            ' Lets the new form paint before the calling routine enters its polling loop.
            Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the progress form for StartReadSetting with its count labels hidden. The full-screen
    ''' form is used only in dataRecive mode with LOCK_STATUS "1", while StartReadSetting runs in
    ''' ReadSetting mode; UpdateMsgForm only updates DialogMsgForm.
    ''' </summary>
    Private Sub OpenMsgForm(ByVal prmProcess As Integer)
        Dim dt As DataTable = GetEnviromentData()
        ' AndAlso skips the column test when the mode is not dataRecive; with no environment row
        ' the Rows(0) access throws to the caller.
        If _commMode = modeType.dataRecive AndAlso dt.Rows(0)("LOCK_STATUS") = "1" Then
            _IsMaximumOpen = True
            MaximumMsgForm = New MaximumMsgForm
            With MaximumMsgForm
                .StartPosition = FormStartPosition.Manual
                .Location = New Point(0, 0)
                .TopMost = True
                .Show()
                .Visible = True
                .PnlProgressChild.Visible = True
                .PnlProgress.Visible = True
                .lblCount.Text = "0"
                .lblProgressPercent.Text = "0"
                .PnlProgressChild.Width = 0
                .lblAllcount.Text = CStr(prmProcess)

                .pnlValue.Visible = False
            End With
        Else
            _IsMaximumOpen = False
            DialogMsgForm = New DialogMsgForm
            With DialogMsgForm
                .StartPosition = FormStartPosition.Manual
                .Location = New Point(0, 0)
                .TopMost = True
                .Show()
                .Visible = True
                .PnlProgressChild.Visible = True
                .PnlProgress.Visible = True
                .lblCount.Text = "0"
                .PnlProgressChild.Width = 0
                .lblAllcount.Text = CStr(prmProcess)
                .lblCount.Visible = False
                .Label2.Visible = False
                .lblAllcount.Visible = False

            End With
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Entry point the read loop and worker use for progress: ignores a negative total or an
    ''' unchanged count, then marshals the redraw to the UI thread with Invoke, which waits for it.
    ''' </summary>
    Public Sub UpdateReadMsgForm(ByVal nCount As Integer, Optional ByVal AllCount As Integer = -1)
        Try
            If AllCount < 0 Then
                Exit Sub
            End If
            ' Skipping repeated counts spares the UI thread, since StartDataRecive's loop calls
            ' this continuously.
            If _BefCount = nCount Then
                Exit Sub
            End If
            ' Invoke runs UpdateReadMsg on the form's thread even when called from a worker
            ' thread.
            Me.Invoke(New UpdateReadMsgDelegate(AddressOf UpdateReadMsg), nCount, AllCount)
        Catch ex As Exception
            MessageBox.Show("UpdateReadMsgForm Error：" & ex.Message)
        End Try
    End Sub
    Public Delegate Sub UpdateReadMsgDelegate(ByVal nCount As Integer, ByVal AllCount As Integer)
    ''' <summary>
    ''' Redraws whichever form _IsMaximumOpen names; a total of 0 or less returns before any
    ''' division, so the bar never divides by zero.
    ''' </summary>
    Private Sub UpdateReadMsg(ByVal nCount As Integer, Optional ByVal AllCount As Integer = -1)
        Try
            If AllCount <= 0 Then
                Exit Sub
            End If
            If _IsMaximumOpen Then
                If IsNothing(MaximumMsgForm) Then
                    Exit Sub
                End If
                With MaximumMsgForm
                    .lblCount.Text = CStr(nCount)
                    If AllCount > 0 Then
                        .lblAllcount.Text = CStr(AllCount)
                        .pnlValue.Visible = True
                    End If
                    ' Width scales with the count; for example a 300-pixel panel with 5 of 20 done
                    ' gives 300 * 0.25 = 75 pixels.
                    .PnlProgressChild.Width = .PnlProgress.Width * (nCount / CDbl(.lblAllcount.Text))
                    ' With the same 5 of 20 this shows CInt(25) = 25 percent; only the full-screen
                    ' form has a percentage label.
                    .lblProgressPercent.Text = CInt((nCount / AllCount) * 100)
                End With

            Else
                If IsNothing(DialogMsgForm) Then
                    Exit Sub
                End If
                With DialogMsgForm
                    .lblCount.Text = CStr(nCount)
                    If AllCount > 0 Then
                        .lblAllcount.Text = CStr(AllCount)
                        .lblAllcount.Visible = True
                        .lblCount.Visible = True
                        .Label2.Visible = True
                    End If
                    .PnlProgressChild.Width = .PnlProgress.Width * (nCount / CDbl(.lblAllcount.Text))
                End With
            End If
            ' Recorded only after a successful redraw, so a failed update is retried on the next
            ' call with the same count.
            _BefCount = nCount
            Application.DoEvents()
        Catch ex As Exception
            Dim err As String = ex.Message
            Dim err2 As String = ex.Message

            MessageBox.Show("UpdateReadMsg Error：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets DialogMsgForm's count and bar from a late-bound count against the total in lblAllcount;
    ''' for example 5 of 25 on a 200-pixel panel gives 40 pixels. Errors, including a missing form,
    ''' are swallowed.
    ''' </summary>
    Public Sub UpdateMsgForm(ByVal nCount)

        Try
            DialogMsgForm.lblCount.Text = nCount
            DialogMsgForm.PnlProgressChild.Width = DialogMsgForm.PnlProgress.Width * (nCount / DialogMsgForm.lblAllcount.Text)
            DialogMsgForm.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            Dim err As String = ex.Message
            Dim err2 As String = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' Hides and closes whichever read progress forms exist; the fields keep their references, so
    ''' later Nothing checks still pass.
    ''' </summary>
    Private Sub CloseMsgForm()
        If Not IsNothing(DialogMsgForm) Then
            DialogMsgForm.Visible = False
            DialogMsgForm.Close()
        End If
        If Not IsNothing(MaximumMsgForm) Then
            MaximumMsgForm.Visible = False
            MaximumMsgForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Creates a new progress form for write and clear on every call, with a fixed total and hidden
    ''' count labels.
    ''' </summary>
    Private Sub OpenWriteMsgForm(ByVal prmProcess As Integer)
        DialogWriteMsgForm = New DialogWriteMsgForm
        With DialogWriteMsgForm
            .StartPosition = FormStartPosition.Manual
            .Location = New Point(0, 0)
            .TopMost = True
            .Show()
            .Visible = True
            .PnlProgressChild.Visible = True
            .PnlProgress.Visible = True
            .lblCount.Text = "0"
            .PnlProgressChild.Width = 0
            .lblAllcount.Text = CStr(prmProcess)
            .lblCount.Visible = False
            .Label2.Visible = False
            .lblAllcount.Visible = False
        End With
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Same calculation as UpdateMsgForm on DialogWriteMsgForm; for example step 1 of 25 on a
    ''' 250-pixel panel gives 10 pixels.
    ''' </summary>
    Public Sub UpdateWriteMsgForm(ByVal nCount)

        Try
            DialogWriteMsgForm.lblCount.Text = nCount
            DialogWriteMsgForm.PnlProgressChild.Width = DialogWriteMsgForm.PnlProgress.Width * (nCount / DialogWriteMsgForm.lblAllcount.Text)
            DialogWriteMsgForm.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            Dim err As String = ex.Message
            Dim err2 As String = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' Assumes OpenWriteMsgForm has run; with no form it throws.
    ''' </summary>
    Private Sub CloseWriteMsgForm()
        DialogWriteMsgForm.Visible = False
        DialogWriteMsgForm.Close()
    End Sub

    ''' <summary>
    ''' Lets non-UI threads show the end message; Invoke blocks the caller until the modal dialog is
    ''' dismissed.
    ''' </summary>
    Public Sub ShowEndMessageForm(ByVal strMsg As String)
        Try
            Me.Invoke(New ShowMessageEndDelegate(AddressOf ShowEndMessage), strMsg)
        Catch ex As Exception
            MessageBox.Show("ShowEndMessageForm Erro" & ex.Message)
        End Try
    End Sub

    Public Delegate Sub ShowMessageEndDelegate(ByVal prmStr As String)
    ''' <summary>
    ''' Closes the read progress form chosen by _IsMaximumOpen and any write form, activates the
    ''' main form, then shows the matching end dialog modally. An empty strMsg keeps the dialog's
    ''' own default text.
    ''' </summary>
    Private Sub ShowEndMessage(ByVal strMsg As String)
        Try
            If _IsMaximumOpen Then
                If Not IsNothing(MaximumMsgForm) Then
                    MaximumMsgForm.TopMost = False
                    MaximumMsgForm.Visible = False
                    MaximumMsgForm.Close()
                End If
            Else
                If Not IsNothing(DialogMsgForm) Then
                    DialogMsgForm.TopMost = False
                    DialogMsgForm.Visible = False
                    DialogMsgForm.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error1" & ex.Message)
        End Try

        Try
            If Not IsNothing(DialogWriteMsgForm) Then
                DialogWriteMsgForm.TopMost = False
                DialogWriteMsgForm.Visible = False
                DialogWriteMsgForm.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Error2" & ex.Message)
        End Try
        ' Activating first helps the top-most end dialog open in front instead of behind the
        ' closed progress forms.
        Activate()
        If _IsMaximumOpen Then
            Dim mMaximunEndMsgForm As New MaximunEndMsgForm
            mMaximunEndMsgForm.TopMost = True
            If strMsg <> "" Then
                mMaximunEndMsgForm.lblMessage.Text = strMsg
            End If
            mMaximunEndMsgForm.ShowDialog()
            mMaximunEndMsgForm.Dispose()
            mMaximunEndMsgForm = Nothing
        Else
            Dim mEndMessageForm As New EndMessageForm
            mEndMessageForm.TopMost = True
            If strMsg <> "" Then
                mEndMessageForm.Label1.Text = strMsg
            End If
            mEndMessageForm.ShowDialog()
            mEndMessageForm = Nothing
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lstLog.Items.Clear()
    End Sub

    ''' <summary>
    ''' These buttons only set the mode; the work happens when the meter next connects.
    ''' </summary>
    Private Sub btnReadSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadSetting.Click
        _commMode = modeType.ReadSetting
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        _commMode = modeType.WriteSettig
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        _commMode = modeType.DataClear
    End Sub

    ''' <summary>
    ''' The values Connect_HID dispatches on; dataRecive is the default the routines return to.
    ''' </summary>
    Private Enum modeType As Integer
        dataRecive
        ReadSetting
        WriteSettig
        DataClear
    End Enum

    ''' <summary>
    ''' Index 0 selects measurement clearing and 1 settings clearing; other indexes leave _clearMode
    ''' unchanged.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Select Case ComboBox1.SelectedIndex
            Case 0
                _clearMode = ClearData.clearType.MeasData
            Case 1
                _clearMode = ClearData.clearType.SettingData
        End Select
    End Sub

    Private Sub EndToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndToolStripMenuItem.Click
        EndProcess()
    End Sub

    ''' <summary>
    ''' Shuts the program down from the menu or the UNLOAD command: closes the socket, drops the HID
    ''' wrapper and posts Close to the UI thread so the socket thread does not close the form
    ''' itself.
    ''' </summary>
    Private Sub EndProcess()
        Try
            isEndByContextMenu = True
            If Not (IsNothing(client)) Then
                Try
                    ' Disconnect errors are ignored so the Close below still runs.
                    client.Disconnect(False)
                Catch ex As Exception
                End Try
                client.Close()
            End If
            mSVHID = Nothing
            ' BeginInvoke returns at once; FormClosing then sees isEndByContextMenu and exits the
            ' process.
            Me.BeginInvoke(Sub()
                               [Close]()
                           End Sub)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A user close without the EndProcess flag hides the window to the tray and cancels; an
    ''' EndProcess close or any other close reason removes the tray icon and exits the process.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            If isEndByContextMenu Then
                NotifyIcon1.Visible = False
                NotifyIcon1.Dispose()
                GC.Collect()
                Environment.Exit(0)
            End If
            ' Hiding keeps the socket and device handling running in the background.
            Me.Visible = False
            e.Cancel = True
            Return
        Else
            NotifyIcon1.Visible = False
            NotifyIcon1.Dispose()
            GC.Collect()
            Environment.Exit(0)
        End If
    End Sub

    ''' <summary>
    ''' Clicking the tray icon restores the window only while Ctrl is held; a plain click does
    ''' nothing.
    ''' </summary>
    Private Sub NotifyIcon1eClick _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click
        Try
            'キーが押されているとき
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Me.Show()
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Shared error box used by the catch blocks; DefaultDesktopOnly shows it on the default
    ''' desktop, and any failure to show it is ignored.
    ''' </summary>
    Public Shared Sub ShowErrorMessage(ByVal prmErr As String)
        Try
            System.Windows.Forms.MessageBox.Show(prmErr, _
                                                 "DorveTecS Error", _
                                                 MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                                 MessageBoxDefaultButton.Button1, _
                                                 MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
        End Try
    End Sub

End Class
