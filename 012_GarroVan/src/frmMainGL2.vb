' Runs as a tray utility that finds a card reader by its COM port, reads a measuring device
' through it step by step, writes the measurements to data files and, when needed, rewrites the
' device clock. timCheckPort_Tick opens the port when the detected COM number changes, and
' SerialStart begins the exchange; each reply then arrives in ComPort_DataReceived, which parses
' it according to emSendCommand, sends the next request and sets emSendCommand to the step that
' will read the following reply. mDeviceMemory carries the device image across those steps, and
' mTimTimeout, restarted by every received chunk, puts the exchange back to polling after 10
' seconds of silence. Started with a port argument, the form stays hidden and listens over TCP or
' UDP, depending on the configured mode, for an UNLOAD command that ends the program through
' EndProcess. Work from serial, socket and timer threads reaches controls only through the
' delegate fields and MyInvoke.
Imports System.Net
Imports System.Net.Sockets
Imports System.IO

Public Class frmMainGL2

#Region "解放処理"
    ''' <summary>
    ''' mTimTimeout uses this as its Interval, which System.Timers.Timer reads in milliseconds, so
    ''' the watchdog fires after 10 seconds without a received serial chunk.
    ''' </summary>
    Const TIMEOUT_SEC As Integer = 10000
    ''' <summary>
    ''' Becomes True only in EndProcess. While it is False, a user close merely hides the form in
    ''' frmMainGL2_FormClosing. Once it is True, the close goes through and ComPort_DataReceived
    ''' discards any further serial data.
    ''' </summary>
    Private isEndByContextMenu As Boolean = False
#End Region

    ''' <summary>
    ''' These four delegate types match SetTxtLog, FrmMessageShow, ResetGUI and UpdateChkStatus, so
    ''' serial, socket and timer threads can hand UI work to the UI thread through MyInvoke instead
    ''' of touching controls directly.
    ''' </summary>
    Delegate Sub SetTxtLogDelegate(Value As String)
    Delegate Sub FrmMessageShowDelegate(Mess As String)
    Delegate Sub ResetGUIDelegate()
    Delegate Sub UpdateChkStatusDelegate(ByVal UpdateKoumoku As ComFunc.STATUS_KOUMOKU, ByVal value As Object)
    ''' <summary>
    ''' Declared WithEvents so that CommandReceivedEvent reaches
    ''' ClientClassUDP_CommandReceivedEvent. InitSocket creates it only in the
    ''' ComDef.PG_MODE.NORVOZO52UPPER case; otherwise it stays Nothing, which EndProcess checks
    ''' before unloading it.
    ''' </summary>
    Private WithEvents ClientClassUDP As ClsUDP
    ''' <summary>
    ''' Holds the image of the device memory that is built up block by block during one reading,
    ''' together with the values derived from it. ResetGUI replaces it with a new DeviceMemory at
    ''' start-up and whenever polling finds no device, so a newly presented device never sees data
    ''' left over from the previous one.
    ''' </summary>
    Dim mDeviceMemory As DeviceMemory
    ''' <summary>
    ''' TCP client for the NORVOZO51 mode; the text it receives is passed to tcpClient_DataArrival.
    ''' </summary>
    Dim ClientClass As clsSocket
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, which is why mTimTimeout_Timer
    ''' reaches the UI only through MyInvoke and MyMsgBox.
    ''' </summary>
    Dim mTimTimeout As System.Timers.Timer


#Region "Socket通信処理"
    ''' <summary>
    ''' Empty means a normal, visible start with no socket at all. The first command-line argument
    ''' fills it, and InitSocket must then be able to parse it as an integer port.
    ''' </summary>
    Private _serverPort As String = ""  ' "8995"
    ''' <summary>
    ''' Per-connection receive state carried from StartReceive through every ReceiveDataCallback.
    ''' ReceiveBuffer is the chunk buffer reused for each receive, and ReceivedData gathers chunks
    ''' until the socket reports that no more bytes are waiting.
    ''' </summary>
    Private Class AsyncStateObject
        Public Socket As Socket
        Public ReceiveBuffer As Byte()
        Public ReceivedData As MemoryStream
        Public Sub New(soc As Socket)
            Socket = soc
            ' In VB the array bound is the upper index, so this buffer holds 1024 bytes and each
            ' receive reads at most that many.
            ReceiveBuffer = New Byte(1023) {}
            ReceivedData = New MemoryStream()
        End Sub
    End Class
#End Region

#Region "変数定義"
    ''' <summary>各処理のデリゲート</summary>
    ''' <remarks></remarks>
    Public mSetTxtLogDelegate As SetTxtLogDelegate
    Public mFrmMessageShowDelegate As FrmMessageShowDelegate
    ''' <summary>
    ''' InitForm assigns all four delegate fields before it starts the socket or the port timer, so
    ''' handlers that call MyInvoke with them only run once the fields are set.
    ''' </summary>
    Public mResetGUIDelegate As ResetGUIDelegate
    Public mUpdateChkStatusDelegate As UpdateChkStatusDelegate

#End Region

    ''' <summary>
    ''' Raw TCP socket used only in SVMODE. ReceiveDataCallback closes it and sets it to Nothing
    ''' when receiving fails, and EndProcess disconnects it if it is still connected.
    ''' </summary>
    Private client As Socket = Nothing
    ''' <summary>
    ''' GetCommandLineArgs puts the program path in element 0, so a port argument is element 1.
    ''' </summary>
    Private Cmds As String() = Nothing

    ''' <summary>
    ''' COM number of the reader that GetPortNo found on the latest tick, or -1 when none was found.
    ''' </summary>
    Private mComPortNo As Integer
    ''' <summary>
    ''' Last COM number acted on; timCheckPort_Tick does nothing while the new number equals it.
    ''' Because it starts at 0, the first tick with no reader (-1) counts as a change, and the
    ''' disconnected text is set once.
    ''' </summary>
    Private mPrevComPortNo As Integer
    Private Const TOOL_COM_PORT_TEXT_CONNECT As String = "Reader: Connecting"
    Private Const TOOL_COM_PORT_TEXT_DISCONNECT As String = "Reader: Disconnecting"
    ''' <summary>
    ''' A bound of 10000 gives 10001 bytes; isDataTextCheck reads it up to mReceiveDataIndex.
    ''' </summary>
    Private mReceiveData As Byte() = New Byte(10000) {}
    ''' <summary>
    ''' Bytes received in the current exchange. SerialStart, the timeout and the START restart set
    ''' it to 0, and each processed serial chunk adds its length, including any six bytes prepended
    ''' to it.
    ''' </summary>
    Private mReceiveDataIndex As Integer
    Private emSendMode As EmSEND_MODE
    ''' <summary>
    ''' Record count chosen in the GET_NEW_DATA step. Outside SVMODE, END_COMMAND shows the no-data
    ''' message when it is 0.
    ''' </summary>
    Private mMeasDataCount As Integer
    ''' <summary>
    ''' Asks the ERROR_STEP or END_COMMAND step to signal the result once. Those steps clear it
    ''' after beeping and showing the message, so the repeated polling replies that follow in the
    ''' same state stay silent.
    ''' </summary>
    Private mMsgBoxFlg As Boolean
    ''' <summary>
    ''' Rows written to the last measurement file. It is 0 when the file step threw or when no row
    ''' qualified, and END_COMMAND puts it in the tray balloon.
    ''' </summary>
    Private mCSVListCount As Integer
    ''' <summary>
    ''' Retries of one GET_MEAS_DATA block after a connect error with status 1. It is reset before
    ''' the first block and whenever another block remains, and after 3 retries the exchange ends in
    ''' ERROR_STEP.
    ''' </summary>
    Private mResponseFlgLoopCount As Integer
    ''' <summary>
    ''' The newest message form, or Nothing. frmMess_Closed clears it, and a successful inventory
    ''' reply calls its SetTimerCountClose.
    ''' </summary>
    Private frmMess As frmMessage
    ''' <summary>
    ''' Set when the latest record's time lies past the allowed margin and the time-set mode is 0.
    ''' END_COMMAND adds the future-date text to its message and then clears the flag.
    ''' </summary>
    Private mMiraiMsgFlg As Boolean
    ''' <summary>
    ''' State of the serial exchange. It names the request just sent, so that the next reply in
    ''' ComPort_DataReceived is parsed as the answer to it; every step that sends a request sets
    ''' this field right after sending.
    ''' </summary>
    Private emSendCommand As EmSEND_COMMAND
    ''' <summary>
    ''' def_mute and def_volume carry the system audio state from SetBuzzarVol to SetDefaultVol.
    ''' </summary>
    Private def_mute As Boolean
    Private def_volume As Single

    ''' <summary>
    ''' Values of emSendCommand. Under reply code 4D, ComPort_DataReceived selects its step from
    ''' this value; codes 7B and 71 are handled without looking at it, and START found in the
    ''' Finally block restarts the exchange.
    ''' </summary>
    Private Enum EmSEND_COMMAND As Integer
        START = 0
        INVENTORY = 1
        GET_SYSTEM_INFORMATION = 3
        PRESENT_PASSWORD = 10
        HEADER_READ = 20
        GET_NEW_DATA = 21
        GET_MEAS_DATA = 30
        MEAS_DATA_CALC = 40
        MEAS_DATA_CALC_RETRY = 41
        UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI = 50
        UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI = 51
        UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI = 52
        UPDATE_CHECK_SUM_START_SHIJI = 53
        UPDATE_TIME_SET_INFO = 54
        UPDATE_RF_CONTROL_HOSTSIDE_EEPROM = 55
        UPDATE_DATETIME01 = 60
        UPDATE_DATETIME02 = 61
        UPDATE_DATETIME03 = 62
        ATTENTION = 70
        AUTHENTICATION1 = 71
        SET_OUTPUT = 80
        ERROR_STEP = 90
        END_COMMAND = 99
    End Enum

    Private Enum EmSEND_MODE As Integer
        START = 0
        SEND_STX = 10
        SEND_DLEETX = 20
        RECV_DLE01 = 100
        RECV_DLE02 = 101
    End Enum

    ''' <summary>
    ''' Start-up sequence run from Load, where the order matters: the delegates come before anything
    ''' that may call MyInvoke, ResetGUI runs before the port timer can start a reading that needs
    ''' mDeviceMemory, and the watchdog is created disabled. Any exception ends the sequence
    ''' silently and skips the remaining steps.
    ''' </summary>
    Private Sub InitForm()

        Try
            'コマンドライン解析
            Cmds = System.Environment.GetCommandLineArgs()
            ' With only the program path on the command line, _serverPort stays empty and the form
            ' starts normally.
            If Cmds.Length > 1 Then _serverPort = Cmds(1)

            ' With a port, the form starts minimized and off the taskbar, and frmMainGL2_Shown
            ' then hides it, leaving only the tray icon.
            If (_serverPort.Length = 0) Then
                '通常表示
                WindowState = FormWindowState.Normal
            Else
                '最小画面
                WindowState = FormWindowState.Minimized
                ShowInTaskbar = False
            End If

            ' Created here, before InitSocket and the port timer, whose handlers post through
            ' these fields.
            mSetTxtLogDelegate = New SetTxtLogDelegate(AddressOf SetTxtLog)
            mFrmMessageShowDelegate = New FrmMessageShowDelegate(AddressOf FrmMessageShow)
            mResetGUIDelegate = New ResetGUIDelegate(AddressOf ResetGUI)
            mUpdateChkStatusDelegate = New UpdateChkStatusDelegate(AddressOf UpdateChkStatus)

            ' Invoke waits until ResetGUI has finished, so mDeviceMemory exists when this method
            ' goes on (on the UI thread it runs at once; EndInvoke there waits forever under Mono).
            Invoke(mResetGUIDelegate)
            ' Does nothing when _serverPort is empty, so a normal start opens no socket.
            InitSocket()

            'ファイルバージョンアップ
            IsConfigVersionUp()

            'タイマーのスタート
            timCheckPort.Enabled = True

            'タイムアウト用のタイマー設定
            mTimTimeout = New System.Timers.Timer
            mTimTimeout.Interval = TIMEOUT_SEC
            ' With AutoReset True the timer would fire every 10 seconds. mTimTimeout_Timer and
            ' MyMsgBox switch it off, and ComPort_DataReceived switches it back on.
            mTimTimeout.AutoReset = True
            ' Starts off, and the first received chunk enables it, so it measures silence only
            ' inside an exchange, not the idle time before a reader is attached. timCheckPort,
            ' enabled just above, raises Tick on the UI thread, so its first tick cannot run
            ' before this method returns and mTimTimeout exists.
            mTimTimeout.Enabled = False
            AddHandler mTimTimeout.Elapsed, AddressOf mTimTimeout_Timer


            ' No message form is open at start; the INVENTORY step tests frmMess for Nothing.
            frmMess = Nothing
        Catch ex As Exception
            '例外は通常スルーする
        End Try
    End Sub

    ''' <summary>
    ''' チェックマーク更新
    ''' </summary>
    ''' <param name="UpdateKoumoku"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub UpdateChkStatus(ByVal UpdateKoumoku As ComFunc.STATUS_KOUMOKU, ByVal value As Object)
        ' Runs on the UI thread through mUpdateChkStatusDelegate. Flag items, whose value goes
        ' through CBool, set the status label only when True; DATA_COUNT writes the count as text
        ' and PRG_DATA_READ moves the progress bar. Items with empty cases are accepted and change
        ' nothing, and any other item returns at once.
        Try
            Select Case UpdateKoumoku
                Case ComFunc.STATUS_KOUMOKU.PASSWORD_AUTH
                    If CBool(value) Then
                        SetStatus("Password authorization")
                    End If
                Case ComFunc.STATUS_KOUMOKU.HEADER_READ
                    If CBool(value) Then
                        SetStatus("Import header data.")
                    End If
                Case ComFunc.STATUS_KOUMOKU.DATA_COUNT
                    lblDataKensuu.Text = CStr(value)
                Case ComFunc.STATUS_KOUMOKU.NEW_DATA_INDEX
                Case ComFunc.STATUS_KOUMOKU.CHK_DATA_READ
                    If CBool(value) Then
                        SetStatus("Importing data")
                    End If
                Case ComFunc.STATUS_KOUMOKU.PRG_DATA_READ
                    ' Receives NowMemoryMapIndex + 1, a 1-based block position. A value outside
                    ' the bar's Minimum to Maximum range makes the assignment throw, and the Catch
                    ' only logs it.
                    prgStep.Value = CInt(value)
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_LOW
                Case ComFunc.STATUS_KOUMOKU.MAKE_FILE
                    If CBool(value) Then
                        SetStatus("Create file.")
                    End If
                Case ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU
                    If CBool(value) Then
                        SetStatus("Check time.")
                    End If
                Case ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY
                Case ComFunc.STATUS_KOUMOKU.CHECK_SUM01
                Case ComFunc.STATUS_KOUMOKU.TIME_SET_INFO01
                Case ComFunc.STATUS_KOUMOKU.RF_EEPROM
                Case ComFunc.STATUS_KOUMOKU.CHECK_SUM02
                Case ComFunc.STATUS_KOUMOKU.TIME_SET02
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception

            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub

    ''' <summary>
    ''' Runs ConfigVersionUp.VersionUp once during start-up. Any exception is written to both error
    ''' logs and turns into False; InitForm does not use the result, so start-up continues either
    ''' way.
    ''' </summary>
    Private Function IsConfigVersionUp() As Boolean
        Try

            Dim versionup As New ConfigVersionUp
            versionup.VersionUp()

            Return True
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Return False
        End Try
    End Function


    ''' <summary>
    ''' Called only from UpdateChkStatus, so it already runs on the UI thread.
    ''' </summary>
    Private Sub SetStatus(ByVal Value As String)
        lblStatus.Text = Value
    End Sub
    ''' <summary>
    ''' Log sink behind mSetTxtLogDelegate, so it runs on the UI thread. Lines go to the text box
    ''' only while the box is visible, and to the file log whenever the connection-log setting is
    ''' non-zero. Exceptions are swallowed so logging never stops a caller.
    ''' </summary>
    Private Sub SetTxtLog(ByVal Value As String)
        Try

            If txtLogDisp.Visible = True Then
                txtLogDisp.AppendText(Value & vbNewLine)
                ' Trims from the front once the text passes 8000 characters. For example, text of
                ' 8010 characters keeps its last 3010, so the box holds recent lines without
                ' growing without bound.
                If txtLogDisp.Text.Length > 8000 Then
                    txtLogDisp.Text = txtLogDisp.Text.Substring(5000)
                End If
            End If

            ' Independent of the text box, so file logging works while the form is hidden.
            If IsConnLogMode() = True Then
                SV.ComLog.WriteLog(Value & vbNewLine)
            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "Socket処理"
    ''' <summary>
    ''' Connects back to a local listener on _serverPort so that another program can send UNLOAD.
    ''' All three modes share the address lookup. Any exception, including a port that is not an
    ''' integer, is shown in a message box and logged.
    ''' </summary>
    Private Sub InitSocket()
        Try
            If (_serverPort.Length = 0) Then
                '通常起動
                Return
            End If
            Dim hostName As String
            ' Only the NORVOZO51 client uses this name; the SVMODE socket connects to the IPv4
            ' address found below.
            hostName = "localhost"

            Dim address As IPAddress = Nothing
            ' Lists this machine's own addresses and keeps the first IPv4 one. When none exists,
            ' the method returns before the mode switch, so no socket of any mode is created.
            Dim hostEntry As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())
            For Each hostAdd As IPAddress In hostEntry.AddressList
                If (hostAdd.AddressFamily = AddressFamily.InterNetwork) Then
                    address = hostAdd
                    Exit For
                End If
            Next
            If address Is Nothing Then
                Return
            End If
            ' Integer.Parse throws on a non-numeric argument, which lands in the Catch; the UDP
            ' case below parses the same text again.
            Dim point As New IPEndPoint(address, Integer.Parse(_serverPort))

            ' Mode switch: SVMODE uses a raw socket with the async receive loop, NORVOZO51 uses a
            ' clsSocket with tcpClient_DataArrival as its callback, and NORVOZO52UPPER uses a
            ' ClsUDP whose event is handled below. Any other mode opens nothing.
            Select Case ComFunc.getIniPGMode
                Case ComDef.PG_MODE.SVMODE
                    ' Create a TCP/IP  socket.
                    client = New Socket(AddressFamily.InterNetwork,
                    SocketType.Stream, ProtocolType.Tcp)
                    ' Connect blocks, and it throws when no listener is on the port; StartReceive
                    ' runs only after it succeeds.
                    client.Connect(point)
                    StartReceive(client)
                Case ComDef.PG_MODE.NORVOZO51
                    ClientClass = New clsSocket(AddressOf tcpClient_DataArrival)
                    ' A False result returns quietly, without a message or a log entry.
                    Dim con As Boolean = ClientClass.pfBlnTcpClientInit(hostName, Integer.Parse(_serverPort))
                    If con = False Then
                        Return
                    End If
                Case ComDef.PG_MODE.NORVOZO52UPPER
                    ClientClassUDP = New ClsUDP(Integer.Parse(_serverPort))
                    ClientClassUDP.ReceiveUDPLoop()
            End Select


        Catch ex As Exception
            ' InitSocket runs during Load on the UI thread, so showing the box directly is allowed
            ' here.
            MessageBox.Show("InitSocket Error" & ex.Message)

            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 通知アイコンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Notify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notify.Click
        ' A plain click on the tray icon does nothing. Only a click with Ctrl held brings the
        ' hidden form back as a normal window.
        Try

            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Me.Show()
                WindowState = FormWindowState.Normal
            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try

    End Sub

    ''' <summary>
    ''' Turns the reader's device name into a COM number. It returns -1 when no reader is found or
    ''' when the text does not end in a number.
    ''' </summary>
    Private Function GetPortNo() As Int32
        Try

            Dim sPortNumber As String
            sPortNumber = GetUseComNo()
            If sPortNumber.Length = 0 Then
                Return -1
            End If
            'LAST_COM(COM14)
            sPortNumber = sPortNumber.Substring(sPortNumber.Length - 5)
            ' Works on the last five characters only. For example, a name ending "(COM14)" leaves
            ' "OM14)", which becomes "14" once the letters and brackets are removed, and "(COM3)"
            ' leaves "COM3)", which gives "3". With several readers the names are joined by line
            ' breaks, so only the last one survives. Text shorter than five characters makes
            ' Substring throw, which ends in -1.
            sPortNumber = sPortNumber.Replace("(", "")
            sPortNumber = sPortNumber.Replace("C", "")
            sPortNumber = sPortNumber.Replace("O", "")
            sPortNumber = sPortNumber.Replace("M", "")
            sPortNumber = sPortNumber.Replace(")", "")
            If IsNumeric(sPortNumber) Then
                Return CInt(sPortNumber)
            Else
                Return -1
            End If
        Catch ex As Exception

            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Message display behind mFrmMessageShowDelegate, reached through MyMsgBox on the UI thread.
    ''' Each call opens a new frmMessage and points frmMess at it; the Closed handler resets the
    ''' field, and the inner Catch swallows any error so a failed display never reaches the caller.
    ''' </summary>
    Private Sub FrmMessageShow(strMessage As String)
        Try
            Try
                frmMess = New frmMessage
                AddHandler frmMess.Closed, AddressOf frmMess_Closed
                frmMess.Hide()
                frmMess.gMessage = strMessage
                frmMess.Show()
            Catch ex As Exception
                '例外は通常スルーする
            End Try
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the INVENTORY step see that no message form is open any more.
    ''' </summary>
    Private Sub frmMess_Closed(sender As Object, e As EventArgs)
        frmMess = Nothing
    End Sub

    ''' <summary>
    ''' Asks WMI on the local machine ("." as the computer name) for Plug and Play entries that
    ''' match the fixed class, vendor and product filters and whose name includes a COM port. It
    ''' returns their Name values joined by CRLF; no match gives "", and so does any error, after it
    ''' has been logged.
    ''' </summary>
    Private Function GetUseComNo() As String
        Try

            Const strComputerName As String = "."
            Dim objWMIService As Object = GetObject("winmgmts:\\" & strComputerName &
            "\root\cimv2")
            Dim objItems As Object = objWMIService.ExecQuery _
            ("Select * from Win32_PNPEntity Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}') and (DeviceID like '%VID_298C%') and (DeviceID like '%PID_0001%') and (Name like '%(COM%)')")
            Dim nLen As Integer = objItems.Count
            Dim objItem As Object
            Dim str As String = ""
            For Each objItem In objItems
                If str <> "" Then str &= vbCrLf
                str &= objItem.Name
            Next
            Return str

        Catch ex As Exception
            ' An empty result makes GetPortNo return -1, which the tick treats as no reader.
            Me.MyInvoke(mSetTxtLogDelegate, "GetUseComNo() error:" & ex.Message)  'General Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' ポート変更検知
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timCheckPort_Tick(sender As Object, e As EventArgs) Handles timCheckPort.Tick
        ' Polls for the reader and reacts only to a change in its COM number. Losing the reader
        ' closes the port once. A new number closes any open port, waits 2 seconds, opens the new
        ' port at 115200 baud with 8 data bits, no parity and one stop bit, and starts the reader
        ' handshake. This runs on the UI thread, so its sleeps freeze the window.
        Try
            mComPortNo = GetPortNo()
            If mComPortNo < 0 Then
                ' When the reader was already absent on the previous tick, nothing is repeated.
                If mPrevComPortNo = mComPortNo Then
                    Exit Sub
                Else
                    mPrevComPortNo = mComPortNo
                End If
                toolComPort.Text = TOOL_COM_PORT_TEXT_DISCONNECT
                If ComPort.IsOpen Then
                    Try
                        Me.MyInvoke(mSetTxtLogDelegate, "ComPort.Close()")
                        ComPort.Close()
                    Catch ex As Exception
                        Me.MyInvoke(mSetTxtLogDelegate, "ComPort.Close error:" & ex.Message)  'General Exception
                    End Try
                End If
                Exit Sub
            End If

            If mPrevComPortNo = mComPortNo Then
                Exit Sub
            Else
                ' Recorded before Open, so a failed Open is not retried on later ticks. The number
                ' must change first, for example by unplugging the reader (-1) and plugging it
                ' back in.
                mPrevComPortNo = mComPortNo
            End If
            toolComPort.Text = "Reader: Connecting(COM" & mComPortNo & ")"
            'If using another port object, close it.
            If ComPort.IsOpen Then
                Try
                    Me.MyInvoke(mSetTxtLogDelegate, "ComPort.Close2()")
                    ComPort.Close()
                    ' Holds the UI thread for 2 seconds between closing the old port and opening
                    ' the new one.
                    System.Threading.Thread.Sleep(2000)
                Catch ex As Exception
                    Me.MyInvoke(mSetTxtLogDelegate, "ComPort.Close2 error:" & ex.Message)  'General Exception
                End Try
            End If

            With ComPort
                .DataBits = 8
                .StopBits = System.IO.Ports.StopBits.One
                .Parity = System.IO.Ports.Parity.None
                .BaudRate = 115200
                .PortName = "COM" & mComPortNo
                .Open()
            End With
            Me.MyInvoke(mSetTxtLogDelegate, "ComPort.Open() COM:" & mComPortNo)
            ' ReaderPortInit logs a banner and calls SerialStart, which sends the first command of
            ' the exchange.
            Call ReaderPortInit()
        Catch ex As Exception
            ' Any failure here, such as Open on a busy or missing port, resets the status text,
            ' shows the message and logs to both places.
            toolComPort.Text = TOOL_COM_PORT_TEXT_DISCONNECT

            MyMsgBox("Unable to open the port COMPORT=" & mComPortNo, MsgBoxStyle.OkOnly, "Reader open failed")
            Me.MyInvoke(mSetTxtLogDelegate, "timCheckPort_Tick error:COM:" & mComPortNo & " " & ex.Message)  'General Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub
    ''' <summary>
    ''' タイムアウトを停止してメッセージボックスを表示する
    ''' </summary>
    ''' <param name="Prompt"></param>
    ''' <param name="Buttons"></param>
    ''' <param name="Title"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MyMsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly,
                Optional ByVal Title As Object = Nothing) As MsgBoxResult


        ' Replaces a message box without blocking: only Prompt goes on to the message form, the
        ' caller continues at once, and the result is always Ok. Switching the watchdog off means
        ' any shown message also stops the 10-second timeout until the next received chunk
        ' restarts it.
        mTimTimeout.Enabled = False


        ' Posted through BeginInvoke, so the form opens later on the UI thread, even when this is
        ' called from the serial or timer thread.
        Me.MyInvoke(mFrmMessageShowDelegate, Prompt.ToString)


        Return MsgBoxResult.Ok

    End Function

    ''' <summary>
    ''' Errors are swallowed here; SerialStart logs its own.
    ''' </summary>
    Private Sub ReaderPortInit()
        Try
            '初期処理
            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
            Me.MyInvoke(mSetTxtLogDelegate, "* Change reader port No.")
            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
            SerialStart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A user close through the window button only hides the form and cancels, so the program keeps
    ''' running in the tray. After EndProcess, or for any other close reason such as shutdown, the
    ''' tray icon is removed before the form goes away.
    ''' </summary>
    Private Sub frmMainGL2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try

            If e.CloseReason = CloseReason.UserClosing AndAlso isEndByContextMenu = False Then
                Visible = False
                e.Cancel = True
            Else
                Notify.Visible = False
                Notify.Dispose()
                GC.Collect()
            End If
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "frmMainGL2_FormClosing error:" & ex.Message)
        End Try
    End Sub

    Private Sub frmMainGL2_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            InitForm()
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "frmMainGL2_Load error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' With a port argument, the form is hidden right after its first display; the tray icon with
    ''' Ctrl+click is then the only way back to it.
    ''' </summary>
    Private Sub frmMainGL2_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If (_serverPort.Length > 0) Then
                '起動する
                Visible = False
                WindowState = FormWindowState.Minimized
            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Me.MyInvoke(mSetTxtLogDelegate, "frmMainGL2_Shown error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets the exchange to its beginning: state ATTENTION, byte count 0, a 1-second pause after
    ''' the port opens, then the Attention command. It is called from the tick on the UI thread, so
    ''' the pause freezes the window.
    ''' </summary>
    Private Sub SerialStart()
        Try
            '状態変数もホストアタッチモードに戻す
            emSendCommand = EmSEND_COMMAND.ATTENTION
            mReceiveDataIndex = 0
            System.Threading.Thread.Sleep(1000)
            Attention()
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "SerialStart error:" & ex.Message)  'General Exception
        End Try
    End Sub

    Private Sub menuEnd_Click(sender As Object, e As EventArgs) Handles menuEnd.Click
        Try
            EndProcess()
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Me.MyInvoke(mSetTxtLogDelegate, "menuEnd_Click error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Callback for the NORVOZO51 client. pfBln_SetDataCommand splits the text into rows whose
    ''' column 0 holds a command name. A failed parse is ignored, and UNLOAD in any letter case ends
    ''' the program.
    ''' </summary>
    Private Sub tcpClient_DataArrival(getData As String, intFlg As Integer)

        Try
            Dim blnFlg As Boolean
            Dim strList(,) As String '//パラメータ配列
            Dim shtLoopCnt As Short  '//ループカウンタ
            Dim shtParaCnt As Short

            blnFlg = Norvozo.ComFunc.pfBln_SetDataCommand(getData, strList, shtParaCnt)

            If (blnFlg = False) Then
                'コマンドに間違い?は無視
                Exit Sub
            End If

            '受信したコマンドをループで実行する
            For shtLoopCnt = 0 To UBound(strList)
                Select Case strList(shtLoopCnt, 0).ToUpper
                    Case "UNLOAD"
                        EndProcess()
                End Select

            Next

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Me.MyInvoke(mSetTxtLogDelegate, "tcpClient_DataArrival error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drains every queued UDP command, reading until GetUDPCommand returns "". Each command is
    ''' split on spaces, and any token equal to UNLOAD, in any letter case and at any position,
    ''' calls EndProcess.
    ''' </summary>
    Private Sub ClientClassUDP_CommandReceivedEvent() Handles ClientClassUDP.CommandReceivedEvent
        Dim cmdbody As String
        Dim shtLoopCnt As Int16
        Dim cmdParam() As String

        Try
            cmdbody = ClientClassUDP.GetUDPCommand
            Do Until cmdbody = ""
                cmdParam = Split(cmdbody, " ")

                For shtLoopCnt = 0 To UBound(cmdParam)
                    Select Case cmdParam(shtLoopCnt).ToUpper
                        Case "UNLOAD"
                            EndProcess()

                    End Select

                Next
                cmdbody = ClientClassUDP.GetUDPCommand
            Loop
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Me.MyInvoke(mSetTxtLogDelegate, "ClientClassUDP_CommandReceivedEvent error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared shutdown path for the menu, the socket commands and the TCP and UDP callbacks. The
    ''' flag is set first so that serial data is ignored and FormClosing lets the close proceed.
    ''' Each channel is closed in its own Try, so one failure does not keep the others open. The
    ''' form close is posted to the UI thread and happens after this method returns.
    ''' </summary>
    Private Sub EndProcess()
        Try
            isEndByContextMenu = True

            If ComPort.IsOpen Then
                Try
                    ComPort.Close()
                Catch ex As Exception
                End Try
            End If

            If IsNothing(client) = False Then
                Try
                    ' Only a still-connected socket is shut down; Disconnect(False) leaves it
                    ' unusable for reuse, and Close then releases it.
                    If client.Connected = True Then
                        client.Disconnect(False)
                        client.Close()
                    End If
                Catch ex As Exception
                End Try
            End If

            If IsNothing(ClientClassUDP) = False Then
                Try
                    ClientClassUDP.UnLoadUDP()
                Catch ex As Exception
                End Try
            End If

            If IsNothing(ClientClass) = False Then
                If ClientClass.pfBlnGetClientState = True Then
                    Try
                        ClientClass.psClientClose()
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' BeginInvoke is used because this method also runs on socket and UDP threads, where
            ' closing the form directly is not allowed. The close then reaches FormClosing with
            ' isEndByContextMenu True.
            Me.BeginInvoke(
                Sub()
                    Notify.Visible = False
                    Notify.Dispose()
                    Me.Close()
                End Sub)


        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Me.MyInvoke(mSetTxtLogDelegate, "EndProcess error:" & ex.Message)  'General Exception
            MessageBox.Show(ex.Message)
        Finally

        End Try
    End Sub

#Region "Socket通信"
    ''' <summary>
    ''' Starts the first asynchronous receive. ReceiveDataCallback re-arms itself, so this one call
    ''' keeps the socket listening until it closes or fails.
    ''' </summary>
    Private Sub StartReceive(soc As Socket)

        Dim state As New AsyncStateObject(soc)
        soc.BeginReceive(state.ReceiveBuffer, 0, state.ReceiveBuffer.Length,
            SocketFlags.None, New AsyncCallback(AddressOf ReceiveDataCallback), state)
    End Sub

    ''' <summary>
    ''' Runs on an I/O thread for each completed receive. A disposed or failed socket ends the loop
    ''' after dropping client, and zero bytes means the peer closed. Otherwise the chunk is
    ''' appended, and once nothing more is waiting, the gathered bytes become one message for
    ''' SetMode before the next receive starts.
    ''' </summary>
    Private Sub ReceiveDataCallback(ar As IAsyncResult)
        Try

            Dim state As AsyncStateObject = DirectCast(ar.AsyncState, AsyncStateObject)

            Dim bytesRead As Integer = 0
            Try
                bytesRead = state.Socket.EndReceive(ar)
            Catch e As ObjectDisposedException
                ' client is the same socket StartReceive was given; setting it to Nothing makes
                ' EndProcess skip it later.
                client.Close()
                client = Nothing
                Me.MyInvoke(mSetTxtLogDelegate, "Socket client is disconnected. ")
                Exit Sub
            Catch e As SocketException
                client.Close()
                client = Nothing
                Me.MyInvoke(mSetTxtLogDelegate, "Socket client is forced to disconnect.")
                Exit Sub

            End Try

            ' A read of 0 bytes means the peer shut down, so the loop ends here without re-arming.
            If bytesRead <= 0 Then
                ' bytesRead == 0の時は相手が切断済みなのでソケットを切る
                state.Socket.Close()
                Return
            End If

            ' 受信データを蓄積する
            state.ReceivedData.Write(state.ReceiveBuffer, 0, bytesRead)

            ' まだ受信中の時は受信データが残っているので蓄積しておく
            If state.Socket.Available = 0 Then
                ' Message boundaries come only from Available reaching 0, so bytes that arrive
                ' after that point start the next message. The bytes are decoded as UTF-8 text.
                SetMode(System.Text.Encoding.UTF8.GetString(state.ReceivedData.ToArray))
                state.ReceivedData.Close()
                ' Closing the stream and creating a new one empties the gathered data for the next
                ' message.
                state.ReceivedData = New MemoryStream()
            End If

            ' 再度受信動作に入る
            state.Socket.BeginReceive(state.ReceiveBuffer, 0, state.ReceiveBuffer.Length,
                SocketFlags.None, New AsyncCallback(AddressOf ReceiveDataCallback), state)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "Error:" & ex.Message & "[" & System.Reflection.MethodBase.GetCurrentMethod().Name & "]")

            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the text up to the first ChrW(4), or all of it when there is none; for example,
    ''' "UNLOAD" &amp; ChrW(4) &amp; "x" gives "UNLOAD". Unlike the TCP and UDP handlers, the match
    ''' is exact and case-sensitive.
    ''' </summary>
    Private Sub SetMode(strMode As String)

        Me.MyInvoke(mSetTxtLogDelegate, "Receive Socket:" & strMode)
        Dim strCmd As String
        If strMode.Contains(ChrW(4)) Then
            strCmd = Split(strMode, ChrW(4))(0)
        Else
            strCmd = strMode
        End If

        Select Case strCmd
            Case "UNLOAD"
                EndProcess()
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Core of the serial exchange, raised by SerialPort on a secondary thread. Each call reads
    ''' what is waiting as one reply, normalizes its head, takes the reply code from byte 11, and,
    ''' in the step named by emSendCommand, parses the reply, sends the next request and sets the
    ''' next state. Controls are reached only through MyInvoke. A step that sends nothing leaves the
    ''' exchange waiting for the next chunk or the timeout.
    ''' </summary>
    Private Sub ComPort_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ComPort.DataReceived
        '受信バッファよりデータを移して
        Dim DataLen As Integer                                                '初期処理
        Dim strWork As Byte()
        Dim strWork2 As String = ""
        Dim RetryCode As String = ""
        Dim i As Integer
        Dim bNextCheck As Boolean = False
        Dim k As Integer
        Dim shtTopPos As Integer

        Dim objResp2 As RecvInventory2
        Dim objReadMultiResp As RecvReadMultipleBlock2
        Dim objRet As System.IAsyncResult

        Dim objWriteSingleResp As RecvWriteSingleBlock2
        Dim objPresentPasswardResp As RecvPresentPassword2

        Try
            'タイムアウトを停止して再オンする
            mTimTimeout.Enabled = False
            ' Switching off and back on restarts the 10-second countdown from this chunk.
            mTimTimeout.Enabled = True

            '強制終了メニュークリック
            If isEndByContextMenu Then
                Exit Sub
            End If

            '2019/07/31データ受信時にポートがクローズしていた場合に読み込まない
            If ComPort.IsOpen = False Then
                Exit Sub
            End If

            '＊＊＊変数の初期設定＊＊＊
            ReDim strWork(1024)

            '＊＊＊COMバッファよりデータを取り込む＊＊＊
            DataLen = ComPort.Read(strWork, 0, strWork.Length)
            ' The buffer was sized to index 1024 (1025 bytes); this shrinks it to exactly the
            ' DataLen bytes read and keeps their contents.
            ReDim Preserve strWork(DataLen - 1)

            ' Each byte becomes two uppercase hex digits and a space, so 0x0A becomes "0A ".
            ' Because every byte takes exactly three characters, the pattern tests below can only
            ' match on byte boundaries.
            For k = 0 To strWork.Length - 1
                strWork2 &= String.Format("{0:X2}", strWork(k)).ToString & " "
            Next

            '受信したデータをＡＣＫ判別
            If strWork2.Contains("00 00 FF 00 FF 00") Then

                ' "00 00 FF 00 FF 00" のパターンは頻発する。head部分ということを確認
                If strWork.Length = 6 Then
                    ' ACKのみが通知された場合は次のReadに処理を進める
                    Me.MyInvoke(mSetTxtLogDelegate, "ACK response only, then execute proces next Read...")
                    ' The six-byte pattern on its own, with nothing after it, is not processed,
                    ' and the handler waits for the next chunk.
                    bNextCheck = False
                Else
                    ' 00 00 FF 00 FF 00 を含むだけであれば、削除して再解析
                    bNextCheck = True
                End If

            ElseIf strWork2.Contains("00 00 FF FF 00 00") Then
                '0x0000FFFF00xx
                '01 FF 7Fエラー
                '00　は応答信号
                '01 00 要求信号を表す

                'データ長の間違えでエラーとなった場合
                bNextCheck = False

            ElseIf strWork2.Contains("00 00 FF 01 FF 7E 82 00") Then

                ' These three recognized patterns stop processing for this chunk. There is no
                ' state change and no request, so the exchange waits for another chunk or the
                ' timeout.
                bNextCheck = False

            ElseIf strWork2.Contains("00 00 FF 01 FF 7F 81 00") Then
                'エラー7F81となる
                bNextCheck = False

            Else

                Me.MyInvoke(mSetTxtLogDelegate, "No ACK response data reception…")

                '受信待ちの場合に受信データを挿入
                bNextCheck = True

                '00 00 FF 00 FF 00
                'フレーム開始シーケンス00 00 FF
                'フレームパケット長00 FF
                'フレームパケットチェックサムLCSLEN
                '応答コード（0x01)
                'STATUS1 , STATUS2
                ReDim Preserve strWork(DataLen + 6 - 1)
                ' Makes room for six bytes at the front and copies from the end backwards, so each
                ' byte is read before it is overwritten. For example, a 10-byte chunk becomes 16
                ' bytes, with the old byte 0 at index 6.
                For i = strWork.Length - 1 To 6 Step -1
                    strWork(i) = strWork(i - 6)
                Next
                strWork(0) = &H0
                strWork(1) = &H0
                strWork(2) = &HFF
                strWork(3) = &H0
                strWork(4) = &HFF
                strWork(5) = &H0
                ' The count grows by the six inserted bytes, so mReceiveDataIndex below includes
                ' them.
                DataLen = DataLen + 6
                ' Appends the hex of the extended buffer after the text already built, so the
                ' console line shows the chunk both before and after the prefix.
                For k = 0 To strWork.Length - 1
                    strWork2 &= String.Format("{0:X2}", strWork(k)).ToString & " "
                Next
            End If

            ' Console output only; the file and screen log come from AddRecvLog below.
            Console.WriteLine(strWork2)

            If bNextCheck = True Then

                ' The reply code is byte 11 written as two hex digits, so 0x4D gives "4D". A chunk
                ' shorter than 12 bytes throws here and goes to the outer Catch, which treats it
                ' as a system error.
                RetryCode = String.Format("{0:X2}", strWork(11))

                '受信したクリアーバイト数を更新
                mReceiveDataIndex = mReceiveDataIndex + DataLen
                AddRecvLog(strWork)

            End If


            If bNextCheck = True Then

                Select Case RetryCode

                    ' Code 4D is the answer to the current step's request and is dispatched on
                    ' emSendCommand.
                    Case "4D"
                        Select Case emSendCommand

                            ' A found device (ResponseFlg True) moves on to the password step.
                            ' Otherwise the device image is reset, polling is sent again, and
                            ' about one second passes in ten 100 ms steps before the handler
                            ' returns.
                            Case EmSEND_COMMAND.INVENTORY
                                objResp2 = New RecvInventory2
                                objResp2.SetRecvData(strWork)
                                If objResp2.ResponseFlg = True Then
                                    If frmMess Is Nothing Then
                                        'pass
                                    Else
                                        ' Starts the close countdown of a message form that is
                                        ' still open when a device is found.
                                        frmMess.SetTimerCountClose()
                                    End If

                                    '音を鳴らす
                                    If IsBuzzarOnConnected() = True Then
                                        ' SetBuzzarVol and SetDefaultVol always come as a pair
                                        ' around the sound, so the user's volume and mute state
                                        ' are put back afterwards.
                                        SetBuzzarVol()
                                        ComFunc.PlaySound()
                                        SetDefaultVol()
                                    End If

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Password authorization ")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    PresentPassword()
                                    ' Set after sending, so the next 4D reply is parsed as the
                                    ' password answer.
                                    emSendCommand = EmSEND_COMMAND.PRESENT_PASSWORD
                                Else
                                    'リセットのため、一度timerを駆動させたほうがよさそう
                                    objRet = BeginInvoke(mResetGUIDelegate, Nothing)
                                    EndInvoke(objRet)
                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.INVENTORY
                                    ' Ten rounds of 100 ms. If the port closes meanwhile, the
                                    ' watchdog is switched off and the handler stops, leaving
                                    ' recovery to the port timer.
                                    For k = 0 To 9
                                        System.Threading.Thread.Sleep(100)
                                        System.Windows.Forms.Application.DoEvents()
                                        '2019/11/7 ポートが切れた場合は処理中止
                                        If ComPort.IsOpen = False Then
                                            mTimTimeout.Enabled = False
                                            Exit Sub
                                        End If
                                    Next k
                                End If

                            ' A password error of either kind sends Inventory and enters
                            ' ERROR_STEP with mMsgBoxFlg set, so the next reply reports the
                            ' failure. Other error types send nothing.
                            Case EmSEND_COMMAND.PRESENT_PASSWORD
                                objPresentPasswardResp = New RecvPresentPassword2
                                objPresentPasswardResp.SetRecvData(strWork)
                                If objPresentPasswardResp.ResponseFlg = True Then
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Import header information.")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    HeaderRead()
                                    emSendCommand = EmSEND_COMMAND.HEADER_READ
                                Else
                                    'エラー処理
                                    Select Case objPresentPasswardResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE
                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objPresentPasswardResp.ErrStatus)
                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select
                                End If

                            ' RecvReadMultipleBlock2(20) expects the 20-block answer to
                            ' HeaderRead: 20 blocks of 4 bytes are the 80 bytes requested there
                            ' and stored at offset 0 below.
                            Case EmSEND_COMMAND.HEADER_READ
                                objReadMultiResp = New RecvReadMultipleBlock2(20)
                                objReadMultiResp.SetRecvData(strWork)
                                If objReadMultiResp.ResponseFlg = True Then

                                    '[mem_kishu_index]に格納する
                                    mDeviceMemory.SetRecvData(objReadMultiResp.ReadData, 0, 80, 0)
                                    '[mem_meas_data_kanri]に格納する
                                    mDeviceMemory.CalcHeaderData()

                                    ' A matching model ID continues to the data read. A mismatch
                                    ' shows its own message and enters ERROR_STEP with mMsgBoxFlg
                                    ' cleared, so no second message follows.
                                    If mDeviceMemory.mem_kishu_index.IsKishuIDEquals = True Then
                                        '処理
                                        Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.NEW_DATA_INDEX, mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex)
                                        If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                                            Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH, True)
                                        Else
                                            Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH, False)
                                        End If
                                        If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                                            Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL, True)
                                        Else
                                            Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL, False)
                                        End If
                                        If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                                            Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_LOW, True)
                                        Else
                                            Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_LOW, False)
                                        End If

                                        '[mem_meas_data_kanri]を元に
                                        '測定データで更新のあったインデクスをセットする
                                        shtTopPos = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                        ' A negative latest-record index means the device holds no
                                        ' records, and only map block 0 is read. Otherwise only
                                        ' the block holding the latest record is flagged, and the
                                        ' first flagged block is read first.
                                        If shtTopPos < 0 Then
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* 0 data")
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            mDeviceMemory.ResetReadMemoryMapFlg()
                                            mDeviceMemory.NowMemoryMapIndex = 0
                                            GetNewData()
                                        Else
                                            mDeviceMemory.ResetReadMemoryMapFlg()
                                            mDeviceMemory.SetReadMemoryMapFlg(shtTopPos)
                                            mDeviceMemory.mem_meas_data(shtTopPos).DataSetFlg = True
                                            ' Picks the lowest flagged block as the one GetNewData
                                            ' reads; the loop exits on the first match.
                                            For k = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                                If mDeviceMemory.ReadMemoryMapFlg(k) = 1 Then
                                                    mDeviceMemory.NowMemoryMapIndex = k
                                                    Exit For
                                                End If
                                            Next
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Obtain latest measurement data.")
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            '最新データを読込に行く
                                            GetNewData()

                                        End If
                                        ' Both branches above have sent GetNewData, so the next
                                        ' reply is its answer.
                                        emSendCommand = EmSEND_COMMAND.GET_NEW_DATA
                                        Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_DATA_READ, True)

                                        System.Threading.Thread.Sleep(50)

                                    Else
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Model ID does not match.")
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", ""))
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        Me.MyMsgBox("Model ID does not match." & vbNewLine &
                                        "Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", "") & vbNewLine &
                                        "Measuring devices away from the reader, please hold to the leader again", MsgBoxStyle.OkOnly, "Mismatch in model ID")
                                        mMsgBoxFlg = False
                                        emSendCommand = EmSEND_COMMAND.ERROR_STEP

                                    End If
                                Else
                                    ' A failed header read enters ERROR_STEP with the message flag
                                    ' set; this branch sends no request.
                                    mMsgBoxFlg = True
                                    emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                End If

                            ' Stores each 128-byte answer and clears its flag, then reads the next
                            ' flagged block. When none remain, it works out how many records to
                            ' import, flags their blocks and starts GET_MEAS_DATA.
                            Case EmSEND_COMMAND.GET_NEW_DATA
                                objReadMultiResp = New RecvReadMultipleBlock2(32)
                                objReadMultiResp.SetRecvData(strWork)
                                If objReadMultiResp.ResponseFlg = True Then

                                    ' The offset NowMemoryMapIndex × 128 is the same place as
                                    ' block NowMemoryMapIndex × 32 that GetNewData asked for, at 4
                                    ' bytes per block: 32 blocks × 4 bytes = 128, so map index 3
                                    ' means block 96 and byte 384.
                                    mDeviceMemory.SetRecvData(objReadMultiResp.ReadData, 0, 128, mDeviceMemory.NowMemoryMapIndex * 128)
                                    mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0

                                    ' -1 means no block is left, unless the search below finds
                                    ' another flagged one.
                                    mDeviceMemory.NowMemoryMapIndex = -1
                                    For k = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                        If mDeviceMemory.ReadMemoryMapFlg(k) = 1 Then
                                            mDeviceMemory.NowMemoryMapIndex = k
                                            Exit For
                                        End If
                                    Next

                                    ' More blocks of the latest-record area are still flagged, so
                                    ' the next one is read before any counting is done.
                                    If mDeviceMemory.NowMemoryMapIndex >= 0 Then
                                        '次の最新データを読み込みに行く
                                        GetNewData()
                                        emSendCommand = EmSEND_COMMAND.GET_NEW_DATA
                                        System.Threading.Thread.Sleep(50)
                                    Else
                                        '[#meas_data_kanri]最新データインデクス取り出し
                                        shtTopPos = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                        '測定データより今回取り込むべき最新データを取り込む個数を算出する

                                        If shtTopPos < 0 Then
                                            ' With no records on the device, the import count is
                                            ' 0.
                                            i = 0
                                        Else
                                            ' A device whose serial number has no stored sequence
                                            ' (GetDBReadIndex < 0) is imported as 100 records.
                                            ' Otherwise the count is the latest measurement number
                                            ' minus the stored one.
                                            mDeviceMemory.CalcMeasData()

                                            ' The latest record is computed with the device serial
                                            ' number before its measurement number is compared
                                            ' below.
                                            mDeviceMemory.mem_meas_data(shtTopPos).CalcData(mDeviceMemory.mem_kiki_info.SerialNo)

                                            'データファイル出力履歴テーブルに存在しない時(最新の場合)
                                            If GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) < 0 Then
                                                'フル取得-->はじめての場合100件
                                                i = 100
                                            Else
                                                '取得した測定番号からDBの最終取り込み測定番号を引いているが、
                                                'マイナスになる場合は(取り込み最終測定番号>最終測定番号)というあり
                                                '[0]--[65535]
                                                If mDeviceMemory.mem_meas_data(shtTopPos).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) < 0 Then
                                                    ' The device counter runs from 0 to 65535, so a
                                                    ' negative difference means it wrapped, and adding
                                                    ' &H10000 (65536) gives the true distance. For
                                                    ' example, latest 5 and stored 65530 give 5 − 65530
                                                    ' + 65536 = 11.
                                                    i = mDeviceMemory.mem_meas_data(shtTopPos).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) + &H10000
                                                Else
                                                    i = mDeviceMemory.mem_meas_data(shtTopPos).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo)
                                                End If
                                            End If

                                            'データの取り込み個数が100件を超える時は100件とする
                                            If i > 100 Then
                                                ' The count is capped first at 100 and then at the
                                                ' number of records the device holds, so a distance
                                                ' of 250 with 30 stored records gives 30.
                                                i = 100
                                            End If

                                            'データの取り込み個数が保持するデータ件数を超える時は保持するデータ件数とする
                                            If i > mDeviceMemory.mem_meas_data_kanri.GluDataCount Then
                                                i = mDeviceMemory.mem_meas_data_kanri.GluDataCount
                                            End If
                                        End If
                                        ' Kept for END_COMMAND, which chooses the no-data message
                                        ' when it is 0.
                                        mMeasDataCount = i
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        If i <> 0 Then
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Start position (last data position (0-99)):" & shtTopPos)
                                        End If

                                        Me.MyInvoke(mSetTxtLogDelegate, "* Number of obtained data:" & i)
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        ' 取得したデータの件数
                                        Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.DATA_COUNT, i)

                                        ' Clears the previous block flags and each record's
                                        ' DataSetFlg before exactly i records are marked.
                                        mDeviceMemory.ResetReadMemoryMapFlg()

                                        'データの取り込み個数分だけmem_meas_data.data_set_flgをクリアして
                                        'データの取り込み個数分だけ１とする
                                        mDeviceMemory.ResetMemData_dataSetFlg()
                                        ' Walks back from the latest record through a ring of 100,
                                        ' wrapping from 0 to 99. With the latest record at 2 and i
                                        ' = 5, records 2, 1, 0, 99 and 98 are marked; with i = 0
                                        ' no record is marked.
                                        For k = 0 To i - 1
                                            mDeviceMemory.SetReadMemoryMapFlg(shtTopPos)
                                            mDeviceMemory.mem_meas_data(shtTopPos).DataSetFlg = True
                                            shtTopPos = shtTopPos - 1
                                            If shtTopPos < 0 Then
                                                shtTopPos = 99
                                            End If
                                        Next
                                        mDeviceMemory.setReadMemoryMapFlg_TailInfo()
                                        '読み込み開始位置をセットする
                                        For k = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                            If mDeviceMemory.ReadMemoryMapFlg(k) = 1 Then
                                                mDeviceMemory.NowMemoryMapIndex = k
                                                Exit For
                                            End If
                                        Next

                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Obtain new measurement data & QC data.")
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        ' Shows a 1-based block position out of 64, so map index 0
                                        ' appears as "Location:1/64".
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Location:" & (mDeviceMemory.NowMemoryMapIndex + 1) & "/" & 64)
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        'ひとつめの測定データを読込に行く
                                        mResponseFlgLoopCount = 0
                                        GetMeasData()

                                        emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA
                                        System.Threading.Thread.Sleep(50)

                                    End If
                                Else
                                    '受信エラーのため停止
                                    mMsgBoxFlg = True
                                    emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                End If

                            ' Same block loop as GET_NEW_DATA, now over the flagged record blocks.
                            ' When the last block arrives, the records are computed and written to
                            ' files, and then block 4 is read for the MEAS_DATA_CALC step.
                            Case EmSEND_COMMAND.GET_MEAS_DATA

                                objReadMultiResp = New RecvReadMultipleBlock2(32)
                                objReadMultiResp.SetRecvData(strWork)
                                If objReadMultiResp.ResponseFlg = True Then

                                    mDeviceMemory.SetRecvData(objReadMultiResp.ReadData, 0, 128, mDeviceMemory.NowMemoryMapIndex * 128)
                                    mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0

                                    mDeviceMemory.NowMemoryMapIndex = -1
                                    For k = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                        If mDeviceMemory.ReadMemoryMapFlg(k) = 1 Then
                                            ' Each further block gets its own retry budget.
                                            mResponseFlgLoopCount = 0   '2018/11/08 FIX
                                            mDeviceMemory.NowMemoryMapIndex = k
                                            Exit For
                                        End If
                                    Next

                                    If mDeviceMemory.NowMemoryMapIndex >= 0 Then
                                        ' The progress bar shows the next block to read, counted
                                        ' from 1.
                                        Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.PRG_DATA_READ, mDeviceMemory.NowMemoryMapIndex + 1)
                                    End If

                                    If mDeviceMemory.NowMemoryMapIndex < 0 Then

                                        ' The timeout is stopped while records are computed and
                                        ' files are written, because that work can take longer
                                        ' than 10 seconds with no serial traffic. The Finally
                                        ' turns it back on whatever happens. An exception in
                                        ' between is logged and ends this contact in ERROR_STEP.
                                        Try
                                            '2018/02/26 長時間対応
                                            mTimTimeout.Enabled = False
                                            '測定データクラス計算
                                            mDeviceMemory.CalcMeasData()

                                            Using objCsv As Object = Nothing
                                                Dim csv As New List(Of String)
                                                csv.Clear()
                                                mCSVListCount = 0
                                                ' SVMODE writes every record that has CSV text in
                                                ' ring order: from GluNewDataIndex to the end of the
                                                ' array, then, when the ring has wrapped
                                                ' (GluNewDataIndex is not 0), from 0 up to
                                                ' GluLastDataIndex. With indexes 95 and 4 in 100
                                                ' records, the order is 95–99 and then 0–4.
                                                If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                                    'SVモードデータ生成
                                                    For i = mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex To mDeviceMemory.mem_meas_data.Length - 1
                                                        With Me.mDeviceMemory.mem_meas_data(i)
                                                            If .GetCSVData.Length > 0 Then
                                                                csv.Add(.GetCSVData)
                                                            End If
                                                        End With
                                                    Next

                                                    If mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex <> 0 Then
                                                        For i = 0 To mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                                            With Me.mDeviceMemory.mem_meas_data(i)
                                                                If .GetCSVData.Length > 0 Then
                                                                    csv.Add(.GetCSVData)
                                                                End If
                                                            End With
                                                        Next
                                                    End If
                                                Else
                                                    'Norvozoモードの為当日付のみデータ生成を行う
                                                    For i = 0 To mDeviceMemory.mem_meas_data.Length - 1
                                                        ' The other modes write only records that have CSV
                                                        ' text and whose MeasDate equals today's date as
                                                        ' yyyyMMdd text, in array order.
                                                        With Me.mDeviceMemory.mem_meas_data(i)
                                                            If .GetCSVData.Length > 0 Then
                                                                If DateTime.Now.ToString("yyyyMMdd").Equals(.MeasDate) = True Then
                                                                    csv.Add(.GetCSVData)
                                                                End If

                                                            End If
                                                        End With
                                                    Next
                                                End If

                                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                Me.MyInvoke(mSetTxtLogDelegate, "* Create measurement data file.")
                                                Me.MyInvoke(mSetTxtLogDelegate, "* Number of data:" & csv.Count)
                                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                'ファイル作成
                                                If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                                    Dim fc As New FileCreater

                                                    fc.MakeDatFile(mDeviceMemory.GetHeaderCSVData(True), csv)
                                                    ' mCSVListCount was set to 0 above and is updated
                                                    ' only after MakeDatFile returns. If writing throws
                                                    ' it stays 0, and the import ends in ERROR_STEP.
                                                    mCSVListCount = csv.Count
                                                Else
                                                    Dim fc As New FileCreaterNorvozo
                                                    ' The non-SV writer also receives the COM port
                                                    ' number.
                                                    fc.MakeDatFile(mComPortNo, mDeviceMemory.GetHeaderCSVData(True), csv)
                                                    mCSVListCount = csv.Count
                                                End If
                                            End Using

                                            ' The QC file exists only in SVMODE. It gets one row
                                            ' for each of the three QC levels whose RecordUmu flag
                                            ' is 1, so it holds 0 to 3 rows.
                                            If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then

                                                Using objQc As Object = Nothing
                                                    Dim csvqc As New List(Of String)

                                                    csvqc.Clear()
                                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                                                        csvqc.Add(mDeviceMemory.mem_meas_kekka_high.GetCSVData)
                                                    End If

                                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                                                        csvqc.Add(mDeviceMemory.mem_meas_kekka_normal.GetCSVData)
                                                    End If

                                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                                                        csvqc.Add(mDeviceMemory.mem_meas_kekka_low.GetCSVData)
                                                    End If

                                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Create QC data file.")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Number of data:" & csvqc.Count)
                                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                    'ファイル作成
                                                    Dim fcqc As New FileCreaterQC
                                                    fcqc.MakeDatFile(mDeviceMemory.GetHeaderCSVData(False), csvqc)
                                                End Using
                                            End If
                                        Catch ex As Exception
                                            ' A failure while computing or writing sends Inventory
                                            ' and ends in ERROR_STEP with a message. Exit Sub
                                            ' still runs the Finally, which re-enables the
                                            ' watchdog.
                                            Me.MyInvoke(mSetTxtLogDelegate, "ComPort_DataReceived make file error:" & ex.Message)
                                            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                            Exit Sub
                                        Finally
                                            mTimTimeout.Enabled = True
                                        End Try
                                        ' Reached only when both files were written without an
                                        ' exception.
                                        Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.MAKE_FILE, True)

                                        '測定値の計算結果を読込む
                                        GetMeasCalc()

                                        ' GetMeasCalc has asked for block 4, so the next reply is
                                        ' read as that single block.
                                        emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC
                                    Else
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Location:" & (mDeviceMemory.NowMemoryMapIndex + 1) & "/" & 64)
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        '次の測定データを読込に行く
                                        GetMeasData()
                                        emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA
                                        System.Threading.Thread.Sleep(50)

                                    End If


                                Else
                                    'エラー処理
                                    Select Case objReadMultiResp.ErrType
                                        ' A return-code error re-reads the same block, with no
                                        ' limit on the number of retries.
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE
                                            GetMeasData()
                                            emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA
                                            System.Threading.Thread.Sleep(50)

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            If objReadMultiResp.ErrStatus = 1 Then '//データを検知できません
                                                ' Status 1 is retried while the counter is below 3:
                                                ' counts 0, 1 and 2 give three retries, and the
                                                ' fourth failure logs the status and enters
                                                ' ERROR_STEP. Other statuses fail at once, and none
                                                ' of these paths sends Inventory.
                                                If mResponseFlgLoopCount < 3 Then
                                                    GetMeasData()
                                                    emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA
                                                    System.Threading.Thread.Sleep(50)
                                                    mResponseFlgLoopCount = mResponseFlgLoopCount + 1   '2018/11/08 FIX
                                                Else
                                                    AddErroLog_ConnectErrType(objReadMultiResp.ErrStatus)
                                                    mMsgBoxFlg = True
                                                    emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                                End If
                                            Else
                                                AddErroLog_ConnectErrType(objReadMultiResp.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                            End If
                                    End Select
                                End If

                            ' Reads block 4 and decides from mem_motion_control.TimeSetInfo how
                            ' the exchange ends. Value 2 waits for byte 0 of block 4 to become 1
                            ' and then starts a clock-setting chain, value 1 finishes at once, and
                            ' any other value checks the latest record's time against the PC
                            ' clock.
                            Case EmSEND_COMMAND.MEAS_DATA_CALC_RETRY, EmSEND_COMMAND.MEAS_DATA_CALC
                                objReadMultiResp = New RecvReadMultipleBlock2(1)
                                objReadMultiResp.SetRecvData(strWork)
                                If objReadMultiResp.ResponseFlg = True Then

                                    If mDeviceMemory.mem_motion_control.TimeSetInfo = 2 Then

                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Clock setting information: 2: Setting screen display")
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        ' While byte 0 is not 1, the block is read again. Each
                                        ' answer restarts the watchdog, so this wait lasts as long
                                        ' as the device keeps answering.
                                        If objReadMultiResp.ReadData(0) = 1 Then
                                            '9.時刻設定情報が２で提供フラグが１の場合
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* RF control  host side change (device occupancy)")
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            ' Writes DEVICE_ONLY to block 4 and sends Inventory.
                                            ' The UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI step
                                            ' then carries the chain on through the checksum,
                                            ' date, time and EEPROM writes.
                                            UpdateRFControlHostSide(MemRFControl.HOST_SIDE.DEVICE_ONLY)
                                            Inventory() '//ポーリングにもどす
                                            emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                                        Else
                                            '6.時刻設定情報が2で提供フラグが0の場合
                                            GetMeasCalc()
                                            ' The retry state shares its case with MEAS_DATA_CALC,
                                            ' so the repeated read is handled the same way.
                                            emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY
                                        End If

                                    ElseIf mDeviceMemory.mem_motion_control.TimeSetInfo = 1 Then

                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        Me.MyInvoke(mSetTxtLogDelegate, "* Clock setting information: 1: Setting screen display instruction")
                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        ' Value 1 ends the exchange, and END_COMMAND signals
                                        ' success on the next reply.
                                        mMsgBoxFlg = True
                                        Inventory() '//ポーリングに一度戻して
                                        emSendCommand = EmSEND_COMMAND.END_COMMAND
                                    Else

                                        '測定データより今回取り込む最新データのインデックスより
                                        '取り込む最新データの測定開始時間を取得する

                                        Using s As Object = Nothing
                                            'データ取得中に装置を検査モードに切り替えた場合に存在しないデータの選択となるため
                                            i = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                            ' With no records (index below 0) there is no time to
                                            ' check, so the exchange ends normally.
                                            If i < 0 Then
                                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                Me.MyInvoke(mSetTxtLogDelegate, "* Check of time setting is not necessary.")
                                                Me.MyInvoke(mSetTxtLogDelegate, "* 0 data")
                                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)

                                                mMsgBoxFlg = True
                                                Inventory()
                                                emSendCommand = EmSEND_COMMAND.END_COMMAND

                                                Exit Sub
                                            End If

                                            Dim strDatetime As String = mDeviceMemory.mem_meas_data(i).MeasDatetime
                                            '現時点の時間に設定時間を足したものと最新データの測定時刻を比較する
                                            Dim strNow As String = String.Format("{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second)
                                            Dim strLast As String

                                            Try
                                                ' Adds the configured limit in minutes, so with 5
                                                ' minutes a current time of 10:00:00 gives 10:05:00.
                                                ' If parsing or adding fails, the threshold is the
                                                ' current time with no margin.
                                                strLast = DateAdd(DateInterval.Minute, ComFunc.getIniTimeSetLimit, DateTime.ParseExact(strNow, "yyyyMMddHHmmss", Nothing)).ToString("yyyyMMddHHmmss")
                                            Catch ex As System.Exception
                                                strLast = strNow
                                            End Try

                                            ' This is a string comparison, so it follows time
                                            ' order only while strDatetime uses the same 14-digit
                                            ' layout as strLast. With the 10:05:00 threshold, a
                                            ' record at 10:03 passes and one at 10:07 counts as a
                                            ' future date.
                                            If strDatetime < strLast Then
                                                '以前の時間( 測定時刻　＜ 現時点の時間+設定時刻 = 正常)
                                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                Me.MyInvoke(mSetTxtLogDelegate, "* Check time setting. No problem")
                                                Me.MyInvoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(strNow) & ",threshold adding time:" & ComFunc.FormatDateTime(strLast))
                                                Me.MyInvoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(strDatetime))
                                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)

                                                mMsgBoxFlg = True
                                                Inventory() '//ポーリングに一度戻して
                                                emSendCommand = EmSEND_COMMAND.END_COMMAND
                                            Else
                                                ' Setting 0 only warns, because the future-date flag
                                                ' makes END_COMMAND add the warning. Any other
                                                ' setting corrects the device clock through the
                                                ' GMN_HYOJI_SHIJI chain once byte 0 of block 4 is 1,
                                                ' and reads block 4 again until then.
                                                If ComFunc.getIniTimeSetMode = 0 Then
                                                    '以降の時間(測定時刻　＞　現時点の時間+設定時刻)
                                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Check time setting. Future date exists.")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(strNow) & ",threshold adding time:" & ComFunc.FormatDateTime(strLast))
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(strDatetime))
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Process: Display message on the screen.")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)

                                                    mMiraiMsgFlg = True
                                                    mMsgBoxFlg = True
                                                    Inventory() '//ポーリングに一度戻して
                                                    emSendCommand = EmSEND_COMMAND.END_COMMAND
                                                Else
                                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Check time setting. Future date exists.")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(strNow) & ",threshold adding time:" & ComFunc.FormatDateTime(strLast))
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(strDatetime))
                                                    Me.MyInvoke(mSetTxtLogDelegate, "* Process: Set clock screen to BG.")
                                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                                    If objReadMultiResp.ReadData(0) = 1 Then
                                                        Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                        Me.MyInvoke(mSetTxtLogDelegate, "* RF control  host side change (device occupancy)")
                                                        Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                        UpdateRFControlHostSide(MemRFControl.HOST_SIDE.DEVICE_ONLY)
                                                        emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                                                    Else
                                                        GetMeasCalc()
                                                        emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY
                                                    End If

                                                End If
                                            End If
                                        End Using

                                    End If
                                Else
                                    ' A return-code error reads block 4 again; a connect error
                                    ' logs the status and ends in ERROR_STEP.
                                    Select Case objReadMultiResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE
                                            ' COLLISIONエラーの場合、元に戻してリトライ
                                            GetMeasCalc()
                                            emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objReadMultiResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select
                                End If

                            'RF制御　ホスト側のみ変更
                            Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI


                                ' First write of the chain started from the time check: once the
                                ' RF control write is acknowledged, the checksum for
                                ' GMN_HYOJI_SHIJI is written to block 1995. In every write step of
                                ' both chains, a return-code error resends the same write and
                                ' keeps the state, while a connect error logs the status, sends
                                ' Inventory and ends in ERROR_STEP.
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then

                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY, True)

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Change setting screen display instruction (checksum update).")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    UpdateCheckSumGmnHyojiShiji() 'チェックサムの更新

                                    emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Change setting screen display instruction (checksum update).")

                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            UpdateRFControlHostSide(MemRFControl.HOST_SIDE.DEVICE_ONLY)

                                            emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select

                                End If


                            'RF制御　ホスト側のみ変更
                            '測定開始指示用
                            Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI

                                ' First write of the chain started from TimeSetInfo 2: once the RF
                                ' control write is acknowledged, the checksum for START_SHIJI is
                                ' written.
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then

                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY, True)

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Change time and setting start instruction (checksum update). ")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    UpdateCheckSumStartShiji() 'チェックサムの更新
                                    emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Change time and setting start instruction (checksum update). ")

                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            UpdateRFControlHostSide(MemRFControl.HOST_SIDE.DEVICE_ONLY)

                                            emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE


                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)


                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP

                                    End Select

                                End If


                            ' Once the checksum is acknowledged, block 1970 gets the
                            ' GMN_HYOJI_SHIJI value with the stored year and month, and Inventory
                            ' is sent right after it.
                            Case EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then
                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_SUM01, True)

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Change to setting start display instruction.")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    'TIME_SET_INFO 01
                                    UpdateMemMotionControlTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI, mDeviceMemory.mem_motion_control.date_Year, mDeviceMemory.mem_motion_control.date_Month)

                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.UPDATE_TIME_SET_INFO
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Change time and setting start instruction (checksum update). ")

                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            UpdateCheckSumGmnHyojiShiji() 'チェックサムの更新

                                            emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select

                                End If

                            ' Once the checksum is acknowledged, the first half of the date,
                            ' GMN_HYOJI with year and month, goes to block 1970. The date values
                            ' come from mem_motion_control, not from the PC clock.
                            Case EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then
                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_SUM02, True)

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* First half of the time change")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    '時間設定情報と年月を更新
                                    UpdateTime01(MemMotionControl.TIME_SET_INFO.GMN_HYOJI, mDeviceMemory.mem_motion_control.date_Year, mDeviceMemory.mem_motion_control.date_Month)
                                    emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME01
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE
                                            UpdateCheckSumStartShiji() 'チェックサムの更新
                                            emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select


                                End If

                            ' The time-set value has been written, so block 4 now gets
                            ' EEPROM_ACCESS_OK; that step's acknowledgement ends the exchange.
                            Case EmSEND_COMMAND.UPDATE_TIME_SET_INFO

                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then
                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.TIME_SET_INFO01, True)

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* RF control　host side change (EEPROM access OK)")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    UpdateRFControlHostSide(MemRFControl.HOST_SIDE.EEPROM_ACCESS_OK) 'RF制御　ホスト側

                                    emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Change to setting start display instruction.")
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            'TIME_SET_INFO 01
                                            UpdateMemMotionControlTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI, mDeviceMemory.mem_motion_control.date_Year, mDeviceMemory.mem_motion_control.date_Month)

                                            emSendCommand = EmSEND_COMMAND.UPDATE_TIME_SET_INFO

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select


                                End If

                            ' Final write of both chains: once EEPROM_ACCESS_OK is acknowledged,
                            ' the exchange finishes through END_COMMAND with the message flag set.
                            Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM

                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then
                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.RF_EEPROM, True)

                                    mMsgBoxFlg = True
                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.END_COMMAND
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE

                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* RF control　host side change (EEPROM access OK)")
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            UpdateRFControlHostSide(MemRFControl.HOST_SIDE.EEPROM_ACCESS_OK) 'RF制御　ホスト側

                                            emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select
                                End If

                            ' Once the first half is acknowledged, day, hour, minute and second go
                            ' to block 1971.
                            Case EmSEND_COMMAND.UPDATE_DATETIME01
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Last half of the time change")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    UpdateTime02(mDeviceMemory.mem_motion_control.date_Day, mDeviceMemory.mem_motion_control.date_Hour, mDeviceMemory.mem_motion_control.date_Minute, mDeviceMemory.mem_motion_control.date_Second)
                                    emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME02
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* First half of the time change")
                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            UpdateTime01(MemMotionControl.TIME_SET_INFO.GMN_HYOJI, mDeviceMemory.mem_motion_control.date_Year, mDeviceMemory.mem_motion_control.date_Month)
                                            emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME01

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)

                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select


                                End If

                            ' Once the second half is acknowledged, block 1970 is rewritten with
                            ' START_SHIJI and the same year and month.
                            Case EmSEND_COMMAND.UPDATE_DATETIME02
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then
                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.TIME_SET02, True)

                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* Change to setting start instruction")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    '時刻設定情報の値を、START_SHIJI(測定開始指示)に更新する
                                    UpdateMemMotionControlTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI, mDeviceMemory.mem_motion_control.date_Year, mDeviceMemory.mem_motion_control.date_Month)

                                    emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME03

                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Last half of the time change")

                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            UpdateTime02(mDeviceMemory.mem_motion_control.date_Day, mDeviceMemory.mem_motion_control.date_Hour, mDeviceMemory.mem_motion_control.date_Minute, mDeviceMemory.mem_motion_control.date_Second)
                                            emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME02

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)
                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select

                                End If

                            ' Once START_SHIJI is acknowledged, block 4 gets EEPROM_ACCESS_OK,
                            ' joining the end of the other chain.
                            Case EmSEND_COMMAND.UPDATE_DATETIME03
                                objWriteSingleResp = New RecvWriteSingleBlock2
                                objWriteSingleResp.SetRecvData(strWork)
                                If objWriteSingleResp.ResponseFlg = True Then
                                    Me.MyInvoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.TIME_SET_INFO02, True)


                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* RF control　host side change (EEPROM access OK)")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    UpdateRFControlHostSide(MemRFControl.HOST_SIDE.EEPROM_ACCESS_OK) 'RF制御　ホスト側

                                    emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM

                                    ' Keeps this handler busy for 3.7 seconds after sending, which
                                    ' is within the 10-second watchdog restarted at the top.
                                    System.Threading.Thread.Sleep(3700)
                                Else
                                    Select Case objWriteSingleResp.ErrType
                                        Case RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE


                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            Me.MyInvoke(mSetTxtLogDelegate, "* Change to setting start instruction")

                                            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            UpdateMemMotionControlTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI, mDeviceMemory.mem_motion_control.date_Year, mDeviceMemory.mem_motion_control.date_Month)

                                            emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME03

                                        Case RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE
                                            AddErroLog_ConnectErrType(objWriteSingleResp.ErrStatus)
                                            mMsgBoxFlg = True
                                            Inventory()
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    End Select

                                End If

                            ' Signals the failure once, with two beeps and a message that depends
                            ' on whether the port is still open, then keeps polling every second.
                            ' While the device still answers, the state stays ERROR_STEP, so a new
                            ' reading starts only after the device has been taken away and an
                            ' inventory reply no longer finds it.
                            Case EmSEND_COMMAND.ERROR_STEP

                                If mMsgBoxFlg Then
                                    If IsBuzzarOnErrDisconnected() Then
                                        SetBuzzarVol()
                                        ComFunc.PlaySound()
                                        System.Threading.Thread.Sleep(200)
                                        ComFunc.PlaySound()

                                        SetDefaultVol()
                                    End If

                                    If ComPort.IsOpen Then
                                        Me.MyMsgBox("Unable to obtain measurement data." & vbNewLine &
                                        "Measuring devices away from the card reader, please hold to the leader again.",
                                        MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                                    Else
                                        Me.MyMsgBox("Card reader is not recognized." & vbNewLine &
                                        "To check if the card reader is connected from the measuring device, please place reader.",
                                         MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                                    End If

                                    ' Cleared so the polling replies that follow in this state do
                                    ' not repeat the beeps and message.
                                    mMsgBoxFlg = False
                                End If

                                objResp2 = New RecvInventory2
                                objResp2.SetRecvData(strWork)
                                ' The device is still present, so polling continues in ERROR_STEP.
                                If objResp2.ResponseFlg = True Then
                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    System.Threading.Thread.Sleep(1000)
                                Else
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* PocketChemBG import standby starts again.")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.INVENTORY
                                    System.Threading.Thread.Sleep(1000)
                                End If

                            ' Signals completion once with three beeps. In SVMODE it shows only a
                            ' future-date warning; in other modes it shows a message chosen from
                            ' mMeasDataCount and mMiraiMsgFlg plus a tray balloon. Afterwards it
                            ' polls every 3 seconds while the device still answers. When the
                            ' device no longer answers, nothing is sent here, and a 7E reply or
                            ' the watchdog brings the exchange back to INVENTORY.
                            Case EmSEND_COMMAND.END_COMMAND

                                If mMsgBoxFlg Then
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* End of import")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    '音を鳴らす（3回）
                                    If IsBuzzarOnDisconnected() Then
                                        SetBuzzarVol()
                                        ComFunc.PlaySound()
                                        System.Threading.Thread.Sleep(400)
                                        ComFunc.PlaySound()
                                        System.Threading.Thread.Sleep(400)
                                        ComFunc.PlaySound()

                                        SetDefaultVol()
                                    End If

                                    If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                        If mMiraiMsgFlg Then
                                            Me.MyMsgBox("Measurement data is obtained." & vbNewLine &
                                             "Date and time of the measurement device setting is in the future. Verify the date and time of the measurement device.",
                                                  MsgBoxStyle.OkOnly,
                                                  "Obtaining of measurement data is completed.")
                                        End If
                                    Else

                                        If mMeasDataCount = 0 Then
                                            '2017/10/23 「データはありません」が正しい
                                            Me.MyMsgBox("Measurement data does not exist." & vbNewLine &
                                        "Measuring devices away from the reader.",
                                                    MsgBoxStyle.OkOnly,
                                                    "No measurement data")
                                        Else
                                            If mMiraiMsgFlg Then
                                                Me.MyMsgBox("Measurement data is obtained." & vbNewLine &
                                         "Date and time of the measurement device setting is in the future. Verify the date and time of the measurement device.",
                                                      MsgBoxStyle.OkOnly,
                                                      "Obtaining of measurement data is completed.")
                                            Else
                                                Me.MyMsgBox("Measurement data is obtained." & vbNewLine &
                                                "Measuring devices away from the reader.",
                                                    MsgBoxStyle.OkOnly,
                                                    "Obtaining of measurement data is completed.")
                                            End If
                                        End If

                                        ' Tray balloon shown for three seconds with the row count
                                        ' and the device serial number.
                                        With Notify
                                            .BalloonTipIcon = ToolTipIcon.Info
                                            .BalloonTipTitle = "Information"
                                            ' 0 means no rows were written to the file.
                                            If mCSVListCount = 0 Then
                                                .BalloonTipText = "Newly imported data does not exist." & vbNewLine &
                                        "S/N:" & Me.mDeviceMemory.mem_kiki_info.SerialNo
                                            Else
                                                .BalloonTipText = "PocketChemBG data reception process is completed. " & vbNewLine &
                                        mCSVListCount & "  S/N:" & Me.mDeviceMemory.mem_kiki_info.SerialNo
                                            End If

                                            .ShowBalloonTip(3000)
                                        End With

                                    End If

                                    mMsgBoxFlg = False
                                End If
                                ' The future-date flag is cleared on every END_COMMAND reply,
                                ' whether or not a message was shown.
                                mMiraiMsgFlg = False
                                objResp2 = New RecvInventory2
                                objResp2.SetRecvData(strWork)
                                ' While the device still answers, the handler waits 3 seconds and
                                ' polls again in END_COMMAND, so a device left on the reader is
                                ' not read a second time.
                                If objResp2.ResponseFlg = True Then
                                    System.Threading.Thread.Sleep(3000)
                                    '2017/10/24 無限ループの結果となることもあるため終了させる
                                    emSendCommand = EmSEND_COMMAND.END_COMMAND
                                    Inventory()
                                End If

                            ' Keeps polling once per second while the device answers, staying in
                            ' SET_OUTPUT.
                            Case EmSEND_COMMAND.SET_OUTPUT
                                objResp2 = New RecvInventory2
                                objResp2.SetRecvData(strWork)
                                If objResp2.ResponseFlg = True Then
                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.SET_OUTPUT
                                    System.Threading.Thread.Sleep(1000)
                                End If

                        End Select


                    ' Code 7B: the whole reply goes to Authentication1, which builds the next
                    ' command from it.
                    Case "7B"
                        'Inventoryに対しての応答
                        Authentication1(strWork)

                    ' Code 71: polling for a device begins.
                    Case "71"
                        '認証出来ました
                        Inventory()
                        emSendCommand = EmSEND_COMMAND.INVENTORY


                    ' Code 7E: in INVENTORY the device image is reset and polling repeated as
                    ' above; in END_COMMAND polling restarts after a second; in any other step the
                    ' failure is signalled at once and the device is polled as in ERROR_STEP. Any
                    ' other reply code is ignored.
                    Case "7E"
                        'Inventoryがエラー
                        Select Case emSendCommand
                            Case EmSEND_COMMAND.INVENTORY
                                'リセットのため、一度timerを駆動させたほうがよさそう
                                objRet = BeginInvoke(mResetGUIDelegate, Nothing)
                                EndInvoke(objRet)

                                Inventory()
                                emSendCommand = EmSEND_COMMAND.INVENTORY
                                For k = 0 To 9
                                    System.Threading.Thread.Sleep(100)
                                    System.Windows.Forms.Application.DoEvents()
                                    '2019/11/7 ポートが切れた場合は処理中止
                                    If ComPort.IsOpen = False Then
                                        mTimTimeout.Enabled = False
                                        Exit Sub
                                    End If
                                Next k

                            Case EmSEND_COMMAND.END_COMMAND
                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                Me.MyInvoke(mSetTxtLogDelegate, "* PocketChemBG import standby starts again.")
                                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                Inventory()
                                emSendCommand = EmSEND_COMMAND.INVENTORY
                                System.Threading.Thread.Sleep(1000)

                            Case Else
                                If IsBuzzarOnErrDisconnected() Then
                                    SetBuzzarVol()
                                    ComFunc.PlaySound()
                                    System.Threading.Thread.Sleep(200)
                                    ComFunc.PlaySound()

                                    SetDefaultVol()
                                End If

                                If ComPort.IsOpen Then
                                    Me.MyMsgBox("Unable to obtain measurement data." & vbNewLine &
                                    "Measuring devices away from the card reader, please hold to the leader again.",
                                    MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                                Else
                                    Me.MyMsgBox("Card reader is not recognized." & vbNewLine &
                                    "To check if the card reader is connected from the measuring device, please place reader.",
                                     MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                                End If
                                ' Same presence check as ERROR_STEP: the state stays ERROR_STEP
                                ' while the device still answers and returns to INVENTORY once it
                                ' is gone.
                                objResp2 = New RecvInventory2
                                objResp2.SetRecvData(strWork)
                                If objResp2.ResponseFlg = True Then
                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                    System.Threading.Thread.Sleep(1000)
                                Else
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    Me.MyInvoke(mSetTxtLogDelegate, "* PocketChemBG import standby starts again.")
                                    Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    Inventory()
                                    emSendCommand = EmSEND_COMMAND.INVENTORY
                                    System.Threading.Thread.Sleep(1000)
                                End If
                        End Select
                End Select
            End If
        Catch ex As Exception
            '' 2010/10/04 「システムエラーが発生しました エラー詳細:...」 のダイアログ表示
            If IsBuzzarOnErrDisconnected() Then
                ' For any unexpected exception: two beeps, ERROR_STEP, and a system-error message
                ' shown here, which is why mMsgBoxFlg is cleared. No request is sent, so the next
                ' chunk or the watchdog continues the exchange.
                SetBuzzarVol()
                ComFunc.PlaySound()
                System.Threading.Thread.Sleep(200)
                ComFunc.PlaySound()
                SetDefaultVol()
            End If

            emSendCommand = EmSEND_COMMAND.ERROR_STEP
            mMsgBoxFlg = False
            Me.MyMsgBox("System error occurred." & vbNewLine &
            "Error details:" & ex.Message & vbNewLine &
            "Measuring devices away from the reader, please hold to the leader again", MsgBoxStyle.OkOnly, "System error occurred.")

            Me.MyInvoke(mSetTxtLogDelegate, "ComPort_DataReceived error:" & ex.Message)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        Finally
            'ループの終了の記録
            If emSendCommand = EmSEND_COMMAND.START Then
                ' A START state at the end of the handler restarts the exchange: byte count 0,
                ' state INVENTORY, and a single byte 2 written to the port.
                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                Me.MyInvoke(mSetTxtLogDelegate, "* ReSTART")
                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                emSendMode = EmSEND_MODE.SEND_STX
                emSendCommand = EmSEND_COMMAND.INVENTORY
                mReceiveDataIndex = 0
                SerialSend(CByte(2))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether mReceiveData up to mReceiveDataIndex holds a complete frame ending in
    ''' &amp;H10 &amp;H3. It counts 2 to 4 trailer bytes, depending on where further &amp;H10 bytes
    ''' sit, reads the declared length from bytes 2 (low) and 3 (high), and counts each &amp;H10
    ''' &amp;H10 pair after byte 4 once. Index 12 with no extra &amp;H10 at the end gives 12 − (6 +
    ''' 2) = 4, which matches a declared length of 3 plus one pair.
    ''' </summary>
    Private Function isDataTextCheck() As Boolean
        Try

            Dim strHEADER As Integer
            Dim shtDataLen As Integer
            Dim shtBuffer As Integer
            Dim shtDoubleNum As Integer
            Dim i As Integer

            ' Fewer than 4 bytes are rejected at once. With only 4 bytes and &H10 at position 1,
            ' the check reaches index −1, which throws, and the Catch returns False.
            If mReceiveDataIndex < 4 Then Return False

            If mReceiveData(mReceiveDataIndex - 2) = &H10 AndAlso mReceiveData(mReceiveDataIndex - 1) = &H3 Then
                If mReceiveData(mReceiveDataIndex - 3) = &H10 Then
                    If mReceiveData(mReceiveDataIndex - 5) = &H10 Then
                        shtBuffer = 4
                    Else
                        shtBuffer = 3
                    End If
                Else
                    ' Bytes 2 and 3 equal to 5 and 1 give a declared length of 1 × 256 + 5 = 261.
                    If mReceiveData(mReceiveDataIndex - 4) = &H10 Then
                        shtBuffer = 3
                    Else
                        shtBuffer = 2
                    End If
                End If

                'データ長を取得
                shtDataLen = CInt(mReceiveData(3)) * 256 + CInt(mReceiveData(2))
                'データ数を算出
                shtDoubleNum = mReceiveDataIndex - (6 + shtBuffer)
                'DLE2つのものをカウントする
                strHEADER = 0
                ' Setting i = i + 1 inside the For skips the second byte of a pair, so &H10 &H10
                ' &H10 counts as one pair.
                For i = 0 To shtDoubleNum - 2
                    If mReceiveData(i + 4) = &H10 AndAlso mReceiveData(i + 5) = &H10 Then
                        strHEADER = strHEADER + 1
                        i = i + 1
                    End If
                Next
                If shtDoubleNum = shtDataLen + strHEADER Then
                    Return True
                End If
                Return False

            Else
                Return False
            End If

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "isDataTextCheck error:" & ex.Message)  'General Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Logs a connect-error status with a text for statuses 1, 2 and 3; any other value gets only
    ''' the header and footer lines.
    ''' </summary>
    Private Sub AddErroLog_ConnectErrType(ErrStatus As Byte)
        Try
            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
            Me.MyInvoke(mSetTxtLogDelegate, "* Card-reader write communication error")

            Select Case ErrStatus
                Case 1
                    Me.MyInvoke(mSetTxtLogDelegate, "* STATUS:" & ErrStatus & "(Card is not detected.)")

                Case 2
                    Me.MyInvoke(mSetTxtLogDelegate, "* STATUS:" & ErrStatus & "(CRC error)")

                Case 3
                    Me.MyInvoke(mSetTxtLogDelegate, "* STATUS:" & ErrStatus & "(Collision")

            End Select
            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "AddErroLog_ConnectErrType error:" & ex.Message)  'General Exception

        End Try
    End Sub

    ''' <summary>
    ''' Logs a sent frame as a timestamp with milliseconds followed by each byte as two hex digits.
    ''' Hex gives "A" for 10, so PadLeft turns it into "0A".
    ''' </summary>
    Private Sub AddSendLog(senddt As Byte())
        Try

            Dim strWork As System.Text.StringBuilder
            Dim i As Integer
            strWork = New System.Text.StringBuilder

            strWork.Append(Format(DateTime.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            strWork.Append(" [send]")
            For i = 0 To senddt.Length - 1
                strWork.Append(" " & Hex(senddt(i)).PadLeft(2, "0"c))
            Next
            Me.MyInvoke(mSetTxtLogDelegate, strWork.ToString)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "AddSendLog error:" & ex.Message)  'General Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Same format as AddSendLog, tagged [recv]. ComPort_DataReceived calls it with the six-byte
    ''' prefix already added when one was inserted.
    ''' </summary>
    Private Sub AddRecvLog(recvdt As Byte())
        Try

            Dim strWork As System.Text.StringBuilder
            Dim i As Integer
            strWork = New System.Text.StringBuilder

            strWork.Append(Format(DateTime.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            strWork.Append(" [recv]")
            For i = 0 To recvdt.Length - 1
                strWork.Append(" " & Hex(recvdt(i)).PadLeft(2, "0"c))
            Next
            Me.MyInvoke(mSetTxtLogDelegate, strWork.ToString)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "AddRecvLog error:" & ex.Message)  'General Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Every command to the reader goes through here: write, log, then a 40 ms pause. A failed
    ''' write is only logged, so the caller still sets its next state, and the watchdog later
    ''' recovers the exchange.
    ''' </summary>
    Private Sub SerialSend(senddt As Byte())
        Try

            ComPort.Write(senddt, 0, senddt.Length)
            AddSendLog(senddt)

            System.Threading.Thread.Sleep(40)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "SerialSend error:" & ex.Message)  'General Exception

        End Try

    End Sub

    ''' <summary>
    ''' Wraps one byte in a one-element array for the array overload.
    ''' </summary>
    Private Sub SerialSend(senddt As Byte)
        Try
            Dim bytSend As Byte()
            ReDim bytSend(0)
            bytSend(0) = senddt
            SerialSend(bytSend)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "SerialSend error:" & ex.Message)  'General Exception
        End Try


    End Sub

    ''' <summary>
    ''' Sends the polling command. Its 4D reply is read in the INVENTORY, ERROR_STEP, END_COMMAND or
    ''' SET_OUTPUT step, depending on the state the caller sets.
    ''' </summary>
    Private Sub Inventory()
        Try

            Dim objComm As CommandInventory2
            objComm = New CommandInventory2
            SerialSend(objComm.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "Inventory error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' First command of an exchange, sent by SerialStart.
    ''' </summary>
    Private Sub Attention()
        Try
            Dim objAttention As CommandAttention
            objAttention = New CommandAttention
            SerialSend(objAttention.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "Attention error:" & ex.Message)  'General Exception

        End Try
    End Sub

    ''' <summary>
    ''' The received 7B reply is handed to CommandAuthentication1.SendByteDt, which builds the
    ''' answer from it.
    ''' </summary>
    Private Sub Authentication1(bytRead As Object)
        Try

            Dim objAuth As CommandAuthentication1
            Dim bytSend As Byte()
            objAuth = New CommandAuthentication1
            bytSend = objAuth.SendByteDt(bytRead)
            SerialSend(bytSend)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "Authentication1 error:" & ex.Message)  'General Exception


        End Try
    End Sub
    ''' <summary>
    ''' Sent once a device is found; it is answered in the PRESENT_PASSWORD step.
    ''' </summary>
    Private Sub PresentPassword()
        Try

            Dim objPresentPassword As CommandPresentPassword2
            objPresentPassword = New CommandPresentPassword2
            SerialSend(objPresentPassword.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "PresentPassword error:" & ex.Message)  'General Exception
        End Try

    End Sub

    ''' <summary>
    ''' Requests 80 bytes from byte 0, the header that the HEADER_READ step stores and checks.
    ''' </summary>
    Private Sub HeaderRead()
        Try

            Dim objReadMulti As CommandReadMultipleBlock2
            objReadMulti = New CommandReadMultipleBlock2
            objReadMulti.ByteIndex = 0
            objReadMulti.ByteSuu = 80
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "HeaderRead error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Requests 32 blocks starting at NowMemoryMapIndex × 32, so map index 2 asks for blocks 64–95.
    ''' NowMemoryMapIndex must already point at a flagged block.
    ''' </summary>
    Private Sub GetNewData()
        Try

            Dim objReadMulti As CommandReadMultipleBlock2
            objReadMulti = New CommandReadMultipleBlock2
            objReadMulti.BlockNo = mDeviceMemory.NowMemoryMapIndex * 32
            objReadMulti.BlockSuu = 32
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "GetNewData error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the same request as GetNewData; the state set by the caller decides how the answer is
    ''' read.
    ''' </summary>
    Private Sub GetMeasData()
        Try
            Dim objReadMulti As CommandReadMultipleBlock2
            objReadMulti = New CommandReadMultipleBlock2
            objReadMulti.BlockNo = mDeviceMemory.NowMemoryMapIndex * 32
            objReadMulti.BlockSuu = 32
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "GetMeasData error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' Requests the single block 4, the same block that UpdateRFControlHostSide writes; the
    ''' MEAS_DATA_CALC step reads its byte 0.
    ''' </summary>
    Private Sub GetMeasCalc()
        Try

            Dim shtBlockNo As Integer = 4
            Dim objReadMulti As CommandReadMultipleBlock2
            objReadMulti = New CommandReadMultipleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.BlockSuu = 1
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "GetMeasCalc error:" & ex.Message)  'General Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes block 1970 as 4 bytes: the two bytes that ComFunc.LowerValue and ComFunc.UpperValue
    ''' return for the time-set value, then year and month. UpdateTime01 builds the identical write.
    ''' </summary>
    Private Sub UpdateMemMotionControlTimeSetInfo(TimeSetInfoValue As MemMotionControl.TIME_SET_INFO, Year As Byte, Month As Byte)

        Try
            '装置の時間設定情報と年月を書き込む
            Dim shtBlockNo As Integer = 1970
            Dim byteWrite(3) As Byte
            byteWrite(0) = ComFunc.LowerValue(TimeSetInfoValue)
            byteWrite(1) = ComFunc.UpperValue(TimeSetInfoValue)
            byteWrite(2) = Year
            byteWrite(3) = Month

            Dim objReadMulti As CommandWriteSingleBlock2
            objReadMulti = New CommandWriteSingleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.WriteData = byteWrite
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "UpdateMemMotionControlTimeSetInfo error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same bytes and block as UpdateMemMotionControlTimeSetInfo; the two names mark different
    ''' steps of the clock-setting chain.
    ''' </summary>
    Private Sub UpdateTime01(TimeSetInfoValue As MemMotionControl.TIME_SET_INFO, Year As Byte, Month As Byte)

        Try
            '装置の時間設定情報と年月を書き込む
            Dim shtBlockNo As Integer = 1970
            Dim byteWrite(3) As Byte
            byteWrite(0) = ComFunc.LowerValue(TimeSetInfoValue)
            byteWrite(1) = ComFunc.UpperValue(TimeSetInfoValue)
            byteWrite(2) = Year
            byteWrite(3) = Month

            Dim objReadMulti As CommandWriteSingleBlock2
            objReadMulti = New CommandWriteSingleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.WriteData = byteWrite
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "UpdateTime01 error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes block 1971, the block after the one UpdateTime01 writes, as day, hour, minute and
    ''' second.
    ''' </summary>
    Private Sub UpdateTime02(Day As Byte, Hour As Byte, Min As Byte, Second As Byte)

        Try
            Dim shtBlockNo As Integer = 1971
            Dim byteWrite(3) As Byte
            byteWrite(0) = Day
            byteWrite(1) = Hour
            byteWrite(2) = Min
            byteWrite(3) = Second

            Dim objReadMulti As CommandWriteSingleBlock2
            objReadMulti = New CommandWriteSingleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.WriteData = byteWrite
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "UpdateTime02 error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes block 4 with the host-side value in byte 0 and zeros after it. CByte throws for a
    ''' value over 255, which is logged like a send error.
    ''' </summary>
    Private Sub UpdateRFControlHostSide(HostSideValue As MemRFControl.HOST_SIDE)

        Try
            Dim shtBlockNo As Integer = 4
            Dim byteWrite(3) As Byte
            byteWrite(0) = CByte(HostSideValue)
            byteWrite(1) = 0
            byteWrite(2) = 0
            byteWrite(3) = 0

            Dim objReadMulti As CommandWriteSingleBlock2
            objReadMulti = New CommandWriteSingleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.WriteData = byteWrite
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "UpdateRFControlHostSide error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through mResetGUIDelegate. It creates a new DeviceMemory with reset
    ''' receive data and empties the status and count labels. Callers wait for it with Invoke or
    ''' EndInvoke, so no reply is parsed against the old image.
    ''' </summary>
    Private Sub ResetGUI()
        Try

            'クラス
            mDeviceMemory = New DeviceMemory
            '読み込みデータの初期化
            mDeviceMemory.ResetRecvData()
            lblStatus.Text = ""

            'データ件数
            lblDataKensuu.Text = ""
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "ResetGUI error:" & ex.Message)  'General Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the last imported measurement sequence for a device serial number, from the store
    ''' that matches the configured mode; -1 means none is known or the lookup failed.
    ''' </summary>
    Private Function GetDBReadIndex(SerialNO As String) As Integer
        If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
            Return GetDBReadIndexSVMode(SerialNO)
        Else
            Return GetDBReadIndexNorvozoMode(SerialNO)
        End If
    End Function

    ''' <summary>
    ''' Looks up the serial number in PGRFIDDIFFMAS and returns LASTMEASSEQ. No row, a DBNull, an
    ''' empty value or any exception, including a non-numeric value failing Integer.Parse, gives -1,
    ''' and the Finally disconnects even after an early Return.
    ''' </summary>
    Private Function GetDBReadIndexNorvozoMode(SerialNO As String) As Integer

        Dim sval As Integer = 0
        Dim sSql As String = ""
        Dim ds As DataTable = Nothing
        Dim db As Norvozo.DBCommon = Nothing
        Try
            '2018/07/23
            db = New Norvozo.DBCommon
            db.Connect()
            ' Single quotes are doubled inside the literal, so a serial number O'1 is sent as
            ' 'O''1'.
            sSql = "SELECT * FROM PGRFIDDIFFMAS WHERE SERIALNO ='" & Replace(SerialNO, "'", "''") & "'"
            ds = db.GetDataTable(sSql)

            If ds.Rows.Count = 0 Then
                Return -1
            End If

            If IsDBNull(ds.Rows(0)("LASTMEASSEQ")) Then
                Return -1
            End If

            Dim luseq As String = CStr(ds.Rows(0)("LASTMEASSEQ"))
            If luseq <> "" Then
                Return Integer.Parse(luseq)
            End If
            Return -1


        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)


            Return -1
        Finally
            If IsNothing(db) = False Then
                db.Disconnect()
                db = Nothing
            End If

        End Try

    End Function


    ''' <summary>
    ''' データベースから読み込み中(済)の測定データインデクスを取り出す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDBReadIndexSVMode(SerialNO As String) As Integer

        ' Same rules as GetDBReadIndexNorvozoMode, reading LAST_MEAS_SEQ from INF_POCT_DEVICE.
        Dim sval As Integer = 0
        Dim sSql As String = ""
        Dim ds As DataTable = Nothing
        Dim db As Common.DBCommon = Nothing
        Try
            '2018/07/23
            db = New Common.DBCommon
            db.Connect()
            sSql = "SELECT * FROM INF_POCT_DEVICE WHERE SERIAL_NO ='" & Replace(SerialNO, "'", "''") & "'"
            ds = db.GetDataTable(sSql)

            If ds.Rows.Count = 0 Then
                Return -1
            End If

            If IsDBNull(ds.Rows(0)("LAST_MEAS_SEQ")) Then
                Return -1
            End If

            Dim luseq As String = CStr(ds.Rows(0)("LAST_MEAS_SEQ"))
            If luseq <> "" Then
                Return Integer.Parse(luseq)
            End If
            Return -1


        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Return -1
        Finally

            If IsNothing(db) = False Then
                db.Disconnect()
                db = Nothing
            End If

        End Try

    End Function


    ''' <summary>
    ''' Updates the time-set value in the in-memory motion-control copy first, because CalcCheckSum
    ''' must include the new value; the checksum's low and high bytes then go to block 1995. The
    ''' value itself reaches the device only in a later step, after this write is acknowledged.
    ''' </summary>
    Private Sub UpdateCheckSumGmnHyojiShiji()
        Try
            '1.測定動作状況から、対象のテーブルアドレスの設定値を更新
            mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI)

            Dim i As Integer
            i = mDeviceMemory.mem_motion_control.CalcCheckSum
            Dim shtBlockNo As Integer

            '２.EEPROM制御の設定値のチェックサムの値を更新
            Dim byteWrite(3) As Byte
            shtBlockNo = 1995
            byteWrite(0) = ComFunc.LowerValue(i)
            byteWrite(1) = ComFunc.UpperValue(i)
            byteWrite(2) = 0
            byteWrite(3) = 0

            Dim objReadMulti As CommandWriteSingleBlock2
            objReadMulti = New CommandWriteSingleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.WriteData = byteWrite
            SerialSend(objReadMulti.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "UpdateCheckSumGmnHyojiShiji error:" & ex.Message)  'General Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same as UpdateCheckSumGmnHyojiShiji, but for START_SHIJI; it is used by the chain that
    ''' begins from TimeSetInfo 2.
    ''' </summary>
    Private Sub UpdateCheckSumStartShiji()
        Try
            mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI)

            Dim i As Integer
            i = mDeviceMemory.mem_motion_control.CalcCheckSum
            Dim shtBlockNo As Integer

            Dim byteWrite(3) As Byte
            shtBlockNo = 1995
            byteWrite(0) = ComFunc.LowerValue(i)
            byteWrite(1) = ComFunc.UpperValue(i)
            byteWrite(2) = 0
            byteWrite(3) = 0

            Dim objReadMulti As CommandWriteSingleBlock2
            objReadMulti = New CommandWriteSingleBlock2
            objReadMulti.BlockNo = shtBlockNo
            objReadMulti.WriteData = byteWrite
            SerialSend(objReadMulti.SendByteDt)

        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Me.MyInvoke(mSetTxtLogDelegate, "UpdateCheckSumStartShiji error:" & ex.Message)  'General Exception
        End Try
    End Sub


    ''' <summary>
    ''' 測定中にタイムアウトした時の処理
    ''' ステータスはリセットされリトライとなる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub mTimTimeout_Timer(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        ' Watchdog handler on a thread-pool thread, reached after 10 seconds without a received
        ' chunk. It beeps, logs, shows the message that matches the port state, switches itself
        ' off, and restarts polling in the INVENTORY state with the byte count reset.
        Try
            'タイムオーバーの音を鳴らす
            If IsBuzzarOnErrDisconnected() Then
                SetBuzzarVol()
                ComFunc.PlaySound()
                System.Threading.Thread.Sleep(200)
                ComFunc.PlaySound()

                SetDefaultVol()
            End If


            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
            Me.MyInvoke(mSetTxtLogDelegate, "* Timeout                         *")
            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

            '2019/06/13 fix
            If ComPort.IsOpen Then
                Me.MyMsgBox("Unable to obtain measurement data." & vbNewLine &
         "Measuring devices away from the card reader, please hold to the leader again.",
         MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
            Else
                Me.MyMsgBox("Card reader is not recognized." & vbNewLine &
                "To check if the card reader is connected from the measuring device, please place reader.",
                 MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
            End If

            ' With AutoReset on, switching the timer off here stops repeated timeouts until the
            ' next received chunk turns it back on.
            mTimTimeout.Enabled = False

            'タイムアウトした処理の終わりの処理
            'Inventoryに戻す
            emSendCommand = EmSEND_COMMAND.INVENTORY
            mReceiveDataIndex = 0
            ' The Inventory reply then arrives in the INVENTORY step, as after a fresh start.
            Inventory()

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub
    ''' <summary>
    ''' Must be paired with SetDefaultVol. This saves the current system volume and mute state into
    ''' def_volume and def_mute and sets the configured volume, which SetDefaultVol restores after
    ''' the sound. A non-numeric setting leaves the volume as it is and saves it for SetDefaultVol.
    ''' </summary>
    Private Sub SetBuzzarVol()
        Try

            Dim volume As Integer = 0

            Dim bsVol As String = PgRfidexeXML.GetValueBySettingConfig(
                "RfidSetting", "BuzzarVol")
            If Not IsNumeric(bsVol) Then
                Using MYCAEV As New MMDeviceApi.CAEndpointVolume
                    def_mute = MYCAEV.Mute
                    def_volume = MYCAEV.MasterVolume
                End Using
                Return
            End If

            ' Values outside 0–100 are clamped, so 150 becomes 100 and −5 becomes 0.
            volume = Integer.Parse(bsVol)
            '0～100の範囲外は制御

            If volume < 0 Then
                volume = 0
            End If
            If volume > 100 Then
                volume = 100
            End If


            Using MYCAEV As New MMDeviceApi.CAEndpointVolume

                def_mute = MYCAEV.Mute  '現在のミュート状態を保存
                def_volume = MYCAEV.MasterVolume    '現在の音量を取得して保存
                ' MasterVolume takes a fraction, so a setting of 40 becomes 0.4.
                MYCAEV.MasterVolume = volume / 100.0F   '音量を変更する
                MYCAEV.Mute = False '//ミュートを解除'



                '2017/11/09
                System.Threading.Thread.Sleep(200)
            End Using
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub

    ''' <summary>
    ''' Waits 500 ms and then restores what SetBuzzarVol saved. The restore also runs after
    ''' SetBuzzarVol took its non-numeric branch, which saved the values without changing them.
    ''' </summary>
    Private Sub SetDefaultVol()
        Try
            '2017/11/09
            System.Threading.Thread.Sleep(500)

            Using MYCAEV As New MMDeviceApi.CAEndpointVolume
                MYCAEV.MasterVolume = def_volume  '元に戻す
                MYCAEV.Mute = def_mute
            End Using

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub

#Region "PG設定／変更処理"
    ''' <summary>
    ''' Opens the settings form modally on the UI thread; errors are ignored.
    ''' </summary>
    Private Sub menuSetting_Click(sender As Object, e As EventArgs) Handles menuSetting.Click
        Try


            My.Forms.frmGLSetting.ShowDialog()


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Any non-zero setting value switches the sound on; ComFunc is asked on every call.
    ''' </summary>
    Private Function IsBuzzarOnConnected() As Boolean
        If ComFunc.getIniBuzzarOnConnected <> 0 Then
            Return True
        End If
        Return False
    End Function

    Private Function IsBuzzarOnDisconnected() As Boolean
        If ComFunc.getIniBuzzarOnDisconnected <> 0 Then
            Return True
        End If
        Return False

    End Function
    Private Function IsBuzzarOnErrDisconnected() As Boolean
        If ComFunc.getIniBuzzarOnErrDisconnected <> 0 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Decides whether SetTxtLog also writes each line to the file log.
    ''' </summary>
    Private Function IsConnLogMode() As Boolean
        If ComFunc.getIniConnLogMode <> 0 Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "ヘルプ処理"


    ''' <summary>
    ''' Shows the assembly version in a message box titled with the form caption.
    ''' </summary>
    Private Sub menuHelpVersion_Click(sender As Object, e As EventArgs) Handles menuHelpVersion.Click
        Try
            Dim strTitle As String
            Dim strMessage As String
            strTitle = Me.Text
            strMessage = "Version:" & My.Application.Info.Version.ToString

            MsgBox(strMessage, MsgBoxStyle.Information, strTitle)
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Posts the delegate to the UI thread with BeginInvoke and returns without waiting, even when
    ''' called on the UI thread, so log lines and messages appear after the caller moves on but in
    ''' the order they were posted. The args array becomes the delegate's parameters.
    ''' </summary>
    Public Sub MyInvoke(ByVal method As [Delegate], ByVal ParamArray args() As Object)
        Me.BeginInvoke(method, args)
    End Sub
End Class
