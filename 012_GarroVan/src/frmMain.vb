' Runs a card-reader session over a serial port as a step machine, and can be closed remotely over
' TCP. A button puts the reader into continuous inventory; each reply chunk raised by
' ComPort_DataReceived is appended to mReceiveData, and the case for mReceiveMode waits for a
' minimum byte count, checks a few bytes and chooses next_action. NextSendCommand then builds the
' next BaseCmd frame, sets mReceiveMode to the step whose reply it expects, clears the byte count
' and writes the frame, so mReceiveMode, mReceiveDataIndex, mLoopBuffer and mDeviceMemory are
' shared by both methods and by the serial event thread. The steps read header and memory blocks
' into mDeviceMemory, write measurement and QC files, and may rewrite the device clock before a
' message box and a return to inventory mode. When started with a port argument, a socket client
' connects to this host and closes the form on an UNLOAD message; worker threads reach controls
' through Me.Invoke on the delegate fields.
Imports System.IO.Ports
Imports GarroVan.Common

''' <summary>
''' Remember(Classified) This form is for TEST
''' </summary>
''' <remarks></remarks>
<Obsolete("frmMain is Test form")> _
Public Class frmMain

    ''' <summary>
    ''' Socket to the local TCP server. InitSocket sets it only when a port argument is given,
    ''' ReceiveDataCallback sets it to Nothing when a receive fails, and EndProcess closes it.
    ''' </summary>
    Dim client As System.Net.Sockets.Socket = Nothing
    ''' <summary>
    ''' Command-line arguments as returned by Environment.GetCommandLineArgs. Element 0 is the
    ''' program path, so the first real argument is element 1.
    ''' </summary>
    Private Cmds As String() = Nothing
    ''' <summary>
    ''' Server port text taken from the first command-line argument. The empty default means no
    ''' socket connection is made and the window is forced to a normal state.
    ''' </summary>
    Private _serverPort As String = ""
    ''' <summary>
    ''' Per-connection receive state passed as the BeginReceive state object. Each callback uses it
    ''' to find its socket, its fixed read buffer and the bytes gathered so far for the message
    ''' being built.
    ''' </summary>
    Private Class AsyncStateObject
        Public Socket As System.Net.Sockets.Socket
        Public ReceiveBuffer As Byte()
        Public ReceivedData As System.IO.MemoryStream
        Public Sub New(ByVal soc As System.Net.Sockets.Socket)
            Me.Socket = soc
            ' New Byte(1023) gives a 1024-byte read buffer. One BeginReceive fills at most this
            ' many bytes, and longer messages are collected across callbacks in ReceivedData.
            Me.ReceiveBuffer = New Byte(1023) {}
            Me.ReceivedData = New System.IO.MemoryStream
        End Sub
    End Class
    ''' <summary>
    ''' Reopens the serial port on the number chosen in numCom; a value of 3 yields the name COM3.
    ''' Every SerialSend needs the port open, so this must run before a session is started. Closing
    ''' first lets the user switch ports without restarting.
    ''' </summary>
    Private Sub btnComOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComOpen.Click
        Try
            If ComPort.IsOpen = True Then
                ComPort.Close()
            End If
            ComPort.PortName = "COM" & numCom.Value
            ComPort.Open()
            ' On the UI thread Invoke runs the log delegate at once, so these lines appear before
            ' the handler returns.
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* ComPort Open")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
        Catch ex As Exception
            ' Failures such as a missing or busy port are only logged, and the port stays closed.
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the optional port argument, wires the three delegates, then connects the socket and
    ''' loads settings. The delegates must be assigned first because InitSocket, InitGUI and every
    ''' Catch below log through mSetTxtLogDelegate. ResetGUI creates the first DeviceMemory, which
    ''' the start button and the reply handler use.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' With a command line of the program plus 5000, Cmds has length 2 and _serverPort
            ' becomes 5000.
            Cmds = Environment.GetCommandLineArgs()
            If Cmds.Length > 1 Then
                _serverPort = Cmds(1)
            End If
            mSetTxtLogDelegate = AddressOf SetTxtLog
            mUpdateChkStatusDelegate = AddressOf UpdateChkStatus
            mResetGUIDelegate = AddressOf ResetGUI
            'server
            If _serverPort.Length = 0 Then
                ' A normal window is forced only when there is no argument. With a port argument
                ' the designer's window state is left as it is.
                Me.WindowState = FormWindowState.Normal
            End If
            ' InitSocket returns at once when _serverPort is empty, so without an argument no
            ' connection is tried.
            InitSocket()
            'INIファイルからの設定
            InitGUI()
            ResetGUI()

        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Copies three settings from the poct section of the setting XML into the controls. It falls
    ''' back to the control minimum, or to the first radio button, whenever a value is non-numeric,
    ''' out of range or unknown.
    ''' </summary>
    Private Sub InitGUI()
        Try
            Dim Value As String
            'COM
            Value = PgRfidXML.GetValueBySettingConfig("poct", "RFIDPortNo")
            ' IsNumeric accepts text like 1.5, which CInt then rounds to 2. Any value outside
            ' numCom's Minimum..Maximum falls back to Minimum, so setting Value does not throw.
            If IsNumeric(Value) Then
                If numCom.Maximum >= CInt(Value) And numCom.Minimum <= CInt(Value) Then
                    numCom.Value = CInt(Value)
                Else
                    numCom.Value = numCom.Minimum
                End If
            Else
                numCom.Value = numCom.Minimum
            End If

            '測定番号
            Value = PgRfidXML.GetValueBySettingConfig("poct", "RFIDMeasRenbanMode")
            ' Mode 0, any other number and non-numeric text all select the database as the source
            ' of the measurement number. Only mode 1 selects the fixed value and reads
            ' RFIDMeasRenbanNo, clamped the same way as the port number; GetDBReadIndex later
            ' checks which button is set.
            If IsNumeric(Value) Then
                Select Case CInt(Value)
                    Case 0
                        rdoGetMeasNOFromDB.Checked = True
                    Case 1
                        rdoGetMeasNOFromValue.Checked = True
                        Value = PgRfidXML.GetValueBySettingConfig("poct", "RFIDMeasRenbanNo")
                        If IsNumeric(Value) Then
                            If numMeasNOValue.Maximum >= CInt(Value) And numMeasNOValue.Minimum <= CInt(Value) Then
                                numMeasNOValue.Value = CInt(Value)
                            Else
                                numMeasNOValue.Value = numMeasNOValue.Minimum
                            End If
                        Else
                            numMeasNOValue.Value = numMeasNOValue.Minimum
                        End If
                    Case Else
                        rdoGetMeasNOFromDB.Checked = True
                End Select
            Else
                rdoGetMeasNOFromDB.Checked = True
            End If
            '患者ID
            Value = PgRfidXML.GetValueBySettingConfig("poct", "RFIDMeasIDMode")
            ' ID source: 1 selects the text box and loads RFIDTestMeasID into it as read, and
            ' every other value selects the device value. GET_MEAS_DATA reads these buttons when
            ' it writes the CSV lines.
            If IsNumeric(Value) Then
                Select Case CInt(Value)
                    Case 0
                        rdoMeasIDDevice.Checked = True
                    Case 1
                        rdoMeasIDTxtBox.Checked = True
                        Value = PgRfidXML.GetValueBySettingConfig("poct", "RFIDTestMeasID")
                        txtMeasIDTest.Text = Value

                    Case Else
                        rdoMeasIDDevice.Checked = True
                End Select
            Else
                rdoMeasIDDevice.Checked = True
            End If

        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Connects a TCP client to the first IPv4 address of this machine's own host name on
    ''' _serverPort, then starts the asynchronous receive loop. Connect is synchronous, so form
    ''' loading waits until it succeeds or fails.
    ''' </summary>
    Private Sub InitSocket()
        Try
            If _serverPort.Length = 0 Then
                Exit Sub
            End If

            Dim HostDNSName As String = "localhost"
            Dim HostIP As System.Net.IPAddress = Nothing
            Dim HstEntry As System.Net.IPHostEntry
            HstEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            ' The first InterNetwork entry wins and IPv6 entries are skipped, so a host with no
            ' IPv4 address leaves HostIP as Nothing.
            For Each work_ip As System.Net.IPAddress In HstEntry.AddressList
                If work_ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                    HostIP = work_ip
                    Exit For
                End If
            Next

            ' Without an IPv4 address no socket is created and nothing is logged; client stays
            ' Nothing.
            If HostIP Is Nothing Then
                Exit Sub
            End If
            ' Integer.Parse throws on non-numeric text, and IPEndPoint throws for ports outside
            ' 0..65535. Both land in the Catch, which shows a message box and leaves the form
            ' running without a socket.
            Dim EndPoint As New System.Net.IPEndPoint(HostIP, Integer.Parse(_serverPort))
            client = New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)

            client.Connect(EndPoint)

            ' The receive loop starts only after Connect succeeds; a failed Connect skips it.
            StartReceive(client)

        Catch ex As Exception
            MessageBox.Show("InitSocket Error" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Arms the first asynchronous receive with a fresh state object. Every later receive is
    ''' re-armed from ReceiveDataCallback with the same state, so only one receive is pending at a
    ''' time.
    ''' </summary>
    Private Sub StartReceive(ByVal soc As System.Net.Sockets.Socket)

        Dim state As New AsyncStateObject(soc)

        soc.BeginReceive(state.ReceiveBuffer, 0, state.ReceiveBuffer.Length, System.Net.Sockets.SocketFlags.None, New System.AsyncCallback(AddressOf ReceiveDataCallback), state)
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread for each completed receive. It appends the bytes, treats the
    ''' collected data as one message once the socket has nothing more queued, decodes it as UTF-8
    ''' for SetMode, and then re-arms itself. A zero-byte read or a socket exception ends the loop.
    ''' </summary>
    Private Sub ReceiveDataCallback(ByVal ar As System.IAsyncResult)
        'Receive完了時に呼び出される
        Try
            Dim state As AsyncStateObject = CType(ar.AsyncState, AsyncStateObject)

            Dim ret As Integer = 0
            Try
                ' EndReceive returns the byte count of this read. An ObjectDisposedException here
                ' follows a closed socket (for example after EndProcess), and a SocketException
                ' follows a dropped connection; both paths close client, clear it and stop without
                ' re-arming.
                ret = state.Socket.EndReceive(ar)
            Catch ex As System.ObjectDisposedException
                'サーバーから切断した場合
                client.Close()
                client = Nothing
                Me.Invoke(mSetTxtLogDelegate, "Socket Client is disconnected.")
                Exit Sub
            Catch ex As System.Net.Sockets.SocketException
                '強制的に接続を切断された場合
                client.Close()
                client = Nothing
                Me.Invoke(mSetTxtLogDelegate, "Socket Client is forcibly disconnected. ")
                Exit Sub
            End Try
            ' A count of 0 means the peer closed the connection. The socket is closed and no new
            ' receive is started, so the loop ends here.
            If ret <= 0 Then
                state.Socket.Close()

            Else
                ' Only the first ret bytes of the buffer are new; the rest may still hold data
                ' from an earlier read.
                state.ReceivedData.Write(state.ReceiveBuffer, 0, ret)
                ' Message boundaries come from Available: when nothing more is queued, all
                ' collected bytes go to SetMode and a new stream starts. Bytes arriving after that
                ' point begin the next message, so one sender message can reach SetMode in pieces
                ' if it arrives slowly.
                If state.Socket.Available = 0 Then
                    SetMode(System.Text.Encoding.UTF8.GetString(state.ReceivedData.ToArray()))
                    state.ReceivedData.Close()
                    state.ReceivedData = New System.IO.MemoryStream
                End If
                ' Re-arming after SetMode means a message is fully handled before the next read
                ' starts; the same buffer and state are reused.
                state.Socket.BeginReceive(state.ReceiveBuffer, 0, state.ReceiveBuffer.Length, System.Net.Sockets.SocketFlags.None, New System.AsyncCallback(AddressOf ReceiveDataCallback), state)
            End If
        Catch ex As Exception
            ' GetCurrentMethod().Name adds ReceiveDataCallback to the logged text. No receive is
            ' re-armed after such an error.
            Me.Invoke(mSetTxtLogDelegate, "Error:" & ex.Message & "[" & System.Reflection.MethodBase.GetCurrentMethod().Name & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Disconnects and closes the socket if it is still connected, then queues the form close.
    ''' BeginInvoke is used because this runs on the socket callback thread: it posts Close to the
    ''' UI thread without waiting for it.
    ''' </summary>
    Private Sub EndProcess()
        Try
            If Not IsNothing(client) Then
                If client.Connected Then
                    client.Disconnect(False)
                    client.Close()
                End If
            End If
            Me.BeginInvoke(Sub() Me.Close())
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' メッセージを受け取ってモードを切り替える
    ''' </summary>
    ''' <param name="strMode"></param>
    ''' <remarks></remarks>
    Private Sub SetMode(ByVal strMode As String)
        ' SetMode is reached from the socket thread, so the log line goes through Invoke and waits
        ' for the UI thread.
        Me.Invoke(mSetTxtLogDelegate, "Receive Socket:" & strMode)
        Dim kirimoji As String
        ' Text after the first Chr(4) is dropped, so UNLOAD followed by Chr(4) and more bytes
        ' compares as UNLOAD. Text without Chr(4) is compared whole.
        If strMode.Contains(Chr(4)) = True Then
            kirimoji = Split(strMode, Chr(4))(0)
        Else
            kirimoji = strMode
        End If

        ' Only the exact text UNLOAD has an effect; every other message is just logged above.
        Select Case kirimoji
            Case "UNLOAD"
                EndProcess()
            Case Else
        End Select

    End Sub


    ''' <summary>
    ''' Chkboxの更新
    ''' </summary>
    ''' <param name="UpdateKoumoku"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Enum STATUS_KOUMOKU
        ''' <summary>
        ''' Selector for UpdateChkStatus, where each member maps to one check box, label or the
        ''' progress bar. The numbers are not contiguous (9 and 12 to 20 are absent, for example),
        ''' and the code here matches members by name only.
        ''' </summary>
        PASSWORD_AUTH = 0
        HEADER_READ = 1
        DATA_COUNT = 2
        NEW_DATA_INDEX = 3
        CHK_DATA_READ = 4
        PRG_DATA_READ = 5
        CHK_QC_HIGH = 6
        CHK_QC_NORMAL = 7
        CHK_QC_LOW = 8
        MAKE_FILE = 10
        CHECK_JIKOKU = 11
        RF_HOST_ONLY = 21
        CHECK_SUM01 = 22
        TIME_SET_INFO01 = 23
        RF_EEPROM = 24
        CHECK_SUM02 = 32
        TIME_SET02 = 33
        TIME_SET_INFO02 = 34
    End Enum
    ''' <summary>
    ''' Applies one status value to its control, so it must run on the UI thread; worker code calls
    ''' it through mUpdateChkStatusDelegate. Boolean items use CBool(value), the two labels use CStr
    ''' and the progress bar uses CInt. A failed conversion, or a progress value outside the bar's
    ''' Minimum..Maximum, raises an exception that the empty Catch discards, leaving the control
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateChkStatus(ByVal UpdateKoumoku As STATUS_KOUMOKU, ByVal value As Object)
        Try
            Select Case UpdateKoumoku
                Case STATUS_KOUMOKU.PASSWORD_AUTH
                    If CBool(value) = True Then
                        chkPassWord.Checked = True
                    Else
                        chkPassWord.Checked = False
                    End If
                Case STATUS_KOUMOKU.HEADER_READ
                    If CBool(value) = True Then
                        chkHeadData.Checked = True
                    Else
                        chkHeadData.Checked = False
                    End If
                Case STATUS_KOUMOKU.DATA_COUNT
                    ' DATA_COUNT and NEW_DATA_INDEX are shown as text; HEADER_CALC passes
                    ' GluDataCount and GluNewDataIndex here.
                    lblDataKensuu.Text = CStr(value)
                Case STATUS_KOUMOKU.NEW_DATA_INDEX
                    lblNewDataIndex.Text = CStr(value)
                Case STATUS_KOUMOKU.CHK_DATA_READ
                    If CBool(value) = True Then
                        chkReadMeasData.Checked = True
                    Else
                        chkReadMeasData.Checked = False
                    End If
                Case STATUS_KOUMOKU.PRG_DATA_READ
                    ' GET_MEAS_DATA passes NowMemoryMapIndex + 1, so index 4 shows 5 on the bar.
                    prgReadDataCount.Value = CInt(value)
                Case STATUS_KOUMOKU.CHK_QC_HIGH
                    If CBool(value) = True Then
                        chkQCHigh.Checked = True
                    Else
                        chkQCHigh.Checked = False
                    End If

                Case STATUS_KOUMOKU.CHK_QC_NORMAL
                    If CBool(value) = True Then
                        chkQCNormal.Checked = True
                    Else
                        chkQCNormal.Checked = False
                    End If
                Case STATUS_KOUMOKU.CHK_QC_LOW
                    If CBool(value) = True Then
                        chkQCLow.Checked = True
                    Else
                        chkQCLow.Checked = False
                    End If
                Case STATUS_KOUMOKU.MAKE_FILE
                    If CBool(value) = True Then
                        chkMakeFile.Checked = True
                    Else
                        chkMakeFile.Checked = False
                    End If
                Case STATUS_KOUMOKU.CHECK_JIKOKU
                    If CBool(value) = True Then
                        chkJikoku.Checked = True
                    Else
                        chkJikoku.Checked = False
                    End If
                Case STATUS_KOUMOKU.RF_HOST_ONLY
                    If CBool(value) = True Then
                        chkRFHostOnly.Checked = True
                    Else
                        chkRFHostOnly.Checked = False
                    End If

                Case STATUS_KOUMOKU.CHECK_SUM01
                    If CBool(value) = True Then
                        chkCheckSum01.Checked = True
                    Else
                        chkCheckSum01.Checked = False
                    End If
                Case STATUS_KOUMOKU.TIME_SET_INFO01
                    If CBool(value) = True Then
                        chkTimeSetInfo01.Checked = True
                    Else
                        chkTimeSetInfo01.Checked = False
                    End If
                Case STATUS_KOUMOKU.RF_EEPROM
                    If CBool(value) = True Then
                        chkRFHostEEPROM.Checked = True
                    Else
                        chkRFHostEEPROM.Checked = False
                    End If

                Case STATUS_KOUMOKU.CHECK_SUM02
                    If CBool(value) = True Then
                        chkCheckSum02.Checked = True
                    Else
                        chkCheckSum02.Checked = False
                    End If
                Case STATUS_KOUMOKU.TIME_SET02
                    If CBool(value) = True Then
                        chkSetTime.Checked = True
                    Else
                        chkSetTime.Checked = False
                    End If
                Case STATUS_KOUMOKU.TIME_SET_INFO02
                    If CBool(value) = True Then
                        chkTimeSetInfo02.Checked = True
                    Else
                        chkTimeSetInfo02.Checked = False
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' These two delegate types, plus ResetGUIDelegate below, let worker threads (the serial
    ''' DataReceived event and the socket callback) run UI methods through Me.Invoke.
    ''' </summary>
    Public Delegate Sub SetTxtLogDelegate(ByVal Value As String)
    Public Delegate Sub UpdateChkStatusDelegate(ByVal UpdateKoumoku As STATUS_KOUMOKU, ByVal value As Object)

    ''' <summary>
    ''' Assigned once in frmMain_Load; an Invoke made before that would fail because the field would
    ''' still be Nothing.
    ''' </summary>
    Public mSetTxtLogDelegate As SetTxtLogDelegate
    Public mUpdateChkStatusDelegate As UpdateChkStatusDelegate
    Public mResetGUIDelegate As ResetGUIDelegate
    ''' <summary>
    ''' Step whose reply is awaited next. NextSendCommand and the Change methods set it just before
    ''' writing a frame, and ComPort_DataReceived picks its handling by it, so the UI thread and the
    ''' serial event thread share it.
    ''' </summary>
    Private mReceiveMode As SERIAL_RECEIVE_MODE

    ''' <summary>
    ''' Appends one line to txtLog. When chkLogFile is checked, it also appends the line to
    ''' output.log, resolved against the current directory rather than the program folder.
    ''' </summary>
    Private Sub SetTxtLog(ByVal Value As String)
        txtLog.AppendText(Value & vbCrLf)
        If chkLogFile.Checked = True Then
            System.IO.File.AppendAllText(".\\output.log", _
                                             Value & vbCrLf)
        End If

    End Sub
    ''' <summary>
    ''' Clears only the on-screen log; output.log keeps its lines.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtLog.Text = ""
    End Sub


    ''' <summary>
    ''' Builds the same 11-byte pass-code frame as SetBaseCmd_SendPassCode and writes it at once.
    ''' mReceiveMode is set before SerialSend so that a reply arriving on the serial thread is
    ''' already handled as the pass-code step.
    ''' </summary>
    Private Sub SendPassCode()
        Try
            Dim setCmdPresentPassCode As New BaseCmd
            setCmdPresentPassCode.Address = 0
            setCmdPresentPassCode.Command = 120
            setCmdPresentPassCode.DataLength = 11
            ' DataLength 11 gives an array with bounds 0..10, matching the eleven bytes filled
            ' below.
            Dim AdrData(CInt(setCmdPresentPassCode.DataLength - 1)) As Byte
            AdrData(0) = 255
            AdrData(1) = 130
            AdrData(2) = 3
            AdrData(3) = 67
            AdrData(4) = 179
            AdrData(5) = 2
            AdrData(6) = 2
            AdrData(7) = PASS_CODE(0)
            AdrData(8) = PASS_CODE(1)
            AdrData(9) = PASS_CODE(2)
            AdrData(10) = PASS_CODE(3)
            setCmdPresentPassCode.Data = AdrData

            mReceiveMode = SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
            SerialSend(setCmdPresentPassCode.SendDt)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the continuous-inventory frame and arms CONTINUOUS_INVENTRY_RET. This is the entry
    ''' point of a session from the start button. It is also the last step of END_STEP, ERROR_STEP
    ''' and the model-ID mismatch, so it overwrites the mode those paths set just before.
    ''' </summary>
    Private Sub ChangeContinuousInventry()
        Try
            Dim setcmd As New BaseCmd
            SetBaseCmd_ContinuousInventry(setcmd)
            Call Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Call Me.Invoke(mSetTxtLogDelegate, "* Switch to continuous inventory mode.")
            Call Me.Invoke(mSetTxtLogDelegate, "****************************************")

            mReceiveMode = SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
            SerialSend(setcmd.SendDt)
        Catch ex As Exception
            Call Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stop button path: clears the GUI and DeviceMemory, writes the command-mode frame and sets
    ''' END_STEP. The END_STEP case in ComPort_DataReceived does nothing, so further replies only
    ''' pile up without triggering a send.
    ''' </summary>
    Private Sub ChangeCommandMode()
        Try
            Dim setcmd As New BaseCmd
            SetBaseCmd_CommandMode(setcmd)
            Me.Invoke(mResetGUIDelegate)
            Call Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Call Me.Invoke(mSetTxtLogDelegate, "* Stop import.")
            Call Me.Invoke(mSetTxtLogDelegate, "* Switch to command mode.")
            Call Me.Invoke(mSetTxtLogDelegate, "****************************************")

            mReceiveMode = SERIAL_RECEIVE_MODE.END_STEP
            SerialSend(setcmd.SendDt)
        Catch ex As Exception
            Call Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a whole frame and logs it as hex. On a closed port Write throws; the error is logged
    ''' and the step machine keeps waiting for a reply that will not come.
    ''' </summary>
    Private Sub SerialSend(ByVal senddt() As Byte)
        Try
            ComPort.Write(senddt, 0, senddt.Length)
            AddSendLog(senddt)


        Catch ex As Exception
            Call Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Formats one log line as a timestamp, [send] and each byte as two upper-case hex digits.
    ''' Hex(10) is A, padded to 0A, so the bytes 255 and 10 render as FF 0A.
    ''' </summary>
    Private Sub AddSendLog(ByVal senddt() As Byte)
        Try
            Dim Msg As New System.Text.StringBuilder
            Msg.Append(Format(System.DateTime.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            Msg.Append(" [send]")
            Dim ix As Integer
            For ix = 0 To senddt.Length - 1
                Msg.Append(" " & Hex(senddt(ix)).PadLeft(2, "0"c))
            Next

            Me.Invoke(mSetTxtLogDelegate, Msg.ToString)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same format as AddSendLog but marked [recv]. It logs each DataReceived chunk as read, before
    ''' the chunk is appended to mReceiveData.
    ''' </summary>
    Private Sub AddRecvLog(ByVal recvdt() As Byte)
        Try
            Dim Msg As New System.Text.StringBuilder
            Msg.Append(Format(System.DateTime.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            Msg.Append(" [recv]")
            Dim ix As Integer
            For ix = 0 To recvdt.Length - 1
                Msg.Append(" " & Hex(recvdt(ix)).PadLeft(2, "0"c))
            Next

            Me.Invoke(mSetTxtLogDelegate, Msg.ToString)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Model of the device memory filled by the read steps. ResetGUI replaces it, so a stop or a
    ''' new tag detection discards all data read so far.
    ''' </summary>
    Private mDeviceMemory As DeviceMemory
    ''' <summary>
    ''' Reply buffer for the current step; New Byte(1000) gives 1001 bytes. Chunks are appended at
    ''' mReceiveDataIndex, and Array.Copy throws if a reply would pass the end, which the Catch in
    ''' ComPort_DataReceived logs.
    ''' </summary>
    Private mReceiveData As Byte() = New Byte(1000) {}
    ''' <summary>
    ''' Count of bytes collected for the current reply; the per-step thresholds below compare
    ''' against it.
    ''' </summary>
    Private mReceiveDataIndex As Integer
    ''' <summary>
    ''' Retry counter for RESET_TO_READY and the pass-code step; a third failed reply leads to
    ''' ERROR_STEP.
    ''' </summary>
    Private mLoopBuffer As Integer

    ''' <summary>
    ''' Raised on a serial-port worker thread for each chunk. It appends the chunk to mReceiveData,
    ''' lets the case for mReceiveMode decide whether the reply is complete and what comes next, and
    ''' passes that choice to NextSendCommand. Leaving next_action at NOT_SEND keeps
    ''' mReceiveDataIndex, so the next chunk adds to the same reply until its byte threshold is met.
    ''' </summary>
    Private Sub ComPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ComPort.DataReceived
        Try
            Dim RecvDt(CInt(10000)) As Byte
            Dim Recvcnt As Integer
            ' Read takes whatever is buffered, up to 10001 bytes, so a reply can be split over
            ' several events.
            Recvcnt = ComPort.Read(RecvDt, 0, RecvDt.Length)

            ' Trims the array to the bytes actually read; Recvcnt 3 leaves indices 0..2, so the
            ' log and the copy use only real data.
            ReDim Preserve RecvDt(Recvcnt - 1)
            AddRecvLog(RecvDt)

            Array.Copy(RecvDt, 0, mReceiveData, mReceiveDataIndex, RecvDt.Length)
            mReceiveDataIndex += RecvDt.Length

            Dim next_action As SERIAL_RECEIVE_MODE = SERIAL_RECEIVE_MODE.NOT_SEND
            Select Case mReceiveMode
                Case SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
                    ' The first 7 bytes after the inventory command are its acknowledgment. This
                    ' step sends nothing, so it clears the count itself and moves to
                    ' CONTINUOUS_INVENTRY_READMACHI to wait for the next 15-byte message.
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 7 Then
                            mReceiveMode = SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_READMACHI
                            mReceiveDataIndex = 0
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_READMACHI
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 15 Then
                            ' A 15-byte message in inventory mode starts a new read. ResetGUI runs
                            ' first so mDeviceMemory is fresh before any data is stored; then the
                            ' optional buzzer frame with argument 0 is written ahead of the
                            ' command-mode frame.
                            Me.Invoke(mResetGUIDelegate)
                            If chkBuzzar.Checked = True Then
                                SetBaseCmd_Buzzar(0)
                            End If
                            next_action = SERIAL_RECEIVE_MODE.COMMAND_MODE
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.COMMAND_MODE
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 7 Then
                            ' The command-mode acknowledgment clears the retry counter before the
                            ' first ResetToReady attempt.
                            next_action = SERIAL_RECEIVE_MODE.RESET_TO_READY
                            mLoopBuffer = 0
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.RESET_TO_READY
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 8 Then
                            ' Byte 2 of the ResetToReady reply decides the next step. A value of
                            ' 48 goes to the pass-code step when rdoPassCodeYes is checked, or
                            ' straight to the header read otherwise. Any other value resends
                            ' ResetToReady, and the third such reply (mLoopBuffer reaching 3) goes
                            ' to ERROR_STEP.
                            If mReceiveData(2) = 48 Then '待機状態中タグ無 自動復帰 ReadyToControl
                                If rdoPassCodeYes.Checked Then
                                    next_action = SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                                    mLoopBuffer = 0
                                Else
                                    next_action = SERIAL_RECEIVE_MODE.HEADER_READ
                                End If
                            Else
                                mLoopBuffer += 1
                                If mLoopBuffer >= 3 Then
                                    next_action = SERIAL_RECEIVE_MODE.ERROR_STEP
                                Else
                                    next_action = SERIAL_RECEIVE_MODE.RESET_TO_READY
                                End If

                            End If

                        End If
                    End If
                ' A full 11-byte reply with byte 2 equal to 48 marks the pass code as accepted. A
                ' reply that stops at 8 to 10 bytes with any other byte 2 value also counts as a
                ' failure and is logged with its count, such as (2/3). A short reply whose byte 2
                ' is 48 sets no action and waits for more bytes.
                Case SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            If mReceiveData(2) = 48 Then ' 待機状態中タグ無 自動復帰 ReadyToControl
                                Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.PASSWORD_AUTH, True)
                                next_action = SERIAL_RECEIVE_MODE.HEADER_READ
                            Else
                                'passcode括るも失敗
                                mLoopBuffer += 1
                                If mLoopBuffer >= 3 Then
                                    next_action = SERIAL_RECEIVE_MODE.ERROR_STEP
                                Else
                                    next_action = SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                                End If
                            End If
                        End If
                        'passcodeを解除出来ない場合
                        If mReceiveDataIndex >= 8 AndAlso mReceiveDataIndex < 11 Then
                            If mReceiveData(2) <> 48 Then '待機状態中タグ無 自動復帰 ReadyToControl
                                mLoopBuffer += 1
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                Me.Invoke(mSetTxtLogDelegate, "* Unable to authorize pass code.(" & mLoopBuffer & "/3)")
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                If mLoopBuffer >= 3 Then
                                    next_action = SERIAL_RECEIVE_MODE.ERROR_STEP
                                Else
                                    next_action = SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                                End If
                            End If
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.HEADER_READ
                    If mReceiveDataIndex > 0 Then
                        ' 91 bytes complete the reply to the 20-block header read, and the header
                        ' bytes go into mDeviceMemory at offset 0. HEADER_CALC then runs inside
                        ' NextSendCommand, which is why the HEADER_CALC case here is empty.
                        If mReceiveDataIndex >= 91 Then
                            Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.HEADER_READ, True)
                            mDeviceMemory.SetRecvData(mReceiveData, 6, 80, 0)
                            next_action = SERIAL_RECEIVE_MODE.HEADER_CALC
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.HEADER_CALC

                Case SERIAL_RECEIVE_MODE.GET_NEW_DATA
                    If mReceiveDataIndex > 0 Then
                        ' 139 bytes complete one 32-block read. Each reply is stored at
                        ' NowMemoryMapIndex * 128 (index 3 gives 384) and its flag is cleared; the
                        ' lowest index whose ReadMemoryMapFlg is still 1 becomes the next read.
                        ' When none is left, NEW_DATA_CALC works out which records to fetch.
                        If mReceiveDataIndex >= 139 Then

                            ' A negative index here means HEADER_CALC flagged no slot, so the
                            ' reply is not stored.
                            If mDeviceMemory.NowMemoryMapIndex < 0 Then
                                next_action = SERIAL_RECEIVE_MODE.NEW_DATA_CALC
                            Else
                                mDeviceMemory.SetRecvData(mReceiveData, 6, 128, mDeviceMemory.NowMemoryMapIndex * 128)
                                '読み込みフラグOFF
                                mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0

                                '1の値を持つメモリマップのindexを検索
                                mDeviceMemory.NowMemoryMapIndex = -1
                                Dim ix As Integer
                                For ix = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                    If mDeviceMemory.ReadMemoryMapFlg(ix) = 1 Then
                                        mDeviceMemory.NowMemoryMapIndex = ix
                                        Exit For
                                    End If
                                Next
                                If mDeviceMemory.NowMemoryMapIndex < 0 Then
                                    next_action = SERIAL_RECEIVE_MODE.NEW_DATA_CALC
                                Else
                                    next_action = SERIAL_RECEIVE_MODE.GET_NEW_DATA

                                End If
                            End If
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.NEW_DATA_CALC

                Case SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 139 Then
                            ' Same store-and-advance loop as GET_NEW_DATA, driven by the flags
                            ' that NEW_DATA_CALC set; the progress bar follows the next index.
                            mDeviceMemory.SetRecvData(mReceiveData, 6, 128, mDeviceMemory.NowMemoryMapIndex * 128)
                            '読み込みフラグOFF
                            mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0

                            '測定データの件数をカウントアップ
                            '1の値を持つメモリマップのindexを検索
                            mDeviceMemory.NowMemoryMapIndex = -1
                            Dim ix As Integer
                            For ix = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                If mDeviceMemory.ReadMemoryMapFlg(ix) = 1 Then
                                    mDeviceMemory.NowMemoryMapIndex = ix
                                    Exit For
                                End If
                            Next
                            If mDeviceMemory.NowMemoryMapIndex >= 0 Then
                                Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.PRG_DATA_READ, mDeviceMemory.NowMemoryMapIndex + 1)
                            End If

                            ' Once all flagged blocks are read, the records are calculated and
                            ' written to the measurement file and then the QC file, before the
                            ' clock check in MEAS_DATA_CALC.
                            If mDeviceMemory.NowMemoryMapIndex < 0 Then
                                '測定データの計算
                                mDeviceMemory.CalcMeasData()

                                '測定データファイル作成
                                Using mFileCreater As New FileCreater
                                    Dim Lines As New List(Of String)
                                    Lines.Clear()
                                    ' Empty CSV strings are skipped. GetCSVData is called once for
                                    ' the length test and again for the line, with
                                    ' txtMeasIDTest.Text passed when the text-box ID source is
                                    ' selected.
                                    For ix = 0 To mDeviceMemory.mem_meas_data.Length - 1
                                        Dim data = mDeviceMemory.mem_meas_data(ix)

                                        If rdoMeasIDDevice.Checked = True Then
                                            If data.GetCSVData().Length > 0 Then
                                                Lines.Add(data.GetCSVData())
                                            End If
                                        Else
                                            If data.GetCSVData(txtMeasIDTest.Text).Length > 0 Then

                                                Lines.Add(data.GetCSVData(txtMeasIDTest.Text))
                                            End If
                                        End If

                                        data = Nothing

                                    Next

                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                    Me.Invoke(mSetTxtLogDelegate, "* Create measurement data file.")
                                    Me.Invoke(mSetTxtLogDelegate, "* Number of data:" & CStr(Lines.Count))
                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                    mFileCreater.MakeDatFile(mDeviceMemory.GetHeaderCSVData(True), Lines)
                                End Using
                                'QCデータファイル作成
                                Using mFileCreater As New FileCreaterQC
                                    Dim Lines As New List(Of String)
                                    Lines.Clear()
                                    ' Only QC levels whose RecordUmu flag equals 1 get a line, so
                                    ' the QC file holds 0 to 3 lines.
                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                                        Lines.Add(mDeviceMemory.mem_meas_kekka_high.GetCSVData())
                                    End If
                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                                        Lines.Add(mDeviceMemory.mem_meas_kekka_normal.GetCSVData())
                                    End If
                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                                        Lines.Add(mDeviceMemory.mem_meas_kekka_low.GetCSVData())
                                    End If

                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                    Me.Invoke(mSetTxtLogDelegate, "* Create QC data file.")
                                    Me.Invoke(mSetTxtLogDelegate, "* Number of data:" & CStr(Lines.Count))
                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                    mFileCreater.MakeDatFile(mDeviceMemory.GetHeaderCSVData(False), Lines)
                                End Using

                                Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.MAKE_FILE, True)

                                next_action = SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                            Else
                                next_action = SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                            End If
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                    If mReceiveDataIndex > 0 Then
                        ' 15 bytes answer the GetDeviceSide frame sent by NextSendCommand. With
                        ' TimeSetInfo 2 it waits for byte 6 of this reply to equal 1 and otherwise
                        ' polls again. A value of 1 ends the session, and any other value goes on
                        ' to the clock check below.
                        If mReceiveDataIndex >= 15 Then
                            If mDeviceMemory.mem_motion_control.TimeSetInfo = 2 Then
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                Me.Invoke(mSetTxtLogDelegate, "* Clock setting information: 2: Setting screen display")
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                If mReceiveData(6) = 1 Then '設定画面表示中 RFID message
                                    next_action = SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI   'RF制御ホスト側に変更する(端末制御)
                                Else
                                    next_action = SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                                End If
                            ElseIf mDeviceMemory.mem_motion_control.TimeSetInfo = 1 Then
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                Me.Invoke(mSetTxtLogDelegate, "* Clock setting information: 1: Setting screen display instruction")
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                If chkBuzzar.Checked = True Then
                                    SetBaseCmd_Buzzar(1)
                                End If
                                next_action = SERIAL_RECEIVE_MODE.END_STEP

                            Else
                                Using mDateTimeCheck As New DBCommon
                                    Dim LatestDateTime As String
                                    Dim NowDateTime As String

                                    Dim mLastDataIndex As Integer = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                    ' With no stored record and the test box unchecked there is no
                                    ' timestamp to compare, so the session ends here with the
                                    ' check marked done.
                                    If mLastDataIndex < 0 AndAlso chkJikokuTest.Checked = False Then
                                        'データなし
                                        next_action = SERIAL_RECEIVE_MODE.END_STEP
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                        Me.Invoke(mSetTxtLogDelegate, "* Check of time setting is not necessary.")

                                        Me.Invoke(mSetTxtLogDelegate, "* 0 data")
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                        If chkBuzzar.Checked = True Then
                                            SetBaseCmd_Buzzar(1)
                                        End If

                                        Exit Select
                                    End If
                                    ' Timestamps are 14-digit yyyyMMddHHmmss strings, so comparing
                                    ' them as text orders them in time: 20240101120000 is less
                                    ' than 20240102080000. The test box forces the latest time to
                                    ' be later than the current one, to exercise the future-date
                                    ' path.
                                    If chkJikokuTest.Checked = False Then
                                        LatestDateTime = mDeviceMemory.mem_meas_data(mLastDataIndex).MeasDatetime
                                        NowDateTime = String.Format("{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}", Date.Now.Year, _
                                                                    Date.Now.Month, Date.Now.Day, Date.Now.Hour, Date.Now.Minute, Date.Now.Second)
                                    Else
                                        LatestDateTime = "20150101000000"
                                        NowDateTime = "20140101000000"
                                    End If
                                    ' A latest time earlier than now ends the session. Equal or
                                    ' later times, and every test-box run, fall through to the
                                    ' clock-rewrite decision below.
                                    If LatestDateTime < NowDateTime Then
                                        If chkJikokuTest.Checked = False Then

                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                            Me.Invoke(mSetTxtLogDelegate, "* Check time setting. No problem")
                                            Me.Invoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(NowDateTime))
                                            Me.Invoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(LatestDateTime))
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                            Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                            If chkBuzzar.Checked = True Then
                                                SetBaseCmd_Buzzar(1)
                                            End If
                                            next_action = SERIAL_RECEIVE_MODE.END_STEP
                                            Exit Select
                                        End If

                                    Else
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                        Me.Invoke(mSetTxtLogDelegate, "* Check time setting. Future date exists.")
                                        Me.Invoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(NowDateTime))
                                        Me.Invoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(LatestDateTime))

                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                    End If

                                    Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                    ' Byte 6 equal to 1 starts the host-only, checksum,
                                    ' time-set-info and EEPROM chain. Otherwise MEAS_DATA_CALC is
                                    ' polled again after the 500 ms pause in NextSendCommand.
                                    If mReceiveData(6) = 1 Then '設定画面表示中 RFID message
                                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                        next_action = SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI   'RF制御ホスト側に変更する(端末制御)
                                    Else
                                        'END すぐ
                                        next_action = SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                                    End If

                                End Using
                            End If
                        End If
                    End If


                    '2014.01.20 修正 ↓↓↓
                Case SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                    ' The two host-only cases share one command in NextSendCommand. Which of them
                    ' is in mReceiveMode decides the following checksum step, and so which of the
                    ' two chains continues.
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.RF_HOST_ONLY, True)
                            next_action = SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.RF_HOST_ONLY, True)
                            next_action = SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI
                        End If
                    End If
                    '2014.01.20 修正 ↑↑↑
                Case SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_SUM01, True)
                            next_action = SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_SUM02, True)
                            next_action = SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                        End If
                    End If
                ' This case and UPDATE_RF_CONTROL_HOSTSIDE_EEPROM act on the first chunk of any
                ' length, with no byte threshold.
                Case SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO '時間指示バイトチェック
                    Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.TIME_SET_INFO01, True)
                    next_action = SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                ' The START_SHIJI chain writes three date-time frames, each acknowledged by 11
                ' bytes, before the EEPROM step it shares with the other chain.
                Case SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then

                            next_action = SERIAL_RECEIVE_MODE.UPDATE_DATETIME02

                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.UPDATE_DATETIME02
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.TIME_SET02, True)
                            next_action = SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                        End If
                    End If
                Case SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 Then
                            Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.TIME_SET_INFO02, True)
                            next_action = SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                        End If
                    End If
                ' Final write of both chains: it marks the status, sounds the optional buzzer with
                ' argument 1 and ends the session.
                Case SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                    Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.RF_EEPROM, True)
                    If chkBuzzar.Checked = True Then
                        SetBaseCmd_Buzzar(1)
                    End If
                    next_action = SERIAL_RECEIVE_MODE.END_STEP


                ' The PREPARE, LED, READER_PORT_INIT and WAIT_RESET steps have no handling here.
                ' If mReceiveMode held one of them, next_action would stay NOT_SEND and replies
                ' would only accumulate.
                Case SERIAL_RECEIVE_MODE.PREPARE_LED_RED_OFF

                Case SERIAL_RECEIVE_MODE.PREPARE_LED_RED_ON


                Case SERIAL_RECEIVE_MODE.PREPARE_LED_BLUE_OFF


                Case SERIAL_RECEIVE_MODE.PREPARE_LED_BLUE_ON


                Case SERIAL_RECEIVE_MODE.LED_RED_OFF


                Case SERIAL_RECEIVE_MODE.LED_RED_ON


                Case SERIAL_RECEIVE_MODE.LED_BLUE_OFF

                Case SERIAL_RECEIVE_MODE.LED_BLUE_ON


                Case SERIAL_RECEIVE_MODE.PREPARE_READER_PORT_INIT


                Case SERIAL_RECEIVE_MODE.READER_PORT_INIT1


                Case SERIAL_RECEIVE_MODE.READER_PORT_INIT2


                Case SERIAL_RECEIVE_MODE.READER_PORT_INIT3


                Case SERIAL_RECEIVE_MODE.PREPARE_RF_CONTROL_HOSTSIDE_GUISIDE_EEPROM_ACCESS_OK


                Case SERIAL_RECEIVE_MODE.PREPARE_HOST_IF_RTS_ON

                Case SERIAL_RECEIVE_MODE.PREPARE_CHECK_COM_SETTING

                Case SERIAL_RECEIVE_MODE.PREPARE_RESET_TO_READY


                Case SERIAL_RECEIVE_MODE.PREPARE_RF_CONTROL_HOSTSIDE_GUISIDE_ONLY

                    '2014.01.20 修正 ↓↓↓
                Case SERIAL_RECEIVE_MODE.PREPARE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI

                Case SERIAL_RECEIVE_MODE.PREPARE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI

                Case SERIAL_RECEIVE_MODE.PREPARE_CHECK_SUM_GMN_HYOJI_SHIJI


                Case SERIAL_RECEIVE_MODE.PREPARE_CHECK_SUM_START_SHIJI


                Case SERIAL_RECEIVE_MODE.PREPARE_UPDATE_TIME_SET_INFO


                Case SERIAL_RECEIVE_MODE.PREPARE_UPDATE_DATETIME01

                Case SERIAL_RECEIVE_MODE.PREPARE_UPDATE_DATETIME02

                Case SERIAL_RECEIVE_MODE.PREPARE_UPDATE_DATETIME03

                Case SERIAL_RECEIVE_MODE.PREPARE_UPDATE_RF_CONTROL_HOSTSIDE_EEPROM

                Case SERIAL_RECEIVE_MODE.PREPARE_READ04A_FIRST_STAGE


                    '2014.01.20 修正 ↑↑↑
                Case SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_ACK    '再起動[CHR]ACK受信（受理）


                Case SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_NAK   '再起動[CHR]ACK受信（受理）NAK


                Case SERIAL_RECEIVE_MODE.WAIT_RESET_SEND


                Case SERIAL_RECEIVE_MODE.PREPARE_READ04A_END01

                Case SERIAL_RECEIVE_MODE.PREPARE_READ04A_END02

                ' ERROR_STEP, NOT_SEND and END_STEP also do nothing. After a session stops, no
                ' reply triggers a new send until ChangeContinuousInventry changes the mode.
                Case SERIAL_RECEIVE_MODE.ERROR_STEP

                Case SERIAL_RECEIVE_MODE.NOT_SEND

                Case SERIAL_RECEIVE_MODE.END_STEP

            End Select
            ' Called for every chunk, including NOT_SEND, which returns at once.
            NextSendCommand(next_action)

        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the serial port when the form is disposed; any error is ignored.
    ''' </summary>
    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If ComPort.IsOpen = True Then
                ComPort.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the chosen next step into a frame. Each case builds setcmd through one of the
    ''' SetBaseCmd builders and sets mReceiveMode to the step whose reply it awaits. After the
    ''' Select the byte count is cleared and the frame written, unless the case set setcmd to
    ''' Nothing. The HEADER_CALC and NEW_DATA_CALC cases also do the calculations that choose which
    ''' memory blocks to read.
    ''' </summary>
    Private Sub NextSendCommand(ByVal receivemode As SERIAL_RECEIVE_MODE)

        Try
            Dim nowMemIndex As Integer
            Dim readIndex As Integer
            Dim setcmd As BaseCmd = New BaseCmd

            Select Case receivemode
                Case SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Pass code authorization")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_SendPassCode(setcmd)
                    mReceiveMode = SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                Case SERIAL_RECEIVE_MODE.RESET_TO_READY
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* ResetToReady")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_ResetToReady(setcmd)
                    mReceiveMode = SERIAL_RECEIVE_MODE.RESET_TO_READY
                Case SERIAL_RECEIVE_MODE.HEADER_READ
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Import header data.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    ' Reads 20 blocks from block 0; the HEADER_READ case waits for 91 bytes of
                    ' reply.
                    SetBaseCmd(setcmd, 0, 20)
                    mReceiveMode = SERIAL_RECEIVE_MODE.HEADER_READ
                Case SERIAL_RECEIVE_MODE.HEADER_CALC
                    mDeviceMemory.CalcHeaderData()
                    ' A model-ID mismatch shows a blocking message box on the serial thread and
                    ' then returns the reader to inventory. setcmd is cleared so no read frame
                    ' follows.
                    Dim rtn As Boolean = mDeviceMemory.mem_kishu_index.IsKishuIDEquals()
                    If rtn = False Then

                        '機種IDが一致しません
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        Me.Invoke(mSetTxtLogDelegate, "* Model ID does not match.")
                        Me.Invoke(mSetTxtLogDelegate, "* Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", ""))
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")

                        MsgBox("Model ID does not match." & vbCrLf & _
                               "Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", "") & vbCrLf & _
                               "Measuring devices away from the card reader " & _
                               "and press the OK button.Then again, please place the card reader.", _
                               MsgBoxStyle.OkOnly, "Mismatch in model ID")
                        setcmd = Nothing

                        ' ChangeContinuousInventry overwrites this ERROR_STEP at once, because it
                        ' arms CONTINUOUS_INVENTRY_RET.
                        mReceiveMode = SERIAL_RECEIVE_MODE.ERROR_STEP
                        ChangeContinuousInventry()
                        Exit Select
                    End If

                    Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.DATA_COUNT, mDeviceMemory.mem_meas_data_kanri.GluDataCount)
                    Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.NEW_DATA_INDEX, mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex)

                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_HIGH, True)
                    Else
                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_HIGH, False)
                    End If
                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_NORMAL, True)
                    Else
                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_NORMAL, False)
                    End If
                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_LOW, True)
                    Else
                        Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_LOW, False)
                    End If
                    'DBから前回まで送った件数を求める
                    nowMemIndex = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                    ' A negative GluLastDataIndex means the device holds no records, so 32 blocks
                    ' are read from block 0 with no flags set. Otherwise only the latest record's
                    ' slot is flagged, and its map index times 32 is the start block; index 5
                    ' starts at block 160.
                    If nowMemIndex < 0 Then
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        Me.Invoke(mSetTxtLogDelegate, "* 0 data")
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        'データなし
                        mDeviceMemory.ResetReadMemoryMapFlg()
                        SetBaseCmd(setcmd, 0, 32)

                    Else
                        mDeviceMemory.ResetReadMemoryMapFlg()
                        mDeviceMemory.SetReadMemoryMapFlg(nowMemIndex)
                        mDeviceMemory.mem_meas_data(nowMemIndex).DataSetFlg = True
                        Dim Ix As Integer
                        For Ix = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                            If mDeviceMemory.ReadMemoryMapFlg(Ix) = 1 Then
                                mDeviceMemory.NowMemoryMapIndex = Ix
                                Exit For
                            End If
                        Next
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        Me.Invoke(mSetTxtLogDelegate, "* Obtain latest measurement data.")
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")

                        SetBaseCmd(setcmd, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    End If
                    ' Both branches expect a GET_NEW_DATA reply of 139 bytes.
                    mReceiveMode = SERIAL_RECEIVE_MODE.GET_NEW_DATA
                    Me.Invoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_DATA_READ, True)
                Case SERIAL_RECEIVE_MODE.GET_NEW_DATA
                    SetBaseCmd(setcmd, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    mReceiveMode = SERIAL_RECEIVE_MODE.GET_NEW_DATA

                Case SERIAL_RECEIVE_MODE.NEW_DATA_CALC

                    '前回前回読み込んだデータの次から読み込み
                    nowMemIndex = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                    ' With no records, readIndex stays 0 and nothing is flagged except what
                    ' setReadMemoryMapFlg_TailInfo adds.
                    If nowMemIndex < 0 Then
                        readIndex = 0
                    Else
                        '新しい測定データを計算してＤＢの前回送った件数を求める
                        mDeviceMemory.CalcMeasData()
                        mDeviceMemory.mem_meas_data(nowMemIndex).CalcData(mDeviceMemory.mem_kiki_info.SerialNo)

                        ' readIndex is the number of records since the stored measurement number,
                        ' with numbers wrapping at 65536: a device number of 5 and a stored 65530
                        ' give 5 - 65530 + 65536 = 11. GetDBReadIndex runs again for each use, so
                        ' the database is queried up to three times.
                        If mDeviceMemory.mem_meas_data(nowMemIndex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) < 0 Then
                            readIndex = mDeviceMemory.mem_meas_data(nowMemIndex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) + &H10000
                        Else
                            readIndex = mDeviceMemory.mem_meas_data(nowMemIndex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo)
                        End If

                        ' The count is capped at 100 and then at GluDataCount. When no row exists
                        ' GetDBReadIndex returns -1, so a device number of 1000 gives 1001, which
                        ' is cut to 100 or fewer.
                        If readIndex > 100 Then
                            'DB未送信100件まで
                            readIndex = 100
                        End If
                        If readIndex > mDeviceMemory.mem_meas_data_kanri.GluDataCount Then
                            'データ件数まで
                            readIndex = mDeviceMemory.mem_meas_data_kanri.GluDataCount
                        End If

                    End If

                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    If readIndex <> 0 Then
                        Me.Invoke(mSetTxtLogDelegate, "* Start position:" & CStr(nowMemIndex))
                    End If
                    Me.Invoke(mSetTxtLogDelegate, "* Number of obtained data:" & CStr(readIndex))
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                    mDeviceMemory.ResetReadMemoryMapFlg()
                    mDeviceMemory.ResetMemData_dataSetFlg()

                    Dim ix As Integer
                    ' Walks backwards from the latest record, wrapping from 0 to 99: a start of 2
                    ' with a count of 4 flags records 2, 1, 0 and 99.
                    For ix = 0 To readIndex - 1
                        mDeviceMemory.SetReadMemoryMapFlg(nowMemIndex)
                        mDeviceMemory.mem_meas_data(nowMemIndex).DataSetFlg = True
                        nowMemIndex = nowMemIndex - 1
                        If nowMemIndex < 0 Then
                            nowMemIndex = 99
                        End If
                    Next
                    mDeviceMemory.setReadMemoryMapFlg_TailInfo()

                    ' Reads start at the lowest flagged map index, not at the latest record. The
                    ' Location line prints this index against a fixed total of 64.
                    For ix = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                        If mDeviceMemory.ReadMemoryMapFlg(ix) = 1 Then
                            mDeviceMemory.NowMemoryMapIndex = ix
                            Exit For
                        End If
                    Next

                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Obtain new measurement data & QC data.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Location:" & CStr(mDeviceMemory.NowMemoryMapIndex + 1) & "/" & CStr(64))
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")


                    SetBaseCmd(setcmd, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    mReceiveMode = SERIAL_RECEIVE_MODE.GET_MEAS_DATA

                Case SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Location:" & CStr(mDeviceMemory.NowMemoryMapIndex + 1) & "/" & CStr(64))
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd(setcmd, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    mReceiveMode = SERIAL_RECEIVE_MODE.GET_MEAS_DATA

                Case SERIAL_RECEIVE_MODE.MEAS_DATA_CALC

                    ' The pause applies only when the same step repeats, that is, when the
                    ' previous reply asked to poll again; the first poll is sent at once.
                    If mReceiveMode = SERIAL_RECEIVE_MODE.MEAS_DATA_CALC Then
                        Threading.Thread.Sleep(500)
                    End If
                    mDeviceMemory.mem_rf_control.SetBaseCmd_GetDeviceSide(setcmd)
                    mReceiveMode = receivemode

                    '2014.01.20 修正 ↓↓↓

                Case SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI  ' GUIを画面表示指示に(チェックサム更新)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change setting screen display instruction (checksum update). ")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    ' PreUpdateTimeSetInfo is called with the target value just before the
                    ' checksum frame is built from mem_motion_control. The START_SHIJI case
                    ' follows the same order with its own value.
                    mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI)
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateCheckSum(setcmd)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI

                    '2014.01.20 修正 ↑↑↑

                Case SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI  ' GUIを終了指示に(チェックサム更新)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change time and setting start instruction (checksum update). ")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI)
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateCheckSum(setcmd)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI


                Case SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change to setting start display instruction")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateTimeSetInfo(setcmd, MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO

                Case SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* First half of the time change")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    ' DATETIME01 and DATETIME03 use the same builder, with GMN_HYOJI and
                    ' START_SHIJI respectively; DATETIME02 has its own builder.
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateDateTime01(setcmd, MemMotionControl.TIME_SET_INFO.GMN_HYOJI)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_DATETIME01

                Case SERIAL_RECEIVE_MODE.UPDATE_DATETIME02

                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Last half of the time change")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateDateTime02(setcmd)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_DATETIME02

                Case SERIAL_RECEIVE_MODE.UPDATE_DATETIME03

                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change to setting start instruction")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateDateTime01(setcmd, MemMotionControl.TIME_SET_INFO.START_SHIJI)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_DATETIME03

                Case SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* RF control　host side change (EEPROM access OK)")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_rf_control.SetBaseCmd_UpdateHostSide(setcmd, MemRFControl.HOST_SIDE.EEPROM_ACCESS_OK)
                    mReceiveMode = SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM

                Case SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI, _
                     SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* RF control  host side change (device occupancy) ")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_rf_control.SetBaseCmd_UpdateHostSide(setcmd, MemRFControl.HOST_SIDE.DEVICE_ONLY)
                    ' Keeping receivemode, rather than one fixed value, is what lets
                    ' ComPort_DataReceived tell the two chains apart when the reply comes.
                    mReceiveMode = receivemode


                Case SERIAL_RECEIVE_MODE.ERROR_STEP
                    setcmd = Nothing
                    mReceiveMode = SERIAL_RECEIVE_MODE.ERROR_STEP
                    ' MsgBox blocks the calling thread (the serial event thread on this path)
                    ' until OK is pressed, so no further replies are processed meanwhile.
                    MsgBox("Unable to obtain measurement data." & vbCrLf & _
                           "Measuring devices away from the card reader " & _
                           "and press the OK button.Then again, please place the card reader", _
                           MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                    ' Returning to inventory overwrites the ERROR_STEP just set. With chkFileout
                    ' checked, the raw MemoryMap is then written to memorydata.dat in the current
                    ' directory.
                    ChangeContinuousInventry()
                    If chkFileout.Checked = True Then
                        System.IO.File.WriteAllBytes(".\\memorydata.dat", mDeviceMemory.MemoryMap)
                    End If
                    Exit Select
                Case SERIAL_RECEIVE_MODE.END_STEP
                    setcmd = Nothing
                    mReceiveMode = SERIAL_RECEIVE_MODE.END_STEP

                    ' Same shape as ERROR_STEP but with a success message;
                    ' ChangeContinuousInventry replaces END_STEP with CONTINUOUS_INVENTRY_RET.
                    MsgBox("Measurement data is obtained." & vbCrLf & _
                           "Measuring devices away from the card reader " & _
                           "and press the OK button.", _
                           MsgBoxStyle.OkOnly, "Obtaining of measurement data is completed")

                    ChangeContinuousInventry()
                    If chkFileout.Checked = True Then
                        System.IO.File.WriteAllBytes(".\\memorydata.dat", mDeviceMemory.MemoryMap)
                    End If


                    Exit Select 'インベントリ動作を継続→コマンドモードへ
                Case SERIAL_RECEIVE_MODE.COMMAND_MODE
                    SetBaseCmd_CommandMode(setcmd)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Switch to command mode.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mReceiveMode = SERIAL_RECEIVE_MODE.COMMAND_MODE
                Case SERIAL_RECEIVE_MODE.NOT_SEND
                    ' NOT_SEND returns before the byte count is cleared, so the current reply
                    ' keeps growing.
                    Exit Sub
            End Select

            ' Clearing the count before the write means the reply to this frame is collected from
            ' index 0.
            mReceiveDataIndex = 0
            If setcmd Is Nothing Then
                Exit Sub
            End If
            SerialSend(setcmd.SendDt)

        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)

        End Try
    End Sub

    Public Delegate Sub ResetGUIDelegate()

    ''' <summary>
    ''' Replaces mDeviceMemory with a new instance and clears every status control. It runs on the
    ''' UI thread, either directly from Load or through mResetGUIDelegate.
    ''' </summary>
    Private Sub ResetGUI()
        Try
            mDeviceMemory = New DeviceMemory
            chkPassWord.Checked = False
            chkHeadData.Checked = False
            chkReadMeasData.Checked = False
            chkMakeFile.Checked = False
            lblDataKensuu.Text = ""
            lblNewDataIndex.Text = ""
            chkQCHigh.Checked = False
            chkQCNormal.Checked = False
            chkQCLow.Checked = False

            prgReadDataCount.Value = prgReadDataCount.Minimum

            chkJikoku.Checked = False
            chkRFHostOnly.Checked = False
            chkTimeSetInfo01.Checked = False
            chkCheckSum01.Checked = False
            chkTimeSetInfo02.Checked = False
            chkSetTime.Checked = False
            chkCheckSum02.Checked = False
            chkRFHostEEPROM.Checked = False
        Catch ex As Exception

        End Try
    End Sub

    Private Function GetDBReadIndex(ByVal SerialNO As String) As Integer
        ' Returns the measurement number last stored for SerialNO. In value mode it returns
        ' numMeasNOValue; it returns -1 for no row, a null or empty column or any error.
        Dim rtn As Integer = -1

        Dim sql As String = ""
        Dim myDB As DBCommon = Nothing
        Try
            '測定番号取得元が値指定の場合
            If rdoGetMeasNOFromValue.Checked Then
                ' Value mode bypasses the database entirely, and the serial number argument is
                ' ignored.
                Return System.Convert.ToInt32(numMeasNOValue.Value)
            End If

            myDB = New DBCommon
            myDB.Connect()
            ' Single quotes in the serial number are doubled before it goes into the literal, so
            ' A'1 becomes A''1.
            sql = "SELECT * FROM INF_POCT_DEVICE" _
                  & " WHERE SERIAL_NO ='" & Replace(SerialNO, "'", "''") & "'"
            Dim dt As DataTable = myDB.GetDataTable(sql)
            If dt.Rows.Count = 0 Then
                Return -1
            End If
            '次の測定番号ＤＢ格納カラムの値を読み取って前回送信件数を求める
            If IsDBNull(dt.Rows(0)("LAST_MEAS_SEQ")) Then
                Return -1
            End If
            Dim saisyu As String = CStr(dt.Rows(0)("LAST_MEAS_SEQ"))
            If saisyu <> "" Then
                rtn = Integer.Parse(saisyu)
            End If

        Catch ex As Exception
            rtn = -1
        Finally
            ' The Finally also runs after the early Return statements, so the connection is
            ' disconnected on every path where myDB was created.
            If Not IsNothing(myDB) Then
                myDB.Disconnect()
                myDB = Nothing
            End If
        End Try
        Return rtn
    End Function


    ''' <summary>
    ''' Builds an 8-byte read frame for BlockSuu blocks starting at StartBlockNo and replaces the
    ''' caller's setcmd through ByRef. Byte 2 is BlockSuu * 4 + 3, so 32 blocks give 131 and 20 give
    ''' 83. ComFunc.LowerValue and UpperValue split the start block into bytes 5 and 6, and byte 7
    ''' is BlockSuu - 1. BlockSuu must stay within 1..63 for both CByte conversions to fit;
    ''' otherwise the empty Catch leaves a frame with no Data assigned.
    ''' </summary>
    Private Sub SetBaseCmd(ByRef SendCommand As BaseCmd, ByVal StartBlockNo As Integer, ByVal BlockSuu As Integer)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = CByte(8)
            Dim AdrData(SendCommand.DataLength - 1) As Byte
            AdrData(0) = 255
            AdrData(1) = 129 'ReadToBuffer
            AdrData(2) = CByte(BlockSuu * 4 + 3) 'length
            AdrData(3) = 11
            AdrData(4) = 35
            AdrData(5) = ComFunc.LowerValue(StartBlockNo)
            AdrData(6) = ComFunc.UpperValue(StartBlockNo)
            AdrData(7) = CByte(BlockSuu - 1)
            SendCommand.Data = AdrData
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the pass-code frame used by NextSendCommand, and ByRef lets it replace the caller's
    ''' BaseCmd. Bytes 7 to 10 come from ComFunc.PASS_CODE.
    ''' </summary>
    Private Sub SetBaseCmd_SendPassCode(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = CByte(11)
            Dim AdrData(SendCommand.DataLength - 1) As Byte
            AdrData(0) = 255
            AdrData(1) = 130
            AdrData(2) = 3
            AdrData(3) = 67
            AdrData(4) = 179
            AdrData(5) = 2
            AdrData(6) = 2
            AdrData(7) = ComFunc.PASS_CODE(0)
            AdrData(8) = ComFunc.PASS_CODE(1)
            AdrData(9) = ComFunc.PASS_CODE(2)
            AdrData(10) = ComFunc.PASS_CODE(3)
            SendCommand.Data = AdrData
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inventory frame with command 78. SetBaseCmd_CommandMode uses the same command and length
    ''' with different data bytes.
    ''' </summary>
    Private Sub SetBaseCmd_ContinuousInventry(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = CByte(4)
            Dim AdrData(SendCommand.DataLength - 1) As Byte
            'TEST発行 11/08/16 注意：4->80へ変更
            AdrData(0) = 0
            AdrData(1) = 80
            AdrData(2) = 0
            AdrData(3) = 0


            SendCommand.Data = AdrData

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Two-byte frame with command 120 for the ResetToReady step; ComPort_DataReceived judges its
    ''' reply by byte 2.
    ''' </summary>
    Private Sub SetBaseCmd_ResetToReady(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = CByte(2)
            Dim AdrData(SendCommand.DataLength - 1) As Byte
            AdrData(0) = 38
            AdrData(1) = 0
            SendCommand.Data = AdrData

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds and writes a two-byte buzzer frame immediately, outside the NextSendCommand flow, so
    ''' it changes neither mReceiveMode nor mReceiveDataIndex. Callers pass 0 when a tag is first
    ''' detected and 1 on the completion paths, each time only when chkBuzzar is checked.
    ''' </summary>
    Private Sub SetBaseCmd_Buzzar(ByVal BuzzarKbn As Integer)
        Try
            Dim Cmd As New BaseCmd
            Cmd.Address = 0
            Cmd.Command = 66
            Cmd.DataLength = 2
            Dim AdrData(Cmd.DataLength - 1) As Byte
            AdrData(0) = 0
            AdrData(1) = CByte(BuzzarKbn)
            Cmd.Data = AdrData
            Invoke(mSetTxtLogDelegate, "****************************************")
            Invoke(mSetTxtLogDelegate, "* Buzzer sound")
            Invoke(mSetTxtLogDelegate, "****************************************")
            SerialSend(Cmd.SendDt)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetBaseCmd_CommandMode(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = CByte(4)
            Dim AdrData(SendCommand.DataLength - 1) As Byte
            AdrData(0) = 0
            AdrData(1) = 0
            AdrData(2) = 0
            AdrData(3) = 24
            SendCommand.Data = AdrData
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Start button: clears the received data in mDeviceMemory and enters inventory mode, which
    ''' begins the chain in ComPort_DataReceived. mDeviceMemory must already exist, which ResetGUI
    ''' in Load ensures.
    ''' </summary>
    Private Sub btnPresentSectorPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresentSectorPassword.Click
        Try
            mDeviceMemory.ResetRecvData()
            ChangeContinuousInventry()
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub


    Private Sub btnReadStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadStop.Click
        Try
            ChangeCommandMode()
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
        End Try
    End Sub

    Private Sub btnExeFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExeFolder.Click
        ' Opens the program folder from ComFunc.GetEXEFolder through rundll32 and url.dll's
        ' FileProtocolHandler, which hands the path to the shell's default handler.
        Shell("rundll32.exe url.dll,FileProtocolHandler " & ComFunc.GetEXEFolder(), AppWinStyle.NormalFocus)
    End Sub
End Class
