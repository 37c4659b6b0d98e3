' Runs a tray-resident Windows Forms tool that polls WMI for a reader's COM port, talks to it over
' a DLE-framed serial link, and pulls measurement records from a device held to the reader into
' data files. Once a timer tick has opened the port, ComPort_DataReceived drives everything.
' emSendMode tracks the handshake (STX, command plus DLE ETX, DLE acknowledgements), and
' emSendCommand names the command whose reply is awaited, so each parsed reply picks the next
' command before STX starts the next round. Replies fill mDeviceMemory chunk by chunk, guided by
' its ReadMemoryMapFlg, before files are written and the device clock may be rewritten. A
' System.Timers watchdog restarts the cycle when replies stop, and log, status and message output
' reach the UI thread through delegates posted by MyInvoke. When a port argument is given, a TCP,
' clsSocket or UDP link waits for UNLOAD, which shuts the program down through EndProcess.
Imports System.IO.Ports
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Collections.Generic
Imports System.Text
Imports System.Timers
Imports GarroVan.MMDeviceApi
Imports GarroVan.SV
Imports GarroVan.Norvozo

Public Class frmMainGL
    ''' <summary>
    ''' Used below as the Interval of mTimTimeout; System.Timers.Timer intervals are in
    ''' milliseconds, so 10000 gives a 10-second limit on silence between received serial chunks.
    ''' </summary>
    Private Const TIMEOUT_SEC As Integer = 10000

    ''' <summary>
    ''' Phase of the serial handshake, tested at the top of ComPort_DataReceived. SEND_STX: STX
    ''' sent, waiting for the reader's DLE before writing a command. SEND_DLEETX: command and DLE
    ''' ETX sent, waiting for the reader to acknowledge and start its reply. RECV_DLE01: collecting
    ''' the reply frame until it ends in DLE ETX. Only the distinct values are compared.
    ''' </summary>
    Private Enum EmSEND_MODE
        START = 0
        SEND_STX = 10
        SEND_DLEETX = 20
        RECV_DLE01 = 100
        RECV_DLE02 = 101
    End Enum

    ''' <summary>
    ''' Names the reader command written after the next DLE and whose reply is then parsed in
    ''' RECV_DLE01; each reply handler assigns the next value, so the sequence of values is the
    ''' whole import procedure. ERROR_STEP and END_COMMAND resend the inventory command, so a device
    ''' left on the reader keeps the run parked in them.
    ''' </summary>
    Private Enum EmSEND_COMMAND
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
        ERROR_STEP = 90
        END_COMMAND = 99
    End Enum

    ''' <summary>
    ''' Per-connection receive state passed as the async state of Socket.BeginReceive: ReceiveBuffer
    ''' takes each chunk (1024 bytes, New Byte(1023)) and ReceivedData gathers chunks until the
    ''' socket has nothing more available.
    ''' </summary>
    Private Class AsyncStateObject
        Public Socket As System.Net.Sockets.Socket
        Public ReceiveBuffer As Byte()
        Public ReceivedData As System.IO.MemoryStream
        Public Sub New(ByVal soc As System.Net.Sockets.Socket)
            Me.Socket = soc
            ReceiveBuffer = New Byte(1023) {}
            ReceivedData = New System.IO.MemoryStream()
        End Sub
    End Class

    ''' <summary>
    ''' The four delegates below let serial, socket and timer threads run UI work through MyInvoke,
    ''' which posts them to the form's thread.
    ''' </summary>
    Public Delegate Sub FrmMessageShowDelegate(ByVal Mess As String)
    Public Delegate Sub ResetGUIDelegate()
    Public Delegate Sub SetTxtLogDelegate(ByVal Value As String)
    Public Delegate Sub UpdateChkStatusDelegate(ByVal UpdateKoumoku As ComFunc.STATUS_KOUMOKU, ByVal value As Object)

    ''' <summary>
    ''' Set only by EndProcess. Lets FormClosing complete instead of hiding the window, and makes
    ''' ComPort_DataReceived drop any bytes that still arrive during shutdown.
    ''' </summary>
    Private isEndByContextMenu As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so ClientClassUDP_CommandReceivedEvent receives its
    ''' CommandReceivedEvent; it is created only in NORVOZO52UPPER mode.
    ''' </summary>
    Private WithEvents ClientClassUDP As ClsUDP
    ''' <summary>
    ''' Holds everything read from the device in the current run. ResetGUI replaces it with a new
    ''' instance at start-up and after each failed inventory, so no data carries over from one
    ''' device to the next.
    ''' </summary>
    Private mDeviceMemory As DeviceMemory
    Private ClientClass As clsSocket
    ''' <summary>
    ''' Watchdog for stalled exchanges: created disabled in InitForm, restarted by every serial
    ''' receive, stopped by MyMsgBox and while files are written, and handled by mTimTimeout_Timer.
    ''' </summary>
    Private mTimTimeout As System.Timers.Timer

    Public mSetTxtLogDelegate As SetTxtLogDelegate
    Public mFrmMessageShowDelegate As FrmMessageShowDelegate
    Public mResetGUIDelegate As ResetGUIDelegate
    Public mUpdateChkStatusDelegate As UpdateChkStatusDelegate

    ''' <summary>
    ''' TCP socket used only in SVMODE; ReceiveDataCallback closes it and sets it back to Nothing
    ''' when the connection fails, and EndProcess disconnects it.
    ''' </summary>
    Private client As System.Net.Sockets.Socket = Nothing
    Private Cmds() As String = Nothing
    ''' <summary>
    ''' First command-line argument after the executable, kept as text. Empty means interactive use:
    ''' the window shows normally and no host link is opened. Non-empty means hidden, tray-only
    ''' running and a link on that port number.
    ''' </summary>
    Private _serverPort As String = ""

    Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    'Com関連
    Private mComPortNo As Integer
    ''' <summary>
    ''' Port number seen on the previous tick of timCheckPort. It starts at 0, so the first tick
    ''' always counts as a change: a found port is opened and a missing one (-1) is shown as
    ''' disconnected.
    ''' </summary>
    Private mPrevComPortNo As Integer
    Const TOOL_COM_PORT_TEXT_CONNECT As String = "Reader: Connecting"
    Const TOOL_COM_PORT_TEXT_DISCONNECT As String = "Reader: Disconnecting"

    ''' <summary>
    ''' Gathers the bytes of one exchange across DataReceived events; mReceiveDataIndex is the count
    ''' of valid bytes. It holds 1001 bytes (0 to 1000), and every phase resets the count to 0
    ''' before the reader's next answer is expected.
    ''' </summary>
    Private mReceiveData(1000) As Byte
    Private mReceiveDataIndex As Integer

    ''' <summary>
    ''' emSendMode and emSendCommand together are the state of the serial exchange; they are written
    ''' by the DataReceived handler, by mTimTimeout_Timer and by SerialStart.
    ''' </summary>
    Private emSendMode As EmSEND_MODE
    ''' <summary>
    ''' Number of records chosen for reading in the GET_NEW_DATA step; outside SVMODE, END_COMMAND
    ''' uses 0 to pick the no-data message.
    ''' </summary>
    Private mMeasDataCount As Integer
    ''' <summary>
    ''' Makes ERROR_STEP and END_COMMAND sound the buzzer and show their message once; those steps
    ''' clear it after showing, so the repeated inventories while the device stays on the reader
    ''' stay silent.
    ''' </summary>
    Private mMsgBoxFlg As Boolean
    ''' <summary>
    ''' Lines written to the measurement file in the last run, shown in the tray balloon at
    ''' END_COMMAND.
    ''' </summary>
    Private mCSVListCount As Integer
    ''' <summary>
    ''' Retries already made in GET_MEAS_DATA after a connect error with status 1; at 3 the run goes
    ''' to ERROR_STEP.
    ''' </summary>
    Private mResponseFlgLoopCount As Integer
    ''' <summary>
    ''' Most recently opened message window, or Nothing once a message window has closed; a
    ''' successful inventory asks it to start its close countdown.
    ''' </summary>
    Private frmMess As frmMessage
    ''' <summary>
    ''' Set by the clock check when the newest record is later than the allowed limit and the mode
    ''' is Notification; END_COMMAND then shows the future-date message and clears it.
    ''' </summary>
    Private mMiraiMsgFlg As Boolean
    Private emSendCommand As EmSEND_COMMAND

    ''' <summary>
    ''' Volume and mute state saved by SetBuzzarVol and put back by SetDefaultVol around each buzzer
    ''' sound.
    ''' </summary>
    Private def_mute As Boolean
    Private def_volume As Single

    ''' <summary>
    ''' Called from Load. Decides visible or tray-only running from the command line, creates the UI
    ''' delegates before anything can call MyInvoke, resets the device memory, opens the host link
    ''' and then starts port polling and the watchdog. Any exception is caught here, so a failure
    ''' part-way leaves the later steps undone.
    ''' </summary>
    Private Sub InitForm()

        Try
            Cmds = Environment.GetCommandLineArgs

            ' Cmds(0) is the executable path, so the port argument is Cmds(1); further arguments
            ' are not read.
            If Cmds.Length > 1 Then _serverPort = Cmds(1)

            If _serverPort.Length = 0 Then
                Me.WindowState = FormWindowState.Normal
            Else
                ' Minimized and without a taskbar button; frmMainGL_Shown then hides the window so
                ' only the tray icon remains.
                Me.WindowState = FormWindowState.Minimized
                Me.ShowInTaskbar = False
            End If

            ' The delegates must exist before the Invoke below and before timCheckPort can start
            ' serial traffic, since every cross-thread UI update goes through them.
            mSetTxtLogDelegate = New SetTxtLogDelegate(AddressOf SetTxtLog)
            mFrmMessageShowDelegate = New FrmMessageShowDelegate(AddressOf FrmMessageShow)
            mResetGUIDelegate = New ResetGUIDelegate(AddressOf ResetGUI)
            mUpdateChkStatusDelegate = New UpdateChkStatusDelegate(AddressOf UpdateChkStatus)
            ' Invoke waits until ResetGUI has created mDeviceMemory, before the rest of
            ' start-up runs (on the UI thread it runs at once; EndInvoke there waits forever under Mono).
            Me.Invoke(mResetGUIDelegate) 'GUI Reset
            ' InitSocket returns at once when _serverPort is empty.
            InitSocket()
            '設定ファイルのバージョン確認
            IsConfigVersionUp()

            '通信ポートチェックタイマー起動
            timCheckPort.Enabled = True

            ' With AutoReset True the handler would fire every 10 s while enabled;
            ' mTimTimeout_Timer disables the timer itself, and the next received byte arms it
            ' again.
            mTimTimeout = New Timers.Timer
            mTimTimeout.Interval = TIMEOUT_SEC
            mTimTimeout.AutoReset = True
            mTimTimeout.Enabled = False
            AddHandler mTimTimeout.Elapsed, New ElapsedEventHandler(AddressOf mTimTimeout_Timer)

            frmMess = Nothing

        Catch ex As Exception
            '失敗時
        End Try


    End Sub

    ''' <summary>
    ''' Runs on the UI thread, reached through mUpdateChkStatusDelegate. value is an Object read by
    ''' late binding: a Boolean for the status-text cases, where False leaves the label as it is, a
    ''' count for DATA_COUNT, and a 1-based chunk number for PRG_DATA_READ. The cases with empty
    ''' bodies receive updates but change nothing on screen.
    ''' </summary>
    Private Sub UpdateChkStatus(ByVal UpdateKoumoku As ComFunc.STATUS_KOUMOKU, ByVal value As Object)

        Try

            Select Case UpdateKoumoku
                Case ComFunc.STATUS_KOUMOKU.PASSWORD_AUTH
                    If value Then
                        SetStatus("Password authorization")
                    End If
                Case ComFunc.STATUS_KOUMOKU.HEADER_READ
                    If value Then
                        SetStatus("Import header data.")
                    End If
                Case ComFunc.STATUS_KOUMOKU.DATA_COUNT
                    ' lblDataKensuu shows GluLastKaisu, the record count chosen in GET_NEW_DATA
                    ' (at most 100).
                    lblDataKensuu.Text = value
                Case ComFunc.STATUS_KOUMOKU.NEW_DATA_INDEX
                Case ComFunc.STATUS_KOUMOKU.CHK_DATA_READ
                    If value Then
                        SetStatus("Importing data")
                    End If
                Case ComFunc.STATUS_KOUMOKU.PRG_DATA_READ
                    ' prgStep receives NowMemoryMapIndex + 1 of the chunk about to be read.
                    prgStep.Value = value
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_LOW

                Case ComFunc.STATUS_KOUMOKU.MAKE_FILE
                    If value Then
                        SetStatus("Create file.")
                    End If
                Case ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU
                    If value Then
                        SetStatus("Check time.")
                    End If
                Case ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY
                Case ComFunc.STATUS_KOUMOKU.CHECK_SUM01
                Case ComFunc.STATUS_KOUMOKU.TIME_SET_INFO01
                Case ComFunc.STATUS_KOUMOKU.RF_EEPROM
                Case ComFunc.STATUS_KOUMOKU.CHECK_SUM02
                Case ComFunc.STATUS_KOUMOKU.TIME_SET02
            End Select
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    '====================================================
    ' 機能　：　設定ファイルのバージョン確認
    ' @引数１　：　無し
    ' 戻り値　：　True  =  成功、False  =  失敗
    Private Function IsConfigVersionUp() As Boolean

        Try

            ' ConfigVersionUp.VersionUp does the work; any exception is written to both the SV and
            ' Norvozo error logs and turned into False.
            Dim classptr As New ConfigVersionUp
            classptr.VersionUp()

            Return True

            '失敗時
        Catch ex As Exception
            GarroVan.SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

            Return False

        End Try

    End Function

    '====================================================
    ' 機能　：　ステータス表示
    ' @引数１　：　Value = 表示文字列
    ' 戻り値　：　無し
    Private Sub SetStatus(ByVal Value As String)
        ' UI Thread で呼ばれない可能性がある
        lblStatus.Text = Value
    End Sub

    '====================================================
    ' 機能　：　ログ表示
    ' @引数１　：　Value = 表示文字列
    ' 戻り値　：　無し
    Private Sub SetTxtLog(ByVal Value As String)

        ' Called as mSetTxtLogDelegate through MyInvoke, so it runs on the UI thread. The
        ' on-screen text is trimmed, while the file log, when enabled in settings, gets every
        ' line.
        Try
            ' UI Thread で呼ばれない可能性がある
            If txtLogDisp.Visible Then
                txtLogDisp.AppendText(Value & ControlChars.NewLine)
                ' Once the box passes 8000 characters the first 5000 are dropped, keeping the
                ' newest part: at 8010 characters, 3010 remain. The cut can fall in the middle of
                ' a line.
                If txtLogDisp.Text.Length > 8000 Then
                    txtLogDisp.Text = txtLogDisp.Text.Substring(5000)
                End If

            End If
            '設定ファイルから取得

            If IsConnLogMode() Then
                ' Each line goes to the file whether or not the text box is visible; IsConnLogMode
                ' reads the setting on every call.
                GarroVan.SV.ComLog.WriteLog(Value & ControlChars.NewLine)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the host link used to receive UNLOAD. Every mode needs an IPv4 address on this
    ''' machine, or no link is made and no error is shown. SVMODE connects by TCP to that address;
    ''' NORVOZO51 uses clsSocket to localhost; NORVOZO52UPPER listens by UDP.
    ''' </summary>
    Private Sub InitSocket()
        'BG　 Socket通信
        Try

            ' An empty _serverPort means no host link is wanted, the normal case when started
            ' without arguments.
            If _serverPort.Length = 0 Then Exit Sub

            Dim str As String
            Dim ip As IPAddress = Nothing
            str = "localhost"

            ' The host's own name is resolved through DNS, and the first IPv4 entry in the
            ' returned list becomes the endpoint address; IPv6 entries are skipped.
            Dim hostent As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())
            For Each fa As IPAddress In hostent.AddressList
                If fa.AddressFamily = AddressFamily.InterNetwork Then
                    ip = fa
                    Exit For
                End If
            Next
            If ip Is Nothing Then Exit Sub

            ' Int32.Parse throws for a non-numeric argument; the Catch below then shows and logs
            ' the error, and the program runs on without a host link.
            Dim localEP As New System.Net.IPEndPoint(ip, Int32.Parse(_serverPort))

            ''設定ファイルから取得
            Select Case ComFunc.getIniPGMode
                Case ComDef.PG_MODE.SVMODE
                    'SV connect
                    client = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                    ' Connect blocks until the TCP connection is made or refused, and this runs
                    ' inside Load, so the form waits for it; a refusal lands in the Catch.
                    client.Connect(localEP)
                    StartReceive(client)
                Case ComDef.PG_MODE.NORVOZO51
                    'Norvozo Socket
                    ClientClass = New clsSocket(AddressOf tcpClient_DataArrival)
                    ' A False from pfBlnTcpClientInit leaves without a message; ClientClass stays
                    ' assigned, and EndProcess checks its state before closing it.
                    If Not ClientClass.pfBlnTcpClientInit(str, Int32.Parse(_serverPort)) Then
                        Exit Sub
                    End If
                Case ComDef.PG_MODE.NORVOZO52UPPER
                    'Norvozo UDP Socket
                    ClientClassUDP = New ClsUDP(Int32.Parse(_serverPort))
                    ' Received commands are handled in ClientClassUDP_CommandReceivedEvent, which
                    ' is bound to this object's CommandReceivedEvent.
                    ClientClassUDP.ReceiveUDPLoop()
            End Select

        Catch ex As Exception
            MessageBox.Show("InitSocket Error" & ex.Message)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        End Try
    End Sub

    ''' <summary>
    ''' Clicking the tray icon restores the window only while Ctrl is held; a plain click does
    ''' nothing.
    ''' </summary>
    Private Sub Notify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Notify.Click
        Try
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Me.Show()
                Me.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the COM number of the reader from its WMI device name, or -1 when no reader is
    ''' listed or the name does not end in a number. It keeps the last five characters and deletes
    ''' every '(', 'C', 'O', 'M' and ')', so 'xxx (COM12)' gives 'OM12)' then 12, and 'xxx (COM3)'
    ''' gives 'COM3)' then 3.
    ''' </summary>
    Private Function GetPortNo() As Integer
        Try
            Dim ValS As String

            ValS = GetUseComNo()

            ' An empty name means GetUseComNo found no matching device or the WMI query failed.
            If ValS.Length = 0 Then Return -1

            'Com以降の文字列抽出
            ValS = ValS.Substring(ValS.Length - 5)

            ' When several readers are listed the names are joined by CRLF, so only the tail of
            ' the last name is used.
            ValS = ValS.Replace("(", "")
            ValS = ValS.Replace("C", "")
            ValS = ValS.Replace("O", "")
            ValS = ValS.Replace("M", "")
            ValS = ValS.Replace(")", "")

            ' IsNumeric guards CInt; if other letters survive the Replace calls, the port counts
            ' as absent (-1).
            If IsNumeric(ValS) Then
                Return CInt(ValS)
            End If

            Return -1
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Creates a new frmMessage on each call, so several messages can be open at once, with frmMess
    ''' pointing at the newest. The Closed handler of any of these windows sets frmMess to Nothing.
    ''' </summary>
    Private Sub FrmMessageShow(ByVal strMessage As String)

        Try
            Try

                frmMess = New frmMessage
                AddHandler frmMess.Closed, AddressOf frmMess_Closed
                frmMess.Hide()
                frmMess.gMessage = strMessage
                frmMess.Show()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try


    End Sub

    Private Sub frmMess_Closed(ByVal sender As Object, ByVal e As EventArgs)
        frmMess = Nothing
    End Sub

    ''' <summary>
    ''' 使用COMポートの名称を１つ取得する
    ''' </summary>
    Private Function GetUseComNo() As String        'GLコマンダーのCOMポートの名前
        ' Asks WMI (winmgmts, root\cimv2) for Win32_PNPEntity devices matching the class GUID, the
        ' two DeviceID fragments and a name containing '(COM'. All matching names are returned
        ' joined by CRLF; no match, or any failure including an unavailable WMI service, gives an
        ' empty string.
        Try
            Dim strComputer As String
            Dim objWMIService As Object
            Dim objItems As Object
            Dim objItem As Object
            Dim intCount As Integer
            Dim strWork As String
            strComputer = "."
            objWMIService = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")
            objItems = objWMIService.ExecQuery _
                ("Select * from Win32_PNPEntity Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}') and (DeviceID like '%VID_15B3%') and (DeviceID like '%PID_0004%') and (Name like '%(COM%)')")
            intCount = objItems.Count
            strWork = ""
            ' The loop and ExecQuery rely on late binding over Object variables, which needs
            ' Option Strict off for this file.
            For Each objItem In objItems
                If strWork <> "" Then strWork = strWork & vbCrLf
                strWork = strWork & objItem.Name
            Next
            Return strWork
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' ポートチェックタイマー
    ''' </summary>
    Private Sub timCheckPort_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timCheckPort.Tick

        ' Polling tick. The port is reopened only when its number differs from the last tick, so
        ' an unchanged reader is left alone. Example: ticks seeing -1, 5, 5, -1, 5 show
        ' disconnected, open COM5, do nothing, close COM5, then open COM5 again.
        Try

            '現在のコマンダーのPortNoを取得する
            mComPortNo = GetPortNo()

            '使用可能なCOMポートがない場合
            If mComPortNo < 0 Then

                '抜けている場合
                If mPrevComPortNo = mComPortNo Then Exit Sub
                ' Recorded before closing so a missing reader is handled once, not on every tick.
                mPrevComPortNo = mComPortNo

                toolComPort.Text = TOOL_COM_PORT_TEXT_DISCONNECT

                'ポートがオープンしている場合は閉じる
                If ComPort.IsOpen Then
                    ' Closing the port stops DataReceived input; the state machine is left as it
                    ' is, and SerialStart resets it when a port is opened again.
                    ComPort.Close()
                End If

                Exit Sub

            End If

            'ポートが差し替わった場合
            If mPrevComPortNo = mComPortNo Then Exit Sub
            'コマンダーを引きなおしたときに２回動く
            mPrevComPortNo = mComPortNo

            ' mPrevComPortNo is already updated, so if Open below fails the same port is not tried
            ' again until it disappears or its number changes.
            toolComPort.Text = "Reader: Connecting(COM" & mComPortNo & ")"

            'コマンダーの検出に失敗してPortを引きなおしたときを想定(MSの機能で１０秒～５分間隔で勝手にアクセスする問題への対応）
            If ComPort.IsOpen Then

                ComPort.Close()

                ' Blocks the thread running this tick for 2 s between closing the old port and
                ' reopening it.
                System.Threading.Thread.Sleep(2000)

            End If

            With ComPort
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One
                .Parity = IO.Ports.Parity.None
                ' The reader link runs at 115200 baud, 8 data bits, no parity and one stop bit;
                ' these must match the reader's settings.
                .BaudRate = 115200
                .PortName = "COM" & mComPortNo
                .Open()
            End With

            'ポートの初期化
            ReaderPortInit()

        Catch ex As Exception
            ' MyMsgBox posts the message window and also stops mTimTimeout.
            toolComPort.Text = TOOL_COM_PORT_TEXT_DISCONNECT
            MyMsgBox("Unable to open the port COMPORT=" & mComPortNo, MsgBoxStyle.OkOnly, "Reader open failed")
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    Public Function MyMsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = Nothing) As MsgBoxResult
        ' Disabling keeps the watchdog from firing while the message is on screen; the next serial
        ' receive enables it again.
        mTimTimeout.Enabled = False
        Me.MyInvoke(mFrmMessageShowDelegate, Prompt.ToString)
        Return MsgBoxResult.Ok
    End Function

    ''' <summary>
    ''' ポートの初期化
    ''' </summary>
    Private Sub ReaderPortInit()
        ' Logs a banner and restarts the exchange through SerialStart; it runs each time a new
        ' port has been opened.
        Try

            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
            Me.MyInvoke(mSetTxtLogDelegate, "* Change reader port No.")
            Me.MyInvoke(mSetTxtLogDelegate, "****************************************")

            SerialStart()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The window's close box only hides it to the tray. The program really closes when EndProcess
    ''' has set isEndByContextMenu, or for any CloseReason other than UserClosing, such as Windows
    ''' shutting down.
    ''' </summary>
    Private Sub frmMainGL_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Not isEndByContextMenu Then
                Me.Visible = False
                e.Cancel = True
                Exit Sub
            End If
            ' The tray icon is hidden and disposed before exit so it does not stay in the
            ' notification area.
            Notify.Visible = False
            Notify.Dispose()
            GC.Collect()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmMainGL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitForm()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' With a port argument the window is hidden right after it first shows, leaving only the tray
    ''' icon.
    ''' </summary>
    Private Sub frmMainGL_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown

        Try
            If _serverPort.Length > 0 Then
                Me.Visible = False
                Me.WindowState = FormWindowState.Minimized
            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

        Exit Sub

    End Sub

    ''' <summary>
    ''' Starts a fresh exchange with the INVENTORY command: the index is cleared, then after a 1 s
    ''' pause STX goes out and the reader's DLE reply reaches the SEND_STX branch of
    ''' ComPort_DataReceived. The watchdog is not armed here, so it starts only once the reader
    ''' sends something.
    ''' </summary>
    Private Sub SerialStart()

        Try
            emSendMode = EmSEND_MODE.SEND_STX
            emSendCommand = EmSEND_COMMAND.INVENTORY
            mReceiveDataIndex = 0
            Thread.Sleep(1000)
            SerialSend(STX)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The tray menu's End item; EndProcess sets isEndByContextMenu so the close is not turned back
    ''' into a hide.
    ''' </summary>
    Private Sub menuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEnd.Click

        Try

            EndProcess()

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub


    ''' <summary>
    ''' Callback given to clsSocket in NORVOZO51 mode. pfBln_SetDataCommand splits the received text
    ''' into rows whose column 0 is a command word; any row reading UNLOAD in any letter case ends
    ''' the program. A False return means nothing is acted on.
    ''' </summary>
    Private Sub tcpClient_DataArrival(ByVal getData As String, ByVal intFlg As Integer)

        Dim blnRetDef As Boolean
        Dim lngLoopC As Short
        Dim strDirRet(,) As String
        Dim lngRet As Short

        Try
            blnRetDef = Norvozo.ComFunc.pfBln_SetDataCommand(getData, strDirRet, lngRet)

            If Not blnRetDef Then Exit Sub

            For lngLoopC = 0 To UBound(strDirRet) Step 1
                Select Case strDirRet(lngLoopC, 0).ToUpper
                    Case "UNLOAD"
                        'プログラム終了
                        EndProcess()
                End Select
            Next
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Drains every queued UDP command: GetUDPCommand is called until it returns an empty string,
    ''' and each command is split on single spaces. Any word equal to UNLOAD, ignoring case, ends
    ''' the program, so 'X UNLOAD' does too.
    ''' </summary>
    Private Sub ClientClassUDP_CommandReceivedEvent() Handles ClientClassUDP.CommandReceivedEvent
        Dim sCmd As String
        Dim lngLoopC As Short
        Dim Values() As String

        Try

            sCmd = ClientClassUDP.GetUDPCommand()

            Do While sCmd <> ""

                '得られたコマンドをスペースで区切る
                Values = Split(sCmd, " ")

                For lngLoopC = 0 To UBound(Values) Step 1
                    'プログラム終了
                    Select Case Values(lngLoopC).ToUpper
                        Case "UNLOAD"
                            'プログラム終了
                            EndProcess()
                    End Select
                Next

                'さらにコマンドが入っているか調べる
                sCmd = ClientClassUDP.GetUDPCommand
            Loop

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Shuts everything down: the serial port, TCP socket, UDP receiver and clsSocket link are
    ''' closed first, then closing the form is posted to the UI thread. It runs once for every
    ''' UNLOAD received, as well as from the menu.
    ''' </summary>
    Private Sub EndProcess()
        Try
            ' Set before anything else so DataReceived stops processing and FormClosing lets the
            ' later Close through.
            isEndByContextMenu = True
            If ComPort.IsOpen Then
                ComPort.Close()
            End If

            If Not IsNothing(client) Then
                ' Only a connected socket is shut down; Disconnect(False) means the socket cannot
                ' be reused.
                If client.Connected Then
                    client.Disconnect(False)
                    client.Close()
                End If
            End If
            If Not IsNothing(ClientClassUDP) Then
                ClientClassUDP.UnLoadUDP()
            End If

            If Not IsNothing(ClientClass) Then
                If ClientClass.pfBlnGetClientState Then
                    ClientClass.psClientClose()
                End If
            End If

            ' EndProcess is reached from socket and UDP callbacks as well as the menu, so the tray
            ' icon and Close are posted with BeginInvoke to the UI thread instead of being touched
            ' here.
            Me.BeginInvoke(Sub()
                               Notify.Visible = False
                               Notify.Dispose()
                               Close()
                           End Sub)


        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            MessageBox.Show(ex.Message)
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Begins the receive loop on the SVMODE socket with a fresh AsyncStateObject;
    ''' ReceiveDataCallback posts BeginReceive again after each chunk, so one call keeps receiving
    ''' until the connection ends.
    ''' </summary>
    Private Sub StartReceive(ByVal soc As Socket)
        Dim state As New AsyncStateObject(soc)
        soc.BeginReceive(state.ReceiveBuffer, 0, state.ReceiveBuffer.Length, SocketFlags.None, AddressOf ReceiveDataCallback, state)
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread for each completed receive. Chunks are appended until
    ''' Socket.Available reports 0; the gathered bytes are then decoded as UTF-8 and passed to
    ''' SetMode, and a new stream starts the next message. Message boundaries come only from
    ''' Available reaching 0, so text arriving in two separated bursts is passed on as two strings.
    ''' </summary>
    Private Sub ReceiveDataCallback(ByVal ar As IAsyncResult)
        Try
            Dim state As AsyncStateObject = DirectCast(ar.AsyncState, AsyncStateObject)

            'データの受信を終了する
            Dim eb As Integer = 0
            Try
                ' EndReceive throws ObjectDisposedException once the socket has been closed, for
                ' example by EndProcess, and SocketException when the link breaks; both end the
                ' loop without posting another receive.
                eb = state.Socket.EndReceive(ar)
            Catch ex As ObjectDisposedException
                ' The field client is closed and cleared here; it is the same object as
                ' state.Socket, since only SVMODE starts this loop.
                client.Close()
                client = Nothing

                Me.MyInvoke(mSetTxtLogDelegate, "Socket client is disconnected. ")
                Exit Sub
            Catch ex As SocketException
                client.Close()
                client = Nothing
                Me.MyInvoke(mSetTxtLogDelegate, "Socket client is forced to disconnect.")
                Exit Sub
            End Try

            '受信したデータがない場合は、接続が切断されている
            If eb <= 0 Then
                ' Zero bytes means the peer closed the connection; the socket is closed and no
                ' further receive is posted, so UNLOAD can no longer arrive this way.
                state.Socket.Close()
                Exit Sub
            End If


            '受信したデータを蓄積する
            state.ReceivedData.Write(state.ReceiveBuffer, 0, eb)
            'まだ受信したデータがある場合は、再び受信を開始する
            If state.Socket.Available = 0 Then
                'すべてのデータを受信した
                SetMode(System.Text.Encoding.UTF8.GetString(state.ReceivedData.ToArray()))
                '受信したデータを閉じる
                state.ReceivedData.Close()
                ' A new stream follows each delivered message so the next one does not include old
                ' bytes.
                state.ReceivedData = New System.IO.MemoryStream()
            End If

            '再び受信開始
            state.Socket.BeginReceive(state.ReceiveBuffer, 0, state.ReceiveBuffer.Length, SocketFlags.None, AddressOf ReceiveDataCallback, state)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, "Error:" & ex.Message & "[" & System.Reflection.MethodBase.GetCurrentMethod.Name & "]")
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Acts on text from the SVMODE socket. Only the part before the first character code 4 is
    ''' examined, and it must equal UNLOAD exactly, in upper case with no spaces or line ends:
    ''' 'UNLOAD' &amp; Chr(4) &amp; 'x' ends the program, 'unload' does not.
    ''' </summary>
    Private Sub SetMode(ByVal strMode As String)
        Me.MyInvoke(mSetTxtLogDelegate, "Receive Socket:" & strMode)
        If strMode.Contains(Chr(4)) Then
            strMode = Split(strMode, Chr(4))(0)
        End If

        Select Case strMode
            Case "UNLOAD"
                EndProcess()
        End Select
    End Sub

    ''' <summary>
    ''' Serial receive handler and the core of the import; SerialPort raises DataReceived on a
    ''' secondary thread, so UI work goes through MyInvoke. Each call appends the new bytes to
    ''' mReceiveData and acts on emSendMode; in RECV_DLE01 a complete reply is parsed according to
    ''' emSendCommand, the next command is chosen and STX begins the next round.
    ''' </summary>
    Private Sub ComPort_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ComPort.DataReceived

        Dim p() As Byte
        Dim EndPos As Integer

        Dim InventoryClass As RecvInventory
        Dim PresentPasswordClass As RecvPresentPassword

        Dim ReadMultipleBlock40 As RecvReadMultipleBlock
        Dim ReadMultipleBlock64 As RecvReadMultipleBlock
        Dim ReadMultipleBlockCalc As RecvReadMultipleBlock
        Dim WriteSingleBlock As RecvWriteSingleBlock
        Dim i As Integer
        Dim j As Integer
        Dim result As IAsyncResult

        Dim GluLastDataIndex As Integer
        Dim GluLastKaisu As Integer

        Dim UDPList As List(Of String)
        Dim FileCreaterClass As FileCreater
        Dim FileCreaterNorvozoClass As FileCreaterNorvozo
        Dim FileCreaterQCClass As FileCreaterQC

        Dim ex As Exception

        Try
            'タイマーリセット
            mTimTimeout.Enabled = False
            mTimTimeout.Enabled = True


            ' After EndProcess has begun, incoming bytes are ignored and no reply is sent; the
            ' timer was still restarted above.
            If isEndByContextMenu Then Exit Sub

            If Not ComPort.IsOpen Then Exit Sub

            ' ReDim p(10000) gives 10001 bytes for this read; Read returns how many were actually
            ' taken, at least one.
            ReDim p(10000)

            EndPos = ComPort.Read(p, 0, p.Length)

            ' Trimmed to the bytes read so AddRecvLog prints only those.
            ReDim Preserve p(EndPos - 1)
            ' Appended after the bytes already gathered for this exchange. If the total would pass
            ' the 1001 bytes of mReceiveData, Array.Copy throws and the Catch at the end of this
            ' handler moves the run to ERROR_STEP.
            Array.Copy(p, 0, mReceiveData, mReceiveDataIndex, EndPos)

            mReceiveDataIndex += EndPos

            AddRecvLog(p)

            Select Case emSendMode

                ' SEND_STX: the first byte of the answer decides. &H10 (DLE) means the reader is
                ' ready, so the command named by emSendCommand is written, followed by DLE and
                ' ETX. &H15 (NAK) sets START, so the Finally block restarts the cycle after a 600
                ' ms pause. With any other first byte nothing is sent and the exchange stays here
                ' until the watchdog restarts it.
                Case EmSEND_MODE.SEND_STX

                    Select Case mReceiveData(0)
                        Case &H10
                            Select Case emSendCommand
                                Case EmSEND_COMMAND.INVENTORY
                                    Inventory()

                                Case EmSEND_COMMAND.PRESENT_PASSWORD
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Password authorization ")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    PresentPassword()

                                Case EmSEND_COMMAND.HEADER_READ
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Import header information.")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    HeaderRead()

                                Case EmSEND_COMMAND.GET_NEW_DATA
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Import of the latest data")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    GetNewData()

                                Case EmSEND_COMMAND.GET_MEAS_DATA
                                    GetMeasData()

                                Case EmSEND_COMMAND.MEAS_DATA_CALC, EmSEND_COMMAND.MEAS_DATA_CALC_RETRY
                                    GetMeasCalc()

                                Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI, EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* RF control  host side change (device occupancy)")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    UpdateRFControlHostSide(MemRFControl.HOST_SIDE.DEVICE_ONLY)

                                Case EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Change setting screen display instruction (checksum update).")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    UpdateCheckSumGmnHyojiShiji()

                                Case EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Change time and setting start instruction (checksum update). ")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    UpdateCheckSumStartShiji()

                                Case EmSEND_COMMAND.UPDATE_TIME_SET_INFO
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Change to setting start display instruction.")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    ' UPDATE_TIME_SET_INFO writes block 1970 with GMN_HYOJI_SHIJI
                                    ' and the year and month held in mem_motion_control.
                                    With mDeviceMemory.mem_motion_control
                                        UpdateMemMotionControlTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI, .date_Year, .date_Month)
                                    End With

                                Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* RF control　host side change (EEPROM access OK)")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    UpdateRFControlHostSide(MemRFControl.HOST_SIDE.EEPROM_ACCESS_OK)

                                ' The three UPDATE_DATETIME steps write, in order, block 1970 with
                                ' GMN_HYOJI plus year and month, block 1971 with day, hour, minute
                                ' and second, and block 1970 again with START_SHIJI; all values
                                ' come from mem_motion_control.
                                Case EmSEND_COMMAND.UPDATE_DATETIME01
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* First half of the time change")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    With mDeviceMemory.mem_motion_control
                                        UpdateTime01(MemMotionControl.TIME_SET_INFO.GMN_HYOJI, .date_Year, .date_Month)
                                    End With

                                Case EmSEND_COMMAND.UPDATE_DATETIME02
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Last half of the time change")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    With mDeviceMemory.mem_motion_control
                                        UpdateTime02(.date_Day, .date_Hour, .date_Minute, .date_Second)
                                    End With

                                Case EmSEND_COMMAND.UPDATE_DATETIME03
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                    MyInvoke(mSetTxtLogDelegate, "* Change to setting start instruction")
                                    MyInvoke(mSetTxtLogDelegate, "****************************************")

                                    With mDeviceMemory.mem_motion_control
                                        UpdateMemMotionControlTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI, .date_Year, .date_Month)
                                    End With

                                ' ERROR_STEP and END_COMMAND resend the inventory command to see
                                ' whether the device is still on the reader; their reply handlers
                                ' loop on the answer.
                                Case EmSEND_COMMAND.ERROR_STEP
                                    Inventory()

                                Case EmSEND_COMMAND.END_COMMAND
                                    Inventory()
                            End Select

                            ' Cleared so the answer to DLE ETX starts at mReceiveData(0).
                            mReceiveDataIndex = 0
                            ' The command block is closed by DLE and then ETX, sent as two
                            ' separate writes.
                            SerialSend(DLE)
                            SerialSend(ETX)

                            emSendMode = EmSEND_MODE.SEND_DLEETX
                        ' NAK to STX: wait 600 ms and set START; the Finally block of this handler
                        ' sees START and sends a fresh STX with INVENTORY, so the run starts again
                        ' from device detection.
                        Case &H15
                            Thread.Sleep(600)
                            MyInvoke(mSetTxtLogDelegate, "STX => NAK response")
                            emSendMode = EmSEND_MODE.START
                            emSendCommand = EmSEND_COMMAND.START

                        Case Else
                    End Select

                ' SEND_DLEETX: waiting for the reader to acknowledge the command with DLE and then
                ' send STX to begin its reply. Once the last byte gathered is STX, the host
                ' answers DLE, clears the buffer and starts collecting the reply frame.
                Case EmSEND_MODE.SEND_DLEETX
                    Select Case mReceiveData(0)
                        ' Example: DLE alone gives an index of 1 and nothing happens; STX in a
                        ' later event gives an index of 2 with mReceiveData(1) = STX, so DLE is
                        ' sent. Both bytes arriving in one read behave the same.
                        Case 16
                            If mReceiveDataIndex > 1 Then

                                If mReceiveData(mReceiveDataIndex - 1) = STX Then

                                    mReceiveDataIndex = 0

                                    SerialSend(DLE)

                                    emSendMode = EmSEND_MODE.RECV_DLE01

                                End If
                            End If
                        ' A reply that begins with STX and no DLE is accepted the same way.
                        Case STX
                            mReceiveDataIndex = 0
                            SerialSend(DLE)
                            emSendMode = EmSEND_MODE.RECV_DLE01
                        ' NAK: the reader rejected the command block; the same 600 ms wait and
                        ' restart through START follow as after STX.
                        Case NAK
                            MyInvoke(mSetTxtLogDelegate, "Data block+DLE+ETX => NAK response")
                            Thread.Sleep(600)
                            emSendMode = EmSEND_MODE.START
                            emSendCommand = EmSEND_COMMAND.START
                    End Select

                ' RECV_DLE01: the reply frame is collected from index 0 until isDataTextCheck
                ' confirms it is complete; an incomplete frame leaves its bytes in place and waits
                ' for the next event.
                Case EmSEND_MODE.RECV_DLE01

                    If isDataTextCheck() = False Then
                        Exit Sub
                    End If

                    Select Case mReceiveData(mReceiveDataIndex - 1)
                        Case ETX
                            ' DLE acknowledges the frame before it is parsed; the handlers below
                            ' then set emSendCommand for the next round.
                            SerialSend(DLE)
                            emSendMode = EmSEND_MODE.RECV_DLE02

                            Select Case emSendCommand
                                ' START with a completed reply only moves on to INVENTORY; the
                                ' Finally block does not restart because the value is no longer
                                ' START.
                                Case EmSEND_COMMAND.START
                                    emSendCommand = EmSEND_COMMAND.INVENTORY

                                Case EmSEND_COMMAND.INVENTORY
                                    ' Each Recv class is given the whole 1001-byte buffer, not
                                    ' only the mReceiveDataIndex bytes of this frame, and exposes
                                    ' ResponseFlg plus, on failure, ErrType and ErrStatus.
                                    InventoryClass = New RecvInventory
                                    InventoryClass.SetRecvData(mReceiveData)
                                    ' A positive inventory means a device is on the reader: the
                                    ' open message window starts closing, the connect buzzer
                                    ' sounds if enabled, and the password is sent next.
                                    If InventoryClass.ResponseFlg Then

                                        If frmMess Is Nothing Then
                                        Else
                                            frmMess.SetTimerCountClose()
                                        End If
                                        ' SetBuzzarVol, PlaySound and SetDefaultVol run on this
                                        ' serial thread, so the exchange also waits through the
                                        ' 100 ms and 500 ms Sleeps inside them.
                                        If IsBuzzarOnConnected() Then
                                            SetBuzzarVol()
                                            PlaySound()
                                            SetDefaultVol()
                                        End If
                                        'ログオン成功
                                        emSendCommand = EmSEND_COMMAND.PRESENT_PASSWORD
                                    Else


                                        'ログオン失敗
                                        result = Me.BeginInvoke(mResetGUIDelegate) 'GUI Reset
                                        ' EndInvoke waits until ResetGUI has run on the UI thread,
                                        ' so a fresh DeviceMemory is in place before the next
                                        ' inventory is sent.
                                        Me.EndInvoke(result)
                                        ' With no device present the inventory is simply repeated;
                                        ' this is the idle loop while waiting for a device.
                                        emSendCommand = EmSEND_COMMAND.INVENTORY

                                        ' Pauses about 1 s (10 × 100 ms) before the next STX,
                                        ' checking every 100 ms whether the port was closed; if so
                                        ' the watchdog is stopped and the handler leaves without
                                        ' sending, and the next port opening restarts through
                                        ' SerialStart.
                                        For i = 0 To 9
                                            Thread.Sleep(100)
                                            System.Windows.Forms.Application.DoEvents()

                                            If Not ComPort.IsOpen Then
                                                mTimTimeout.Enabled = False
                                                Exit Sub
                                            End If
                                        Next

                                    End If

                                'PresentPassword
                                Case EmSEND_COMMAND.PRESENT_PASSWORD
                                    PresentPasswordClass = New RecvPresentPassword
                                    PresentPasswordClass.SetRecvData(mReceiveData)
                                    ' Password accepted: the header is read next.
                                    If PresentPasswordClass.ResponseFlg Then
                                        emSendCommand = EmSEND_COMMAND.HEADER_READ
                                    Else
                                        'Err Type毎の処理の切分け
                                        Select Case PresentPasswordClass.ErrType
                                            ' A return-code error ends the run in ERROR_STEP with
                                            ' the generic failure message.
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE

                                                AddErroLog_ConnectErrType(PresentPasswordClass.ErrStatus)

                                                Select Case PresentPasswordClass.ErrStatus
                                                    ' Connect-error status 1 (logged as 'Card is not
                                                    ' detected.') still goes on to HEADER_READ; every
                                                    ' other status ends in ERROR_STEP.
                                                    Case 1
                                                        emSendCommand = EmSEND_COMMAND.HEADER_READ

                                                    Case Else
                                                        mMsgBoxFlg = True
                                                        emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                                End Select
                                        End Select
                                    End If

                                Case EmSEND_COMMAND.HEADER_READ

                                    ' Header read: the 20 given here and the 80 bytes copied to
                                    ' offset 0 of mDeviceMemory below agree at 4 bytes per block,
                                    ' the size used by the single-block writes.
                                    ReadMultipleBlock40 = New RecvReadMultipleBlock(20)
                                    ReadMultipleBlock40.SetRecvData(mReceiveData)

                                    If ReadMultipleBlock40.ResponseFlg Then
                                        mDeviceMemory.SetRecvData(ReadMultipleBlock40.ReadData, 0, 80, 0)
                                        ' CalcHeaderData runs before any of the header fields
                                        ' below are read.
                                        mDeviceMemory.CalcHeaderData()

                                        ' A model ID mismatch stops the run; the message names the
                                        ' ID read, with its spaces removed.
                                        If mDeviceMemory.mem_kishu_index.IsKishuIDEquals Then
                                            MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.NEW_DATA_INDEX, mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex)

                                            ' RecordUmuHigh, RecordUmuNormal and RecordUmuLow
                                            ' equal to 1 set the QC status flags here; the same
                                            ' flags later decide which QC lines are written in
                                            ' SVMODE.
                                            If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_HIGH, True)
                                            Else
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_HIGH, False)
                                            End If

                                            If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_NORMAL, True)
                                            Else
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_NORMAL, False)
                                            End If

                                            If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_LOW, True)
                                            Else
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_QC_LOW, False)
                                            End If

                                            GluLastDataIndex = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex


                                            ' A negative GluLastDataIndex means the device holds
                                            ' no records: no chunk is flagged and
                                            ' NowMemoryMapIndex is set to 0, so the GET_NEW_DATA
                                            ' read that follows fetches chunk 0.
                                            If GluLastDataIndex < 0 Then
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mSetTxtLogDelegate, "* 0 data")
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                mDeviceMemory.ResetReadMemoryMapFlg()
                                                mDeviceMemory.NowMemoryMapIndex = 0
                                            Else

                                                mDeviceMemory.ResetReadMemoryMapFlg()

                                                ' Flags the chunks that SetReadMemoryMapFlg selects
                                                ' for the newest record, marks that record as set,
                                                ' and points NowMemoryMapIndex at the lowest flagged
                                                ' chunk, which GetNewData reads next.
                                                mDeviceMemory.SetReadMemoryMapFlg(GluLastDataIndex)
                                                mDeviceMemory.mem_meas_data(GluLastDataIndex).DataSetFlg = True

                                                For j = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                                    If mDeviceMemory.ReadMemoryMapFlg(j) = 1 Then
                                                        mDeviceMemory.NowMemoryMapIndex = j
                                                        Exit For
                                                    End If
                                                Next
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mSetTxtLogDelegate, "* Obtain latest measurement data.")
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            End If

                                            ' Every model-ID match goes on to GET_NEW_DATA, even
                                            ' with no records.
                                            emSendCommand = EmSEND_COMMAND.GET_NEW_DATA
                                            MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHK_DATA_READ, True)


                                        Else
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            MyInvoke(mSetTxtLogDelegate, "* Model ID does not match.")
                                            MyInvoke(mSetTxtLogDelegate, "* Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", ""))
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            MyMsgBox("Model ID does not match." & ControlChars.NewLine & "Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", "") & ControlChars.NewLine & "Measuring devices away from the reader, please hold to the leader again", MsgBoxStyle.OkOnly, "Mismatch in model ID")

                                            ' mMsgBoxFlg is False because this path has already
                                            ' shown its own message; ERROR_STEP then shows no
                                            ' second message and sounds no error buzzer.
                                            mMsgBoxFlg = False
                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End If
                                    Else
                                        ' A failed header read sets mMsgBoxFlg so ERROR_STEP shows
                                        ' the generic failure message and buzzer.
                                        mMsgBoxFlg = True

                                        emSendCommand = EmSEND_COMMAND.ERROR_STEP

                                    End If

                                ' GET_NEW_DATA reads the flagged chunks for the newest record, 32
                                ' blocks (128 bytes) at a time, until none remain; only then is
                                ' the number of records to import decided.
                                Case EmSEND_COMMAND.GET_NEW_DATA

                                    ReadMultipleBlock64 = New RecvReadMultipleBlock(32)
                                    ReadMultipleBlock64.SetRecvData(mReceiveData)

                                    If ReadMultipleBlock64.ResponseFlg Then
                                        ' Chunk n is stored at byte offset n × 128 of
                                        ' mDeviceMemory, matching BlockNo n × 32 in GetNewData:
                                        ' chunk 3 is blocks 96 to 127 and bytes 384 to 511.
                                        mDeviceMemory.SetRecvData(ReadMultipleBlock64.ReadData, 0, 128, mDeviceMemory.NowMemoryMapIndex * 128)


                                        ' The chunk just read is unflagged before the search, so
                                        ' the search finds the next flagged one or leaves -1.
                                        mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0
                                        mDeviceMemory.NowMemoryMapIndex = -1

                                        For i = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                            If mDeviceMemory.ReadMemoryMapFlg(i) = 1 Then
                                                mDeviceMemory.NowMemoryMapIndex = i
                                                Exit For
                                            End If
                                        Next

                                        ' No flagged chunk left: all chunks for the newest record
                                        ' are in, so its sequence counter can be compared with the
                                        ' database.
                                        If mDeviceMemory.NowMemoryMapIndex < 0 Then


                                            GluLastDataIndex = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex

                                            If GluLastDataIndex < 0 Then
                                                GluLastKaisu = 0
                                            Else
                                                ' CalcMeasData and CalcData run here, before
                                                ' MeasNoNotReset of the newest record is read below.
                                                mDeviceMemory.CalcMeasData()
                                                mDeviceMemory.mem_meas_data(GluLastDataIndex).CalcData(mDeviceMemory.mem_kiki_info.SerialNo) '分析結果、判定レベルの算出

                                                ''========================================
                                                '最後の回数取得 ""SerialNO No","Meas DateTime","Meas Datakaisu","Meas kekka Level","Meas kekka LevelH","Meas kekka LevelL
                                                '　未アップロードの上限は１００
                                                If GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) < 0 Then
                                                    ' With no database row, an empty value or a database
                                                    ' error for this serial number, the newest 100
                                                    ' records are requested, then limited by
                                                    ' GluDataCount below.
                                                    GluLastKaisu = 100
                                                Else
                                                    ' The counter is treated as 16-bit, so a negative
                                                    ' difference gets 65536 added: counter 5 with last
                                                    ' uploaded 65530 gives 5 - 65530 + 65536 = 11 new
                                                    ' records. GetDBReadIndex runs a separate query at
                                                    ' each use here.
                                                    If mDeviceMemory.mem_meas_data(GluLastDataIndex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) < 0 Then
                                                        GluLastKaisu = mDeviceMemory.mem_meas_data(GluLastDataIndex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) + 65536
                                                    Else
                                                        GluLastKaisu = mDeviceMemory.mem_meas_data(GluLastDataIndex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo)
                                                    End If
                                                End If
                                                ' At most 100 records are imported, and never more
                                                ' than GluDataCount: with 250 new records and
                                                ' GluDataCount 40, the count goes 250 to 100 to 40.
                                                If GluLastKaisu > 100 Then
                                                    GluLastKaisu = 100
                                                End If

                                                If GluLastKaisu > mDeviceMemory.mem_meas_data_kanri.GluDataCount Then
                                                    GluLastKaisu = mDeviceMemory.mem_meas_data_kanri.GluDataCount
                                                End If
                                            End If

                                            ' Kept for END_COMMAND, which shows the no-data
                                            ' message outside SVMODE when it is 0.
                                            mMeasDataCount = GluLastKaisu

                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            If GluLastKaisu <> 0 Then
                                                MyInvoke(mSetTxtLogDelegate, "* Start position (last data position (0-99)):" & GluLastDataIndex)
                                            End If
                                            MyInvoke(mSetTxtLogDelegate, "* Number of obtained data:" & GluLastKaisu)
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.DATA_COUNT, GluLastKaisu)

                                            ' The flags from the newest-record pass are cleared
                                            ' and rebuilt for all records to import;
                                            ' ResetMemData_dataSetFlg clears the per-record marks
                                            ' first.
                                            mDeviceMemory.ResetReadMemoryMapFlg()

                                            mDeviceMemory.ResetMemData_dataSetFlg()


                                            ' Walks back from the newest record through the
                                            ' 100-record ring, wrapping from 0 to 99: newest index
                                            ' 2 with 5 records flags records 2, 1, 0, 99 and 98.
                                            ' With 0 records the loop does not run.
                                            For i = 0 To GluLastKaisu - 1
                                                mDeviceMemory.SetReadMemoryMapFlg(GluLastDataIndex)
                                                mDeviceMemory.mem_meas_data(GluLastDataIndex).DataSetFlg = True
                                                GluLastDataIndex -= 1
                                                If GluLastDataIndex < 0 Then
                                                    GluLastDataIndex = 99
                                                End If
                                            Next

                                            mDeviceMemory.setReadMemoryMapFlg_TailInfo()

                                            ' NowMemoryMapIndex becomes the lowest flagged chunk,
                                            ' which GetMeasData reads first.
                                            For j = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                                If mDeviceMemory.ReadMemoryMapFlg(j) = 1 Then
                                                    mDeviceMemory.NowMemoryMapIndex = j
                                                    Exit For
                                                End If
                                            Next

                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            MyInvoke(mSetTxtLogDelegate, "* Obtain new measurement data & QC data.")
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            ' The log shows the chunk as 1-based out of a fixed
                                            ' 64.
                                            MyInvoke(mSetTxtLogDelegate, "* Location:" & mDeviceMemory.NowMemoryMapIndex + 1 & "/" & 64)
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")


                                            ' The retry count is cleared before the first
                                            ' measurement chunk read.
                                            mResponseFlgLoopCount = 0
                                            emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA

                                        Else
                                            ' More chunks of the newest record remain, so
                                            ' GET_NEW_DATA repeats for NowMemoryMapIndex.
                                            emSendCommand = EmSEND_COMMAND.GET_NEW_DATA

                                        End If

                                    Else
                                        mMsgBoxFlg = True
                                        emSendCommand = EmSEND_COMMAND.ERROR_STEP

                                    End If
                                ' GET_MEAS_DATA reads each flagged chunk in ascending order the
                                ' same way; when none remain the data files are written and the
                                ' run moves on to the clock check.
                                Case EmSEND_COMMAND.GET_MEAS_DATA
                                    ReadMultipleBlock64 = New RecvReadMultipleBlock(32)
                                    ReadMultipleBlock64.SetRecvData(mReceiveData)
                                    If ReadMultipleBlock64.ResponseFlg Then
                                        mDeviceMemory.SetRecvData(ReadMultipleBlock64.ReadData, 0, 128, mDeviceMemory.NowMemoryMapIndex * 128)

                                        mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0
                                        mDeviceMemory.NowMemoryMapIndex = -1

                                        ' Finding another chunk means this read succeeded, so the
                                        ' connect-error retry count is reset for the next chunk.
                                        For i = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                            If mDeviceMemory.ReadMemoryMapFlg(i) = 1 Then
                                                mResponseFlgLoopCount = 0
                                                mDeviceMemory.NowMemoryMapIndex = i
                                                Exit For
                                            End If
                                        Next

                                        ' The progress bar gets the 1-based number of the chunk
                                        ' about to be read.
                                        If mDeviceMemory.NowMemoryMapIndex >= 0 Then
                                            MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.PRG_DATA_READ, mDeviceMemory.NowMemoryMapIndex + 1)
                                        End If

                                        If mDeviceMemory.NowMemoryMapIndex < 0 Then

                                            'ファイル作成
                                            Try

                                                ' Stopped so time spent decoding and writing files
                                                ' cannot trigger the watchdog.
                                                mTimTimeout.Enabled = False
                                                ' CalcMeasData decodes all chunks read so far before
                                                ' the CSV lines are taken from mem_meas_data.
                                                mDeviceMemory.CalcMeasData()

                                                UDPList = New List(Of String)

                                                UDPList.Clear()

                                                mCSVListCount = 0

                                                ' SVMODE lists the ring in stored order starting at
                                                ' GluNewDataIndex: with GluNewDataIndex 40 and
                                                ' GluLastDataIndex 39, records 40 to 99 and then 0
                                                ' to 39. Records whose GetCSVData returns an empty
                                                ' string are skipped.
                                                If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                                    For i = mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex To mDeviceMemory.mem_meas_data.Length - 1
                                                        With mDeviceMemory.mem_meas_data(i)
                                                            If .GetCSVData("").Length > 0 Then
                                                                UDPList.Add(.GetCSVData(""))
                                                            End If
                                                        End With
                                                    Next


                                                    ' When GluNewDataIndex is 0 the first loop already
                                                    ' covered the whole array, so the second pass is
                                                    ' skipped.
                                                    If mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex <> 0 Then
                                                        For i = 0 To mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                                            With mDeviceMemory.mem_meas_data(i)
                                                                If .GetCSVData("").Length > 0 Then
                                                                    UDPList.Add(.GetCSVData(""))
                                                                End If
                                                            End With
                                                        Next
                                                    End If
                                                Else
                                                    ' Other modes take, in array order, every non-empty
                                                    ' record whose MeasDate equals today's date on this
                                                    ' PC as yyyyMMdd.
                                                    For i = 0 To mDeviceMemory.mem_meas_data.Count - 1
                                                        With mDeviceMemory.mem_meas_data(i)
                                                            If .GetCSVData("").Length > 0 Then
                                                                If System.DateTime.Now.ToString("yyyyMMdd").Equals(.MeasDate) Then
                                                                    UDPList.Add(.GetCSVData(""))
                                                                End If
                                                            End If
                                                        End With
                                                    Next

                                                End If


                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mSetTxtLogDelegate, "* Create measurement data file.")
                                                MyInvoke(mSetTxtLogDelegate, "* Number of data:" & UDPList.Count)
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                ' SVMODE uses FileCreater; other modes use
                                                ' FileCreaterNorvozo, which also receives the COM
                                                ' port number. Both get the header CSV built with
                                                ' True.
                                                If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                                    FileCreaterClass = New FileCreater
                                                    FileCreaterClass.MakeDatFile(mDeviceMemory.GetHeaderCSVData(True), UDPList)
                                                    mCSVListCount = UDPList.Count

                                                Else

                                                    FileCreaterNorvozoClass = New FileCreaterNorvozo
                                                    FileCreaterNorvozoClass.MakeDatFile(mComPortNo, mDeviceMemory.GetHeaderCSVData(True), UDPList)
                                                    mCSVListCount = UDPList.Count

                                                End If

                                                ' Only SVMODE writes a QC file: one line for each of
                                                ' high, normal and low whose RecordUmu flag is 1, so
                                                ' 0 to 3 lines, with the header built with False.
                                                If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                                    UDPList = New List(Of String)
                                                    UDPList.Clear()


                                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                                                        UDPList.Add(mDeviceMemory.mem_meas_kekka_high.GetCSVData)
                                                    End If
                                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                                                        UDPList.Add(mDeviceMemory.mem_meas_kekka_normal.GetCSVData)
                                                    End If
                                                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                                                        UDPList.Add(mDeviceMemory.mem_meas_kekka_low.GetCSVData)
                                                    End If

                                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    MyInvoke(mSetTxtLogDelegate, "* Create QC data file.")
                                                    MyInvoke(mSetTxtLogDelegate, "* Number of data:" & UDPList.Count)
                                                    MyInvoke(mSetTxtLogDelegate, "****************************************")

                                                    FileCreaterQCClass = New FileCreaterQC
                                                    FileCreaterQCClass.MakeDatFile(mDeviceMemory.GetHeaderCSVData(False), UDPList)

                                                End If

                                            Catch ex
                                                Throw
                                            Finally
                                                ' The timeout is re-enabled whether or not file
                                                ' creation threw. An exception there is passed on to
                                                ' the outer handler, which ends the run in
                                                ' ERROR_STEP.
                                                mTimTimeout.Enabled = True
                                            End Try


                                            ' Reached only when file creation did not throw; an
                                            ' exception above goes to the outer Catch instead.
                                            MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.MAKE_FILE, True)
                                            System.Threading.Thread.Sleep(50)

                                            emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC

                                        Else

                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            MyInvoke(mSetTxtLogDelegate, "* Location:" & mDeviceMemory.NowMemoryMapIndex + 1 & "/" & 64)
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")


                                            ' Another measurement chunk remains, so the same step
                                            ' repeats for it.
                                            emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA
                                        End If
                                    Else

                                        ' Failed chunk read: a return-code error retries the same
                                        ' chunk with no limit. Connect-error status 1 is retried
                                        ' while mResponseFlgLoopCount is 0, 1 or 2, so the fourth
                                        ' failure in a row ends in ERROR_STEP; any other connect
                                        ' status ends there at once.
                                        Select Case ReadMultipleBlock64.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA

                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                Select Case ReadMultipleBlock64.ErrStatus
                                                    Case 1
                                                        If mResponseFlgLoopCount < 3 Then
                                                            emSendCommand = EmSEND_COMMAND.GET_MEAS_DATA
                                                            mResponseFlgLoopCount += 1
                                                        Else
                                                            AddErroLog_ConnectErrType(ReadMultipleBlock64.ErrStatus)
                                                            mMsgBoxFlg = True
                                                            emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                                        End If

                                                    Case Else
                                                        AddErroLog_ConnectErrType(ReadMultipleBlock64.ErrStatus)
                                                        mMsgBoxFlg = True
                                                        emSendCommand = EmSEND_COMMAND.ERROR_STEP

                                                End Select
                                        End Select
                                    End If

                                ' Clock check: the single block 4 read by GetMeasCalc is judged
                                ' together with TimeSetInfo from mem_motion_control.
                                Case EmSEND_COMMAND.MEAS_DATA_CALC, EmSEND_COMMAND.MEAS_DATA_CALC_RETRY

                                    ReadMultipleBlockCalc = New RecvReadMultipleBlock(1)
                                    ReadMultipleBlockCalc.SetRecvData(mReceiveData)

                                    If ReadMultipleBlockCalc.ResponseFlg Then

                                        ' TimeSetInfo 2 (logged as setting screen display): if
                                        ' byte 0 of block 4 is 1 the start-instruction write chain
                                        ' begins, otherwise block 4 is read again after 500 ms
                                        ' until it is.
                                        If mDeviceMemory.mem_motion_control.TimeSetInfo = 2 Then
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            MyInvoke(mSetTxtLogDelegate, "* Clock setting information: 2: Setting screen display")
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")

                                            If ReadMultipleBlockCalc.ReadData(0) = 1 Then
                                                emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                                            Else
                                                emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY
                                            End If

                                        ElseIf mDeviceMemory.mem_motion_control.TimeSetInfo = 1 Then
                                            ' TimeSetInfo 1 (logged as a setting screen display
                                            ' instruction) ends the run normally without touching
                                            ' the clock.
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            MyInvoke(mSetTxtLogDelegate, "* Clock setting information: 1: Setting screen display instruction")
                                            MyInvoke(mSetTxtLogDelegate, "****************************************")
                                            mMsgBoxFlg = True
                                            emSendCommand = EmSEND_COMMAND.END_COMMAND

                                        Else

                                            ' Any other TimeSetInfo compares the newest record's
                                            ' timestamp with the PC clock.
                                            GluLastDataIndex = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex

                                            If GluLastDataIndex < 0 Then
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mSetTxtLogDelegate, "* Check of time setting is not necessary.")
                                                MyInvoke(mSetTxtLogDelegate, "* 0 data")
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.END_COMMAND

                                                ' Exit Select leaves the Select Case on
                                                ' emSendCommand, so the code after it still clears
                                                ' the index and sends STX for END_COMMAND.
                                                Exit Select
                                            End If

                                            Dim strLastTime As String
                                            strLastTime = mDeviceMemory.mem_meas_data(GluLastDataIndex).MeasDatetime

                                            Dim CurrentTime As String
                                            ' CurrentTime is the PC time as 14 digits,
                                            ' yyyyMMddHHmmss.
                                            CurrentTime = String.Format("{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}", DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second)

                                            Dim Jikoku As String

                                            Try
                                                ' Jikoku is now plus the configured limit in
                                                ' minutes, in the same 14-digit form. If reading the
                                                ' limit, ParseExact or DateAdd throws, the limit is
                                                ' dropped and Jikoku equals CurrentTime.
                                                Jikoku = DateAdd(DateInterval.Minute, getIniTimeSetLimit, Date.ParseExact(CurrentTime, "yyyyMMddHHmmss", Nothing)).ToString("yyyyMMddHHmmss")
                                            Catch ex
                                                Jikoku = CurrentTime
                                            End Try

                                            ' Plain string comparison, which orders these
                                            ' fixed-width digit strings by time provided
                                            ' MeasDatetime uses the same 14-digit form. With a
                                            ' 10-minute limit, a newest record stamped 5 minutes
                                            ' ahead of the PC passes and one stamped 15 minutes
                                            ' ahead does not.
                                            If strLastTime < Jikoku Then
                                                'デバイス時刻問題なし
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mSetTxtLogDelegate, "* Check time setting. No problem")
                                                MyInvoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(CurrentTime) & ",threshold adding time:" & ComFunc.FormatDateTime(Jikoku))
                                                MyInvoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(strLastTime))
                                                MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.END_COMMAND

                                            Else

                                                ' Notification mode only warns, at END_COMMAND
                                                ' through mMiraiMsgFlg; the other mode starts the
                                                ' write chain logged as setting the clock screen,
                                                ' once byte 0 of block 4 reads 1.
                                                If getIniTimeSetMode() = ComDef.IniTimeSetMode.Notification Then
                                                    'デバイス時刻問題あり

                                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    MyInvoke(mSetTxtLogDelegate, "* Check time setting. Future date exists.")
                                                    MyInvoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(CurrentTime) & ",threshold adding time:" & ComFunc.FormatDateTime(Jikoku))
                                                    MyInvoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(strLastTime))
                                                    MyInvoke(mSetTxtLogDelegate, "* Process: Display message on the screen.")
                                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)

                                                    mMiraiMsgFlg = True

                                                    mMsgBoxFlg = True
                                                    emSendCommand = EmSEND_COMMAND.END_COMMAND

                                                Else
                                                    'デバイス時刻問題あり

                                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    MyInvoke(mSetTxtLogDelegate, "* Check time setting. Future date exists.")
                                                    MyInvoke(mSetTxtLogDelegate, "* Current time:" & ComFunc.FormatDateTime(CurrentTime) & ",threshold adding time:" & ComFunc.FormatDateTime(Jikoku))
                                                    MyInvoke(mSetTxtLogDelegate, "* Latest data time:" & ComFunc.FormatDateTime(strLastTime))
                                                    MyInvoke(mSetTxtLogDelegate, "* Process: Set clock screen to BG.")
                                                    MyInvoke(mSetTxtLogDelegate, "****************************************")
                                                    MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                                    If ReadMultipleBlockCalc.ReadData(0) = 1 Then
                                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                                        emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                                                    Else
                                                        emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY
                                                    End If

                                                End If

                                            End If
                                        End If
                                    Else
                                        ' A failed block-4 read: a return-code error retries after
                                        ' 500 ms and a connect error ends in ERROR_STEP. For any
                                        ' other ErrType value emSendCommand is left as it is, so
                                        ' the same read is sent again.
                                        Select Case ReadMultipleBlockCalc.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY

                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(ReadMultipleBlockCalc.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select
                                    End If

                                ' The write steps share one pattern: a successful write moves to
                                ' the next step, a return-code error resends the same write, and a
                                ' connect error logs the status and ends in ERROR_STEP. This one
                                ' follows the DEVICE_ONLY write to block 4 and leads to the
                                ' checksum for GMN_HYOJI_SHIJI.
                                Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.RF_HOST_ONLY, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                ' Start-instruction chain: block 4 DEVICE_ONLY, then the checksum
                                ' for START_SHIJI, the three date-time writes and finally block 4
                                ' EEPROM_ACCESS_OK.
                                Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.RF_HOST_ONLY, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select
                                    End If

                                ' Checksum for GMN_HYOJI_SHIJI accepted; the time-set info value
                                ' itself is written next, to block 1970.
                                Case EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_SUM01, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_TIME_SET_INFO
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                Case EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.CHECK_SUM02, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME01
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_CHECK_SUM_START_SHIJI
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                ' After block 1970 holds GMN_HYOJI_SHIJI, block 4 is written with
                                ' EEPROM_ACCESS_OK.
                                Case EmSEND_COMMAND.UPDATE_TIME_SET_INFO
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.TIME_SET_INFO01, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_TIME_SET_INFO
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                ' Last write of both chains; success sets mMsgBoxFlg so
                                ' END_COMMAND reports completion, and a 2 s pause comes before the
                                ' next STX.
                                Case EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.RF_EEPROM, True)
                                        mMsgBoxFlg = True
                                        emSendCommand = EmSEND_COMMAND.END_COMMAND
                                        Thread.Sleep(2000)
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                ' A successful first date-time write goes straight on to the day
                                ' and time write to block 1971.
                                Case EmSEND_COMMAND.UPDATE_DATETIME01
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME02
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME01
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                Case EmSEND_COMMAND.UPDATE_DATETIME02
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.TIME_SET02, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME03
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME02
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                Case EmSEND_COMMAND.UPDATE_DATETIME03
                                    WriteSingleBlock = New RecvWriteSingleBlock

                                    WriteSingleBlock.SetRecvData(mReceiveData)

                                    If WriteSingleBlock.ResponseFlg Then
                                        MyInvoke(mUpdateChkStatusDelegate, STATUS_KOUMOKU.TIME_SET_INFO02, True)
                                        emSendCommand = EmSEND_COMMAND.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                                    Else

                                        Select Case WriteSingleBlock.ErrType
                                            Case RecvDataBlock.em_ErrType.RETURN_CODE_TYPE
                                                emSendCommand = EmSEND_COMMAND.UPDATE_DATETIME03
                                            Case RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE
                                                AddErroLog_ConnectErrType(WriteSingleBlock.ErrStatus)
                                                mMsgBoxFlg = True
                                                emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        End Select

                                    End If

                                ' ERROR_STEP: the error buzzer and message come once per run
                                ' through mMsgBoxFlg, and the message depends on whether the port
                                ' is still open. The reply to the inventory sent for this step
                                ' then decides: a device still present keeps the run here, about
                                ' one second per round, and its removal returns to INVENTORY for
                                ' the next device.
                                Case EmSEND_COMMAND.ERROR_STEP
                                    If mMsgBoxFlg Then
                                        If IsBuzzarOnErrDisconnected() Then
                                            SetBuzzarVol()
                                            PlaySound()
                                            Thread.Sleep(200)
                                            PlaySound()
                                            SetDefaultVol()
                                        End If


                                        If ComPort.IsOpen Then
                                            MyMsgBox("Unable to obtain measurement data." & ControlChars.NewLine & "Measuring devices away from the card reader, please hold to the leader again.", MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                                        Else
                                            MyMsgBox("Card reader is not recognized." & ControlChars.NewLine & "To check if the card reader is connected from the measuring device, please place reader.", MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
                                        End If
                                        mMsgBoxFlg = False
                                    End If

                                    InventoryClass = New RecvInventory
                                    InventoryClass.SetRecvData(mReceiveData)
                                    If InventoryClass.ResponseFlg Then
                                        emSendCommand = EmSEND_COMMAND.ERROR_STEP
                                        Thread.Sleep(1000)
                                    Else
                                        MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        MyInvoke(mSetTxtLogDelegate, "* PocketChemBG import standby starts again.")
                                        MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        emSendCommand = EmSEND_COMMAND.INVENTORY
                                        Thread.Sleep(1000)
                                    End If

                                Case EmSEND_COMMAND.END_COMMAND
                                    ' END_COMMAND works the same way: buzzer, messages and,
                                    ' outside SVMODE, the tray balloon come once, then the run
                                    ' waits here until the device is taken off the reader.
                                    If mMsgBoxFlg Then

                                        MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        MyInvoke(mSetTxtLogDelegate, "* End of import")
                                        MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        If IsBuzzarOnDisconnected() Then
                                            SetBuzzarVol()
                                            PlaySound()
                                            Thread.Sleep(400)
                                            PlaySound()
                                            Thread.Sleep(400)
                                            PlaySound()
                                            SetDefaultVol()
                                        End If

                                        ' SVMODE shows a message only for a future device clock;
                                        ' other modes always show one, choosing between no data
                                        ' (mMeasDataCount 0), future clock and plain completion.
                                        If getIniPGMode() = ComDef.PG_MODE.SVMODE Then

                                            If mMiraiMsgFlg Then
                                                MyMsgBox("Measurement data is obtained." & ControlChars.NewLine & "Date and time of the measurement device setting is in the future. Verify the date and time of the measurement device.", MsgBoxStyle.OkOnly, "Obtaining of measurement data is completed.")
                                            End If

                                        Else
                                            If mMeasDataCount = 0 Then
                                                MyMsgBox("Measurement data does not exist." & ControlChars.NewLine & "Measuring devices away from the reader.", MsgBoxStyle.OkOnly, "No measurement data")
                                            Else
                                                If mMiraiMsgFlg Then
                                                    MyMsgBox("Measurement data is obtained." & ControlChars.NewLine & "Date and time of the measurement device setting is in the future. Verify the date and time of the measurement device.", MsgBoxStyle.OkOnly, "Obtaining of measurement data is completed.")
                                                Else
                                                    MyMsgBox("Measurement data is obtained." & ControlChars.NewLine & "Measuring devices away from the reader.", MsgBoxStyle.OkOnly, "Obtaining of measurement data is completed.")
                                                End If
                                            End If

                                            With Notify
                                                .BalloonTipIcon = ToolTipIcon.Info
                                                .BalloonTipTitle = "Information"

                                                ' The balloon shows mCSVListCount, the lines written
                                                ' to the measurement file in this run, with the
                                                ' device serial number, and asks for 3000 ms on
                                                ' screen.
                                                If mCSVListCount = 0 Then
                                                    .BalloonTipText = "Newly imported data does not exist." & ControlChars.NewLine & "S/N:" & mDeviceMemory.mem_kiki_info.SerialNo
                                                Else
                                                    .BalloonTipText = "PocketChemBG data reception process is completed. " & ControlChars.NewLine & mCSVListCount & "  S/N:" & mDeviceMemory.mem_kiki_info.SerialNo
                                                End If
                                                .ShowBalloonTip(3000)
                                            End With
                                        End If


                                        mMsgBoxFlg = False
                                    End If
                                    ' Cleared on every END_COMMAND round, so the future-date
                                    ' message appears only once.
                                    mMiraiMsgFlg = False
                                    InventoryClass = New RecvInventory
                                    InventoryClass.SetRecvData(mReceiveData)
                                    If InventoryClass.ResponseFlg Then
                                        emSendCommand = EmSEND_COMMAND.END_COMMAND
                                        Thread.Sleep(1000)
                                    Else
                                        MyInvoke(mSetTxtLogDelegate, "****************************************")
                                        MyInvoke(mSetTxtLogDelegate, "* PocketChemBG import standby starts again.")
                                        MyInvoke(mSetTxtLogDelegate, "****************************************")

                                        emSendCommand = EmSEND_COMMAND.INVENTORY
                                        Thread.Sleep(1000)
                                    End If


                            End Select

                            ' Common tail for every parsed reply: clear the buffer, wait 500 ms
                            ' before a block-4 retry, and send STX to start the next command in
                            ' SEND_STX.
                            mReceiveDataIndex = 0

                            If emSendCommand = EmSEND_COMMAND.MEAS_DATA_CALC_RETRY Then
                                System.Threading.Thread.Sleep(500)
                            End If
                            SerialSend(STX)
                            emSendMode = EmSEND_MODE.SEND_STX

                    End Select


                Case Else

            End Select

        Catch pEx As Exception
            ' Any exception in this handler ends the run in ERROR_STEP with mMsgBoxFlg False,
            ' since this system-error message replaces the usual one. STX is sent here so the cycle
            ' goes on, and the Finally block restarts only on START.
            If IsBuzzarOnErrDisconnected() Then
                SetBuzzarVol()
                PlaySound()
                Thread.Sleep(200)
                PlaySound()
                SetDefaultVol()
            End If
            emSendCommand = EmSEND_COMMAND.ERROR_STEP
            mMsgBoxFlg = False
            MyMsgBox("System error occurred." & ControlChars.NewLine & "Error details:" & pEx.Message & ControlChars.NewLine & "Measuring devices away from the reader, please hold to the leader again", MsgBoxStyle.OkOnly, "System error occurred.")
            emSendMode = EmSEND_MODE.SEND_STX
            mReceiveDataIndex = 0
            SerialSend(STX)
            Me.MyInvoke(mSetTxtLogDelegate, pEx.Message)
            Norvozo.ComLog.ErrorLogNorvozo(pEx, System.Reflection.MethodBase.GetCurrentMethod)
        Finally
            ' START is set only by the NAK branches; the restart here does not run after the Catch
            ' above, which has already sent STX.
            If emSendCommand = EmSEND_COMMAND.START Then
                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                Me.MyInvoke(mSetTxtLogDelegate, "* ReSTART")
                Me.MyInvoke(mSetTxtLogDelegate, "****************************************")
                emSendMode = EmSEND_MODE.SEND_STX
                emSendCommand = EmSEND_COMMAND.INVENTORY
                mReceiveDataIndex = 0
                SerialSend(STX)
            End If

        End Try


    End Sub

    ''' <summary>
    ''' 受信したデータが正しくテキスト化されているか確認する
    ''' </summary>
    Private Function isDataTextCheck() As Boolean

        ' Frame layout as this check reads it: bytes 2 and 3 hold the data length, low byte first,
        ' the data text starts at byte 4, and the frame ends with a two-byte field and DLE ETX.
        ' The code counts a DLE DLE pair as one byte, both in the data and in the two-byte field,
        ' before comparing lengths.
        Dim slLen As Integer
        Dim slRecvEndPos As Integer
        Dim slDataTextLen As Integer
        Dim slDataText As Integer

        Dim i As Integer

        Try


            ' Fewer than 4 bytes cannot be checked yet; with only a few bytes the lookbacks below
            ' can reach a negative index, and the Catch then also returns False, so the caller
            ' waits for more bytes.
            If mReceiveDataIndex < 4 Then
                Return False
            End If

            ' Only a buffer ending in DLE ETX is a candidate frame.
            If mReceiveData(mReceiveDataIndex - 2) = DLE AndAlso mReceiveData(mReceiveDataIndex - 1) = ETX Then

                ' slRecvEndPos is the length of the two-byte field before DLE ETX once pairs are
                ' counted as sent: 2 with no DLE in it, 3 with one doubled DLE, 4 with both bytes
                ' doubled.
                If mReceiveData(mReceiveDataIndex - 3) = DLE Then
                    If mReceiveData(mReceiveDataIndex - 5) = DLE Then
                        slRecvEndPos = 4
                    Else
                        slRecvEndPos = 3
                    End If
                Else
                    If mReceiveData(mReceiveDataIndex - 4) = DLE Then
                        slRecvEndPos = 3
                    Else
                        slRecvEndPos = 2
                    End If
                End If

                'データテキスト長
                slLen = mReceiveData(3) * 256 + mReceiveData(2)

                'データ長
                slDataText = mReceiveDataIndex - (6 + slRecvEndPos)

                'DLEの数
                slDataTextLen = 0

                ' slLen comes from bytes 2 and 3 (0x05 then 0x01 gives 261). slDataText is the
                ' count of bytes from byte 4 up to the trailing field: total minus 4 header bytes,
                ' minus slRecvEndPos, minus DLE ETX. The loop counts DLE DLE pairs in that range,
                ' skipping the second byte of each pair.
                For i = 0 To slDataText - 2
                    If mReceiveData(i + 4) = DLE AndAlso mReceiveData(i + 5) = DLE Then
                        slDataTextLen += 1
                        i += 1
                    End If
                Next

                ' Example: an 18-byte frame with no doubled DLE in its trailer has slDataText 10;
                ' it is complete when the length field says 10, or says 9 with one DLE DLE pair in
                ' the data.
                If slDataText = slLen + slDataTextLen Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Err Status・Connect Errorの種類をログに追加する
    ''' </summary>
    Private Sub AddErroLog_ConnectErrType(ByVal ErrStatus As Byte)
        ' Only statuses 1 to 3 have a description; any other value logs the error line with no
        ' STATUS line.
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

        End Try
    End Sub

    ''' <summary>
    ''' ログに送信データを表示する
    ''' </summary>
    Private Sub AddSendLog(ByVal senddt() As Byte)
        ' Logs one line: a timestamp with milliseconds, [send], then each byte, with STX, ETX, DLE
        ' and NAK named and every other byte as two hex digits. Bytes are labelled by value alone,
        ' so a data byte equal to 0x10 also shows as DLE.
        Dim strSend As StringBuilder
        Dim i As Integer

        Try
            strSend = New StringBuilder

            strSend.Append(Format(Date.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            strSend.Append(" [send]")
            For i = 0 To senddt.Length - 1
                Select Case senddt(i)
                    Case CByte(STX)
                        strSend.Append(" <STX:0x02>")
                    Case CByte(ETX)
                        strSend.Append(" <ETX:0x03>")
                    Case CByte(DLE)
                        strSend.Append(" <DLE:0x10>")
                    Case CByte(NAK)
                        strSend.Append(" <NAK:0x15>")
                    Case Else
                        strSend.Append(" " & Hex(senddt(i)).PadLeft(2, "0"))
                End Select
            Next i
            Me.MyInvoke(mSetTxtLogDelegate, strSend.ToString())
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    '''  ログに受信データを表示する
    ''' </summary>
    Private Sub AddRecvLog(ByVal recvdt() As Byte)

        ' Same layout as AddSendLog, marked [recv]; it is called with only the bytes of the
        ' current read, not the whole buffer.
        Dim strSend As StringBuilder
        Dim i As Integer

        Try
            strSend = New StringBuilder

            strSend.Append(Format(Date.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            strSend.Append(" [recv]")
            For i = 0 To recvdt.Length - 1
                Select Case recvdt(i)
                    Case CByte(STX)
                        strSend.Append(" <STX:0x02>")
                    Case CByte(ETX)
                        strSend.Append(" <ETX:0x03>")
                    Case CByte(DLE)
                        strSend.Append(" <DLE:0x10>")
                    Case CByte(NAK)
                        strSend.Append(" <NAK:0x15>")
                    Case Else
                        strSend.Append(" " & Hex(recvdt(i)).PadLeft(2, "0"))
                End Select
            Next i
            Me.MyInvoke(mSetTxtLogDelegate, strSend.ToString())
        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Every serial write goes through here so that it is logged. A failed write, for example on a
    ''' closed port, is only logged, so callers and the state machine carry on as if it had been
    ''' sent.
    ''' </summary>
    Private Sub SerialSend(ByVal senddt() As Byte)


        Try
            ComPort.Write(senddt, 0, senddt.Length)
            AddSendLog(senddt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Single-byte overload used for the STX, DLE and ETX control bytes.
    ''' </summary>
    Private Sub SerialSend(ByVal senddt As Byte)

        Try
            Dim Ag(0) As Byte
            Ag(0) = senddt
            SerialSend(Ag)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Each command method builds its command object and writes its SendByteDt as it is; the
    ''' SEND_STX branch adds DLE and ETX after it.
    ''' </summary>
    Private Sub Inventory()

        Dim SendByte As CommandInventory

        Try

            SendByte = New CommandInventory()
            SerialSend(SendByte.SendByteDt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    Private Sub PresentPassword()

        Dim PresentPassword As CommandPresentPassword

        Try

            PresentPassword = New CommandPresentPassword()
            SerialSend(PresentPassword.SendByteDt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The header read is addressed in bytes, not blocks: 80 bytes from byte 0.
    ''' </summary>
    Private Sub HeaderRead()

        Dim ReadMultipleBlock As CommandReadMultipleBlock

        Try

            ReadMultipleBlock = New CommandReadMultipleBlock
            ReadMultipleBlock.ByteIndex = 0
            ReadMultipleBlock.ByteSuu = 80
            SerialSend(ReadMultipleBlock.SendByteDt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' GetNewData and GetMeasData send the same read, 32 blocks starting at block NowMemoryMapIndex
    ''' × 32; they differ only in which step parses the reply. NowMemoryMapIndex 2 gives blocks 64
    ''' to 95.
    ''' </summary>
    Private Sub GetNewData()

        Dim ReadMultipleBlock As CommandReadMultipleBlock

        Try

            ReadMultipleBlock = New CommandReadMultipleBlock
            ReadMultipleBlock.BlockNo = mDeviceMemory.NowMemoryMapIndex * 32    'Header:64bite=2Block
            ReadMultipleBlock.BlockSuu = 32                         'HeaderNo
            SerialSend(ReadMultipleBlock.SendByteDt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same request as GetNewData; the GET_MEAS_DATA step parses its reply.
    ''' </summary>
    Private Sub GetMeasData()

        Dim ReadMultipleBlock As CommandReadMultipleBlock

        Try

            ReadMultipleBlock = New CommandReadMultipleBlock
            ReadMultipleBlock.BlockNo = mDeviceMemory.NowMemoryMapIndex * 32    'Header:64bite=2Block
            ReadMultipleBlock.BlockSuu = 32                         'HeaderNo
            SerialSend(ReadMultipleBlock.SendByteDt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the single block 4, the block UpdateRFControlHostSide writes; MEAS_DATA_CALC checks
    ''' its byte 0.
    ''' </summary>
    Private Sub GetMeasCalc()

        Dim ReadMultipleBlock As CommandReadMultipleBlock

        Try

            Dim Addr As Integer

            Addr = 4

            ReadMultipleBlock = New CommandReadMultipleBlock
            ReadMultipleBlock.BlockNo = Addr   'Header:64bite=2Block
            ReadMultipleBlock.BlockSuu = 1                         'HeaderNo
            SerialSend(ReadMultipleBlock.SendByteDt)

        Catch ex As Exception
            Me.MyInvoke(mSetTxtLogDelegate, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes block 1970: bytes 0 and 1 take LowerValue and UpperValue of the time-set info value,
    ''' bytes 2 and 3 the year and month passed in. On an exception nothing is sent and only the SV
    ''' error log records it.
    ''' </summary>
    Private Sub UpdateMemMotionControlTimeSetInfo(ByVal TimeSetInfoValue As MemMotionControl.TIME_SET_INFO, ByVal Year As Byte, ByVal Month As Byte)

        Dim WriteSingleBlock As CommandWriteSingleBlock
        Dim BlockNo As Integer
        Dim DataBuff(3) As Byte

        Try
            BlockNo = 1970

            DataBuff(0) = LowerValue(TimeSetInfoValue)
            DataBuff(1) = UpperValue(TimeSetInfoValue)

            DataBuff(2) = Year
            DataBuff(3) = Month

            WriteSingleBlock = New CommandWriteSingleBlock
            WriteSingleBlock.BlockNo = BlockNo
            WriteSingleBlock.WriteData = DataBuff
            SerialSend(WriteSingleBlock.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same four bytes for block 1970 as UpdateMemMotionControlTimeSetInfo; the
    ''' UPDATE_DATETIME01 step calls it with GMN_HYOJI.
    ''' </summary>
    Private Sub UpdateTime01(ByVal TimeSetInfoValue As MemMotionControl.TIME_SET_INFO, ByVal Year As Byte, ByVal Month As Byte)

        Dim WriteSingleBlock As CommandWriteSingleBlock
        Dim BlockNo As Integer
        Dim DataBuff(3) As Byte

        Try
            BlockNo = 1970

            DataBuff(0) = LowerValue(TimeSetInfoValue)
            DataBuff(1) = UpperValue(TimeSetInfoValue)
            DataBuff(2) = Year
            DataBuff(3) = Month


            WriteSingleBlock = New CommandWriteSingleBlock
            WriteSingleBlock.BlockNo = BlockNo
            WriteSingleBlock.WriteData = DataBuff
            SerialSend(WriteSingleBlock.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Writes block 1971 with day, hour, minute and second, one byte each, in that order.
    ''' </summary>
    Private Sub UpdateTime02(ByVal Day As Byte, ByVal Hour As Byte, ByVal Min As Byte, ByVal Second As Byte)

        Dim WriteSingleBlock As CommandWriteSingleBlock
        Dim BlockNo As Integer
        Dim DataBuff(3) As Byte

        Try
            BlockNo = 1971

            DataBuff(0) = Day
            DataBuff(1) = Hour
            DataBuff(2) = Min
            DataBuff(3) = Second

            WriteSingleBlock = New CommandWriteSingleBlock
            WriteSingleBlock.BlockNo = BlockNo
            WriteSingleBlock.WriteData = DataBuff
            SerialSend(WriteSingleBlock.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Writes block 4 with the host-side value in byte 0 and zeros in bytes 1 to 3; HostSideValue
    ''' is narrowed to a Byte, so it must lie in 0 to 255.
    ''' </summary>
    Private Sub UpdateRFControlHostSide(ByVal HostSideValue As MemRFControl.HOST_SIDE)

        Dim WriteSingleBlock As CommandWriteSingleBlock
        Dim BlockNo As Integer
        Dim DataBuff(3) As Byte

        Try
            BlockNo = 4

            DataBuff(0) = HostSideValue
            DataBuff(1) = 0
            DataBuff(2) = 0
            DataBuff(3) = 0

            WriteSingleBlock = New CommandWriteSingleBlock
            WriteSingleBlock.BlockNo = BlockNo
            WriteSingleBlock.WriteData = DataBuff
            SerialSend(WriteSingleBlock.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through mResetGUIDelegate. The new DeviceMemory drops all data of the
    ''' previous device, and the status and count labels are cleared, while prgStep and the log keep
    ''' their contents.
    ''' </summary>
    Private Sub ResetGUI()
        Try
            mDeviceMemory = New DeviceMemory

            mDeviceMemory.ResetRecvData()

            lblStatus.Text = ""
            lblDataKensuu.Text = ""
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the last uploaded measurement sequence stored for this device serial number in the
    ''' current mode's database, or -1 when none is known.
    ''' </summary>
    Private Function GetDBReadIndex(ByVal SerialNO As String) As Integer

        If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
            Return GetDBReadIndexSVMode(SerialNO)
        Else
            Return GetDBReadIndexNorvozoMode(SerialNO)
        End If

    End Function

    ''' <summary>
    ''' Looks up PGRFIDDIFFMAS by SERIALNO, with single quotes doubled inside the literal, and reads
    ''' only the first row. -1 is returned for no row, a null or empty LASTMEASSEQ, a non-numeric
    ''' value (Integer.Parse throws) or any database error. The Finally disconnects even after the
    ''' Return statements.
    ''' </summary>
    Private Function GetDBReadIndexNorvozoMode(ByVal SerialNO As String) As Integer
        Dim db As Norvozo.DBCommon
        Dim retcode As Integer = 0
        Dim Sql As String = ""
        Dim ds As DataTable

        db = Nothing
        Try
            'Open database
            db = New Norvozo.DBCommon
            db.Connect()
            'Get Results (GL)
            Sql = "SELECT * FROM PGRFIDDIFFMAS WHERE SERIALNO ='" & Replace(SerialNO, "'", "''") & "'"

            ds = db.GetDataTable(Sql)
            If ds.Rows.Count = 0 Then
                Return -1
            End If

            If IsDBNull(ds.Rows(0)("LASTMEASSEQ")) Then
                Return -1
            Else
                If ds.Rows(0)("LASTMEASSEQ") <> "" Then
                    Return Integer.Parse(ds.Rows(0)("LASTMEASSEQ"))
                End If
                Return -1

            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Return -1
        Finally
            If Not IsNothing(db) Then
                'disconnect
                db.Disconnect()
                db = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same rules as GetDBReadIndexNorvozoMode, against INF_POCT_DEVICE.SERIAL_NO and LAST_MEAS_SEQ
    ''' through Common.DBCommon.
    ''' </summary>
    Private Function GetDBReadIndexSVMode(ByVal SerialNO As String) As Integer
        Dim db As Common.DBCommon
        Dim retcode As Integer = 0
        Dim Sql As String = ""
        Dim ds As DataTable

        db = Nothing
        Try
            'Open database
            db = New Common.DBCommon
            db.Connect()
            'Get Results 
            Sql = "SELECT * FROM INF_POCT_DEVICE WHERE SERIAL_NO ='" & Replace(SerialNO, "'", "''") & "'"

            ds = db.GetDataTable(Sql)
            If ds.Rows.Count = 0 Then
                Return -1
            End If

            If IsDBNull(ds.Rows(0)("LAST_MEAS_SEQ")) Then
                Return -1
            Else
                If ds.Rows(0)("LAST_MEAS_SEQ") <> "" Then
                    Return Integer.Parse(ds.Rows(0)("LAST_MEAS_SEQ"))
                End If
                Return -1

            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Return -1
        Finally
            If Not IsNothing(db) Then
                'disconnect
                db.Disconnect()
                db = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' PreUpdateTimeSetInfo is called with the target value before CalcCheckSum; the checksum goes
    ''' to block 1995 one step before that value itself is written to block 1970.
    ''' </summary>
    Private Sub UpdateCheckSumGmnHyojiShiji()
        Try
            Dim BlockNo As Integer
            Dim DataBuff(3) As Byte
            Dim CheckSum As Integer

            mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI)

            CheckSum = mDeviceMemory.mem_motion_control.CalcCheckSum()

            BlockNo = 1995

            ' Bytes 0 and 1 take LowerValue and UpperValue of the checksum; bytes 2 and 3 are
            ' zero.
            DataBuff(0) = LowerValue(CheckSum)
            DataBuff(1) = UpperValue(CheckSum)

            DataBuff(2) = 0
            DataBuff(3) = 0

            Dim WriteSingleBlock As CommandWriteSingleBlock = New CommandWriteSingleBlock
            WriteSingleBlock.BlockNo = BlockNo
            WriteSingleBlock.WriteData = DataBuff
            SerialSend(WriteSingleBlock.SendByteDt)

        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Same as UpdateCheckSumGmnHyojiShiji but for START_SHIJI, whose value reaches block 1970 at
    ''' UPDATE_DATETIME03.
    ''' </summary>
    Private Sub UpdateCheckSumStartShiji()
        Try

            Dim BlockNo As Integer
            Dim DataBuff(3) As Byte
            Dim CheckSum As Integer

            mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI)

            CheckSum = mDeviceMemory.mem_motion_control.CalcCheckSum()

            BlockNo = 1995

            DataBuff(0) = LowerValue(CheckSum)
            DataBuff(1) = UpperValue(CheckSum)

            DataBuff(2) = 0
            DataBuff(3) = 0

            Dim WriteSingleBlock As CommandWriteSingleBlock = New CommandWriteSingleBlock
            WriteSingleBlock.BlockNo = BlockNo
            WriteSingleBlock.WriteData = DataBuff
            SerialSend(WriteSingleBlock.SendByteDt)
        Catch ex As Exception
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for mTimTimeout, raised on a thread-pool thread when no serial bytes have come for
    ''' 10 s. It sounds the error buzzer if enabled, shows the failure message matching the port
    ''' state, and restarts the exchange from INVENTORY.
    ''' </summary>
    Public Sub mTimTimeout_Timer(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            If IsBuzzarOnErrDisconnected() Then
                SetBuzzarVol()
                PlaySound()
                Thread.Sleep(200)
                PlaySound()
                SetDefaultVol()
            End If

            MyInvoke(mSetTxtLogDelegate, "****************************************")
            MyInvoke(mSetTxtLogDelegate, "* Timeout                         *")
            MyInvoke(mSetTxtLogDelegate, "****************************************")

            If ComPort.IsOpen Then
                MyMsgBox("Unable to obtain measurement data." & ControlChars.NewLine & "Measuring devices away from the card reader, please hold to the leader again.", MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
            Else
                MyMsgBox("Card reader is not recognized." & ControlChars.NewLine & "To check if the card reader is connected from the measuring device, please place reader.", MsgBoxStyle.OkOnly, "Unable to obtain measurement data")
            End If

            ' The timer stays off until the next received byte enables it; if the reader never
            ' answers this STX, no further timeout follows.
            mTimTimeout.Enabled = False
            emSendMode = EmSEND_MODE.SEND_STX
            emSendCommand = EmSEND_COMMAND.INVENTORY
            mReceiveDataIndex = 0
            SerialSend(STX)
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the current volume and mute, then sets the volume from the BuzzarVol setting and
    ''' unmutes. A non-numeric setting saves the state without changing it, so SetDefaultVol puts
    ''' back the same values.
    ''' </summary>
    Private Sub SetBuzzarVol()
        Dim Vol As Integer

        Try
            'xmlファイルより設定値を取得
            Dim sTemp As String
            sTemp = PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "BuzzarVol")

            'Return only numbers
            If IsNumeric(sTemp) = False Then
                'Only pass
                Using myAudio As New CAEndpointVolume
                    def_mute = myAudio.Mute
                    def_volume = myAudio.MasterVolume
                End Using
                Exit Sub
            End If
            Vol = Integer.Parse(sTemp)

            '0-100
            If Vol < 0 Then
                ' Clamped to 0 to 100: 150 becomes 100 and -5 becomes 0.
                Vol = 0
            End If
            If Vol > 100 Then
                Vol = 100
            End If
            Using myAudio As New CAEndpointVolume
                def_mute = myAudio.Mute
                def_volume = myAudio.MasterVolume

                ' The setting is scaled by 100: 75 becomes 0.75.
                myAudio.MasterVolume = Vol / 100.0F
                myAudio.Mute = False
                System.Threading.Thread.Sleep(100)

            End Using

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Waits 500 ms after the caller's PlaySound, then puts back the volume and mute saved by
    ''' SetBuzzarVol.
    ''' </summary>
    Private Sub SetDefaultVol()
        Try
            System.Threading.Thread.Sleep(500)
            Using myAudio As New CAEndpointVolume
                myAudio.MasterVolume = def_volume
                myAudio.Mute = def_mute

            End Using

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    Private Sub menuSetting_Click(sender As Object, e As EventArgs) Handles menuSetting.Click

        Try
            ' frmGLSetting is shown as a modal dialog through its default instance; any exception
            ' is ignored.
            frmGLSetting.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each IsBuzzar function reads its setting on every call, and any non-zero value turns that
    ''' sound on: one beep on connect, three at the end of a run, two on errors and timeouts.
    ''' </summary>
    Private Function IsBuzzarOnConnected() As Boolean
        If getIniBuzzarOnConnected() <> 0 Then
            Return True
        End If
        Return False
    End Function

    Private Function IsBuzzarOnDisconnected() As Boolean
        If getIniBuzzarOnDisconnected() <> 0 Then
            Return True
        End If
        Return False
    End Function

    Private Function IsBuzzarOnErrDisconnected() As Boolean
        If getIniBuzzarOnErrDisconnected() <> 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same non-zero rule for the connection log that SetTxtLog writes to file.
    ''' </summary>
    Private Function IsConnLogMode() As Boolean
        If getIniConnLogMode() <> 0 Then
            Return True
        End If
        Return False
    End Function

    Private Sub menuHelpVersion_Click(sender As Object, e As EventArgs) Handles menuHelpVersion.Click
        Try
            Dim title As String = Me.Text
            ' Shows the assembly version in a message box titled with the window's caption.
            Dim Mes As String = "Version:" & My.Application.Info.Version.ToString

            MsgBox(Mes, MsgBoxStyle.Information, title)
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            SV.ComLog.ErrorLogSV(ex, System.Reflection.MethodBase.GetCurrentMethod)
        End Try

    End Sub

    ''' <summary>
    ''' Posts a delegate to the UI thread with BeginInvoke and returns at once, so log and status
    ''' updates from serial, socket and timer threads run later, in the order posted. BeginInvoke
    ''' needs the form's window handle, which exists from Load on.
    ''' </summary>
    Public Sub MyInvoke(ByVal method As [Delegate], ByVal ParamArray args() As Object)
        Me.BeginInvoke(method, args)
    End Sub
End Class
