' Keeps a tray window that finds a USB serial card reader and exchanges commands with a measuring
' device on it, reading header and measurement memory, writing data files and checking or
' rewriting the device clock. mReceiveMode names the awaited reply. ComPort_DataReceived gathers
' bytes into mReceiveData until a reply is complete and picks the next mode, which its Finally
' passes to NextSendCommand to build, send and set mReceiveMode again. Three timers watch the COM
' number, report five seconds of silence and poll the reader after a run. With a port argument the
' window hides and waits on a socket link for UNLOAD.
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports GarroVan.Norvozo

Public Class frmMainTakaya

#Region "月夜スレッド"
#Region "SocketDecl"
    ''' <summary>
    ''' Per-connection state for the asynchronous TCP receive. It holds the socket, a 1024-byte
    ''' chunk buffer reused for every BeginReceive, and a MemoryStream that gathers chunks until the
    ''' socket has nothing more available. At that point ReceiveDataCallback decodes the stream as
    ''' one message and swaps in a fresh one.
    ''' </summary>
    Private Class AsyncStateObject
        Public Socket As System.Net.Sockets.Socket
        Public ReceiveBuffer As Byte()
        Public ReceivedData As IO.MemoryStream
        Public Sub New(ByVal soc As Net.Sockets.Socket)
            Socket = soc
            ReceiveBuffer = New Byte(1023) {}
            ReceivedData = New IO.MemoryStream()
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Set only by EndProcess. While it is False, a user close just hides the window to the tray,
    ''' so this flag is what lets the form really close.
    ''' </summary>
    Private isEndByContextMenu As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so that ClientClassUDP_CommandReceivedEvent can handle its event. It is
    ''' assigned only in the NORVOZO52UPPER branch of InitSocket and otherwise stays Nothing, which
    ''' EndProcess checks.
    ''' </summary>
    Private WithEvents ClientClassUDP As ClsUDP
    ''' <summary>
    ''' Assigned only in the NORVOZO51 branch of InitSocket. EndProcess closes it when it reports a
    ''' connected client.
    ''' </summary>
    Private ClientClass As clsSocket

#Region "定数定義"
    ''' <summary>
    ''' 通常表示モードの時のウィンドウ幅を定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Const WINDOW_NORMAL_MODE_WIDTH As Integer = 344
    ''' <summary>
    ''' ワイド表示モードの時のウィンドウ幅を定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Const WINDOW_WIDE_MODE_WIDTH As Integer = 344

    ''' <summary>
    ''' 通常表示モードの時のウィンドウ高さを定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Const WINDOW_NORMAL_MODE_HEIGHT As Integer = 152
    ''' <summary>
    ''' ワイド表示モードの時のウィンドウ高さを定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Const WINDOW_WIDE_MODE_HEIGHT As Integer = 400
#End Region


    Dim txtLog
    ''' <summary>
    ''' Both are System.Timers timers created in InitForm, so their Elapsed handlers run on pool
    ''' threads and reach the UI through Me.Invoke. mTimTimeout fires after five seconds with no
    ''' serial reception, and mWaitReset ticks every second after a run ends or fails.
    ''' </summary>
    Private mTimTimeout As Timers.Timer
    Private mWaitReset As Timers.Timer
    ''' <summary>
    ''' Queue of modes to move to after each acknowledged LED command. It is filled when continuous
    ''' inventory is confirmed and when a tag read arrives, and the LED case in ComPort_DataReceived
    ''' takes the head entry on each ACK.
    ''' </summary>
    Private NextSendCommandModeArray As List(Of ComFunc.SERIAL_RECEIVE_MODE)

    ''' <summary>
    ''' Delegates for Me.Invoke, so that code on the serial, socket and timer threads can update
    ''' controls on the UI thread. InitForm creates them before InitSocket because socket callbacks
    ''' log through mSetTxtLogDelegate.
    ''' </summary>
    Public mSetTxtLogDelegate As SetTxtLogDelegate
    Public mUpdateChkStatusDelegate As UpdateChkStatusDelegate
    Public mResetGUIDelegate As ResetGUIDelegate
    Public mFrmMessageShowDelegate As FrmMessageShowDelegate 'メッセージを出力するためのデリゲート

    '月夜用UDP送信用
    Dim client As System.Net.Sockets.Socket = Nothing
    ''' <summary>
    ''' Command-line arguments, whose second element, when present, becomes _serverPort. An empty
    ''' _serverPort means the window runs visibly with no socket, while any value hides the window
    ''' and opens the link chosen in InitSocket.
    ''' </summary>
    Dim Cmds() As String = Nothing
    Dim _serverPort As String = ""

    ''' <summary>
    ''' Reader COM number found by the latest check and the one handled before it, where -1 means no
    ''' reader. InitForm starts the previous value at -2 so the first check always counts as a
    ''' change.
    ''' </summary>
    Private mComPortNo As Integer
    Private mPrevComPortNo As Integer
    Private Const TOOL_COM_PORT_TEXT_CONNECT As String = "Reader: Connecting"
    Private Const TOOL_COM_PORT_TEXT_DISCONNECT As String = "Reader: Disconnecting"

#Region "リーダとの連携"
    'OK,NACK,EXTKより送られてくるデータ
    Private mReceiveMode As ComFunc.SERIAL_RECEIVE_MODE
    ''' <summary>
    ''' Parsed image of the device memory for the current run. ResetGUI replaces it with a new
    ''' instance each time a tag read arrives, so records from one run do not carry into the next.
    ''' </summary>
    Private mDeviceMemory As DeviceMemory
    ''' <summary>
    ''' Holds one reply as it arrives in pieces. The array has 1001 elements and mReceiveDataIndex
    ''' counts the valid bytes; NextSendCommand sets that count back to 0 whenever it moves to a new
    ''' mode. A reply longer than the array makes Array.Copy throw, and ComPort_DataReceived turns
    ''' that into ERROR_STEP.
    ''' </summary>
    Private mReceiveData(1000) As Byte
    Private mReceiveDataIndex As Integer
    ''' <summary>
    ''' mLoopBuffer is the retry count for RESET_TO_READY and PRESENT_SECTOR_PASSWORD, and the third
    ''' failure moves to ERROR_STEP. mNAKLoopCounter counts complete NAK replies in a row in any
    ''' mode and is cleared by any chunk that is not NAK.
    ''' </summary>
    Private mLoopBuffer As Integer
    Private mNAKLoopCounter As Integer
    ''' <summary>
    ''' mMeasDataCount is the record count chosen in NEW_DATA_CALC and selects the END_STEP message.
    ''' mCSVListCount is the number of CSV lines written and selects the balloon text.
    ''' </summary>
    Private mMeasDataCount As Integer
    Private mCSVListCount As Integer

    ''' <summary>
    ''' Signatures matching SetTxtLog, UpdateChkStatus, ResetGUI and FrmMessageShow, so the delegate
    ''' fields above can be passed to Me.Invoke.
    ''' </summary>
    Public Delegate Sub SetTxtLogDelegate(ByVal Value As String)
    Public Delegate Sub UpdateChkStatusDelegate(ByVal UpdateKoumoku As ComFunc.STATUS_KOUMOKU, ByVal value As Object)
    Public Delegate Sub ResetGUIDelegate()
    Public Delegate Sub FrmMessageShowDelegate(ByVal Mess As String) 'メッセージ出力デリゲートで使用する表示処理

#End Region

#Region "リーダーのCOMPORT監視処理"


    ''' <summary>
    ''' Runs on the UI thread from the forms timer enabled in InitForm, and acts only when the
    ''' reader COM number differs from the last one seen. When the reader is lost it closes the
    ''' port. On a new number it reopens the port and starts the three-step reader port setup, whose
    ''' later steps are driven by ComPort_DataReceived.
    ''' </summary>
    Private Sub timCheckPort_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timCheckPort.Tick
        Try
            mComPortNo = Me.GetPortNo
            If mComPortNo < 0 Then
                ' Example: with no reader on the first tick, -1 differs from the starting -2, so
                ' the status text is set once; later ticks that still find -1 return here.
                If mPrevComPortNo = mComPortNo Then Exit Sub ' COMポート番号に変更がない為、処理を行わない
                mPrevComPortNo = mComPortNo
                toolComPort.Text = TOOL_COM_PORT_TEXT_DISCONNECT
                If Me.ComPort.IsOpen Then
                    Me.ComPort.Close()
                End If
            Else
                If mPrevComPortNo = mComPortNo Then Exit Sub ' COMポート番号に変更がない為、処理を行わない
                mPrevComPortNo = mComPortNo
                toolComPort.Text = "Reader: Connecting(COM" & mComPortNo & ")"

                ComPort.PortName = "COM" & mComPortNo
                If ComPort.IsOpen = True Then
                    ComPort.Close()
                    System.Threading.Thread.Sleep(1000)
                End If
                ' ReaderPortInit sends the first setup command as soon as the port is open. Its
                ' reply arrives through ComPort_DataReceived with mReceiveMode at
                ' READER_PORT_INIT1.
                ComPort.Open()

                mDeviceMemory.ResetRecvData()
                ReaderPortInit()
            End If
        Catch ex As Exception
            ' Any failure here, including Open on a busy or vanished port, leaves the status as
            ' disconnected, shows a modeless message and logs the error.
            toolComPort.Text = TOOL_COM_PORT_TEXT_DISCONNECT
            Me.MyMsgBox("Unable to open the port COMPORT=" & mComPortNo, MsgBoxStyle.OkOnly, "Reader open failed")
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' Asks WMI, late bound, for plug-and-play entries of a fixed device class whose device ID
    ''' carries the given USB vendor and product IDs and whose name contains '(COM'. Matching names
    ''' are joined with CRLF, so several readers give several lines and an empty string means none.
    ''' </summary>
    Private Function GetUseComNo() As String
        Dim strComputer As String = "."
        Dim colItems As Object
        Dim objWmiService As Object
        Dim colItemsCount As Integer
        GetUseComNo = ""

        ' The '.' machine name targets the local computer.
        objWmiService = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")
        colItems = objWmiService.ExecQuery("Select * from Win32_PNPEntity Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}') and (DeviceID like '%VID_0403%') and (DeviceID like '%PID_6001%') and (Name like '%(COM%)')")
        colItemsCount = colItems.Count
        For Each objItem In colItems
            If GetUseComNo <> "" Then GetUseComNo = GetUseComNo & vbCrLf
            GetUseComNo = GetUseComNo & objItem.Name
        Next
    End Function

    ''' <summary>
    ''' Reads the COM number from the last five characters of the joined names, so when several
    ''' readers match, the last one listed wins. Example: a name ending '(COM5)' gives 'COM5)', and
    ''' removing the brackets and the letters C, O and M leaves 5; '(COM12)' gives 'OM12)' and then
    ''' 12. Text shorter than five characters makes Substring throw. That, like any WMI failure,
    ''' returns -1.
    ''' </summary>
    Private Function GetPortNo() As Integer
        Try
            Dim mText As String = Me.GetUseComNo
            If mText.Length = 0 Then
                ' 検索結果なし
                Return -1 ' 該当なし
            End If
            Dim sResult As String = mText.Substring(mText.Length - 5)
            sResult = sResult.Replace("(", "")
            sResult = sResult.Replace("C", "")
            sResult = sResult.Replace("O", "")
            sResult = sResult.Replace("M", "")
            sResult = sResult.Replace(")", "")
            ' Anything left that is not numeric, such as a name that does not end in a COM
            ' bracket, is treated as no reader.
            If IsNumeric(sResult) Then
                Return CType(sResult, Integer)
            Else
                ' 最後の列が数字でない
                Return -1 ' 該当なし
            End If
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return -1 ' 該当なし
        End Try
    End Function

#End Region

#Region "色々なイベント"
#Region "フォームロード"
    ''' <summary>
    ''' Closing from the window's close box only hides the form, which keeps the program in the
    ''' tray. A close started by EndProcess, or with any other CloseReason such as Windows shutting
    ''' down, removes the tray icon and lets the form close.
    ''' </summary>
    Private Sub frmMainTakaya_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Not isEndByContextMenu Then
                ' インデータメニューを表示
                Me.Visible = False
                ' フォームクループキャンセル
                e.Cancel = True
                Return
            End If
            ' インデータメニューを消す
            Notify.Visible = False
            Notify.Dispose()
            ' Forces a collection after the tray icon is disposed. Exceptions in this handler are
            ' swallowed, so cleanup never blocks closing.
            System.GC.Collect()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Load only calls InitForm. An exception escaping it is swallowed, and the form stays open
    ''' with whatever had been set up.
    ''' </summary>
    Private Sub frmMainTakaya_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.InitForm()
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 画面初期化
    ''' </summary>
    Private Sub InitForm()
        ' The order of steps matters. The Invoke delegates must exist before InitSocket because
        ' socket callbacks use them. ResetGUI creates mDeviceMemory before the port-check timer is
        ' enabled. The tick that opens the port runs on this same UI thread, so it cannot fire
        ' until this method returns, after the two System.Timers timers are wired.
        Try
            Cmds = Environment.GetCommandLineArgs()
            ' 起動時の引数にポート番号指定があればそれを優先する
            If Cmds.Length > 1 Then
                _serverPort = Cmds(1)
            End If

            ' A port argument makes the window start minimized and off the taskbar, and
            ' frmMainTakaya_Shown then hides it fully.
            If _serverPort.Length = 0 Then
                WindowState = FormWindowState.Normal
            Else
                WindowState = FormWindowState.Minimized
                ShowInTaskbar = False
            End If

            mSetTxtLogDelegate = New SetTxtLogDelegate(AddressOf SetTxtLog)
            mUpdateChkStatusDelegate = New UpdateChkStatusDelegate(AddressOf UpdateChkStatus)
            mResetGUIDelegate = New ResetGUIDelegate(AddressOf ResetGUI)
            mFrmMessageShowDelegate = New FrmMessageShowDelegate(AddressOf FrmMessageShow) 'メッセージ出力デリゲート設定
            ' Starting at -2 against -1 makes the first port check see a change even when no
            ' reader is present.
            mPrevComPortNo = -2
            mComPortNo = -1

            '月夜用UDPでのClientクラス生成
            InitSocket()

            ResetGUI()
            timCheckPort.Enabled = True

            'タイムアウト対応
            mTimTimeout = New Timers.Timer
            ' Restarted by every serial reception, so it fires only after five seconds of silence.
            ' AutoReset would repeat it, but the handler's MyMsgBox and ChangeContinuousInventry
            ' both disable it.
            mTimTimeout.Interval = 5000 '5秒でタイムアウト
            mTimTimeout.AutoReset = True
            mTimTimeout.Enabled = False
            AddHandler mTimTimeout.Elapsed, AddressOf mTimTimeout_Timer

            'Reset
            mWaitReset = New Timers.Timer
            ' Enabled by NextSendCommand at END_STEP, at ERROR_STEP and on a model ID mismatch.
            ' Each tick polls the reader until mWaitReset_Timer switches back to continuous
            ' inventory.
            mWaitReset.Interval = 1000 '1秒でタイムアウト
            mWaitReset.AutoReset = True
            mWaitReset.Enabled = False
            AddHandler mWaitReset.Elapsed, AddressOf mWaitReset_Timer
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub
    'mTimeout 5秒応答が無ければ再度計測を促す
    Public Sub mTimTimeout_Timer(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Runs on a thread-pool thread, so all UI work goes through Me.Invoke. After logging, it
        ' may sound the error buzzer and shows a message that depends on whether the port is still
        ' open. It then restarts continuous inventory, which discards any half-received reply and
        ' sets the mode back to CONTINUOUS_INVENTRY_RET.
        Try
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* Timeout                         *")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            If IsBuzzarOnErrDisconnected() Then
                SetBaseCmd_Buzzar(4)
            End If

            If ComPort.IsOpen Then
                MyMsgBox("Unable to obtain measurement data." & vbCrLf & _
                "Measuring devices away from the card reader," & vbCrLf & _
                "please place the blue lamp to illuminate a reader then you again", vbOKOnly, _
                "Unable to obtain measurement data")
            Else
                MyMsgBox("Card reader is not recognized." & vbCrLf & _
                    "To check if the card reader is connected from the measuring device, please place reader.", vbOKOnly, _
                    "Unable to obtain measurement data")
            End If
            ChangeContinuousInventry()
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' ログをTEXTBOXに表示するデリゲートの中身
    ''' </summary>
    ''' <param name="Value">表示するデータ</param>
    ''' <remarks></remarks>
    Private Sub SetTxtLog(ByVal Value As String)
        'ログまわり
        If txtLogDisp.Visible Then
            ' Called only through Me.Invoke, so it runs on the UI thread. Once the box passes 8000
            ' characters the oldest 5000 are dropped, so 8040 characters leave the last 3040; the
            ' cut may fall mid-line.
            txtLogDisp.AppendText(Value + vbCrLf)
            If txtLogDisp.Text.Length > 8000 Then
                txtLogDisp.Text = txtLogDisp.Text.Substring(5000)
            End If
        End If
        If menuLog.Checked Then
            ' With the log menu item checked, every line is also appended to a file in the program
            ' folder named by the yyyyMMdd date, so each day gets its own file.
            Dim fileName As String = Application.StartupPath + "\" + Format(Date.Now, "yyyyMMdd") + "_rfid_log.txt"
            IO.File.AppendAllText(fileName, Value + vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Status欄にデータを表示する処理
    ''' </summary>
    ''' <param name="Value">表示するメッセージ</param>
    ''' <remarks></remarks>
    Private Sub SetStatus(ByVal Value As String)
        lblStatus.Text = Value
    End Sub

    ''' <summary>
    ''' Without a port argument this does nothing. In SVMODE the TCP endpoint uses the first IPv4
    ''' address in this machine's own DNS entry, not loopback, while the NORVOZO51 client is given
    ''' "localhost". A non-numeric argument makes Integer.Parse throw, which is reported in a
    ''' MessageBox.
    ''' </summary>
    Private Sub InitSocket()
        Try
            If _serverPort.Length = 0 Then Return
            Dim hostName As String = "localhost"

            Dim hostAddress As System.Net.IPAddress = Nothing
            ' Takes the first IPv4 address in the order DNS returns for this host. If there is
            ' none, the method returns before creating any client, in every mode including UDP.
            Dim iphe As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName)
            For Each ip As System.Net.IPAddress In iphe.AddressList
                If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                    hostAddress = ip
                    Exit For
                End If
            Next

            If hostAddress Is Nothing Then Return

            Dim localEndPoint As IPEndPoint = New IPEndPoint(hostAddress, Integer.Parse(_serverPort))
            ' The INI mode picks the link. SVMODE connects a raw TCP socket and starts the async
            ' receive loop, whose messages reach SetMode. NORVOZO51 hands the port to clsSocket
            ' with tcpClient_DataArrival as the callback. NORVOZO52UPPER creates ClsUDP on the
            ' port and starts its receive loop, whose commands raise CommandReceivedEvent. Any
            ' other mode opens nothing.
            Select Case ComFunc.getIniPGMode()
                Case ComDef.PG_MODE.SVMODE
                    client = New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                    ' Connect blocks the UI thread during form load until it succeeds or throws,
                    ' and a refusal ends in the message box below.
                    client.Connect(localEndPoint)
                    StartReceive(client)
                Case ComDef.PG_MODE.NORVOZO51
                    'Socket
                    ClientClass = New clsSocket(AddressOf tcpClient_DataArrival)
                    Dim BlnRet As Boolean = ClientClass.pfBlnTcpClientInit(hostName, Integer.Parse(_serverPort))
                    If BlnRet = False Then
                        Exit Sub
                    End If
                Case ComDef.PG_MODE.NORVOZO52UPPER
                    'UDP
                    ClientClassUDP = New ClsUDP(Integer.Parse(_serverPort))
                    ClientClassUDP.ReceiveUDPLoop()
            End Select
        Catch ex As Exception
            MessageBox.Show("InitSocket Error" & ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub
#Region "socket"
    ''' <summary>
    ''' Socketクラス入力側が使用するコールバック ベース側データ受信時の処理定義
    ''' </summary>
    ''' <param name="getData"></param>
    ''' <remarks></remarks>
    Private Sub tcpClient_DataArrival(ByVal getData As String, ByVal intFlg As Integer)
        ' Hands the raw text to pfBln_SetDataCommand, which fills a two-dimensional array. Only
        ' column 0 of each row is read and compared, ignoring case, with UNLOAD. A parse failure
        ' returns silently. EndProcess marshals the close itself, so this callback may run on any
        ' thread.
        Try
            Dim blnRet As Boolean = False
            Dim shtI As Short
            Dim shtJ As Short
            Dim strSendData(,) As String
            Dim strLogData As String
            Dim strResult As String
            blnRet = Norvozo.ComFunc.pfBln_SetDataCommand(getData, strSendData, shtJ)
            If blnRet = False Then
                Exit Sub
            End If

            ' UBound on dimension 1 gives the last row index, so every row is checked. If several
            ' rows say UNLOAD, EndProcess runs once for each of them.
            For shtI = 0 To UBound(strSendData, 1)
                strLogData = strSendData(shtI, 0)
                strResult = strLogData.ToUpper
                If strResult = "UNLOAD" Then
                    'Unload
                    EndProcess()
                End If
            Next


        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' UDPコマンド受信時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClientClassUDP_CommandReceivedEvent() Handles ClientClassUDP.CommandReceivedEvent
        Dim shtI As Short
        Try

            ' Drains every queued command by calling GetUDPCommand until it returns an empty
            ' string. Each command is split on spaces, and any token equal to UNLOAD, in any
            ' letter case, ends the program. Example: 'foo unload' yields 'foo' and 'unload', and
            ' the second token matches.
            Dim strText As String = ClientClassUDP.GetUDPCommand
            Do Until strText = ""
                Dim arrValue As String() = Split(strText, " ")
                For shtI = 0 To UBound(arrValue)
                    Dim up As String = arrValue(shtI).ToUpper
                    If up = "UNLOAD" Then
                        'Unload
                        EndProcess()
                    End If
                Next
                strText = ClientClassUDP.GetUDPCommand
            Loop

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    'Socket
    Private Sub StartReceive(ByVal soc As Socket)
        ' Starts the receive chain. Each completed receive calls ReceiveDataCallback, which queues
        ' the next BeginReceive, so one receive at a time is outstanding per socket.
        Dim input As New AsyncStateObject(soc)
        'Client接続
        soc.BeginReceive(input.ReceiveBuffer, 0, input.ReceiveBuffer.Length, SocketFlags.None, AddressOf ReceiveDataCallback, input)
    End Sub

    'Socket
    Private Sub ReceiveDataCallback(ByVal ar As System.IAsyncResult)
        Try
            ' Runs on an I/O thread. Each chunk is appended to the state's MemoryStream. When the
            ' socket reports no further bytes available, the collected bytes are decoded as UTF-8
            ' and passed to SetMode as one message.
            Dim input As AsyncStateObject = CType(ar.AsyncState, AsyncStateObject)
            Dim EndRes As Integer = 0
            Try
                ' A disposed or failed socket ends the loop. The shared client is closed and
                ' cleared, so EndProcess skips it, and no new receive is queued.
                EndRes = input.Socket.EndReceive(ar)
            Catch ex As ObjectDisposedException
                client.Close()
                client = Nothing
                Me.Invoke(mSetTxtLogDelegate, "Socket client is disconnected. ")
                Return
            Catch ex As SocketException
                client.Close()
                client = Nothing
                Me.Invoke(mSetTxtLogDelegate, "Socket client is forced to disconnect.")
                Return
            End Try

            ' Zero bytes means the remote side closed the connection, so the socket is closed and
            ' the loop ends without calling BeginReceive again.
            If EndRes <= 0 Then
                input.Socket.Close()
            Else
                input.ReceivedData.Write(input.ReceiveBuffer, 0, EndRes)

                If input.Socket.Available = 0 Then
                    'クライアントからのデータを受信し終えたら
                    SetMode(Encoding.UTF8.GetString(input.ReceivedData.ToArray()))
                    'データを受信するためのMemoryStreamを閉じ、
                    '次に備えて、新しいMemoryStreamを用意する
                    input.ReceivedData.Close()
                    input.ReceivedData = New System.IO.MemoryStream()
                End If

                ' Re-arms the receive with the same state object, so any partial message stays in
                ' its stream.
                input.Socket.BeginReceive(input.ReceiveBuffer, 0, input.ReceiveBuffer.Length, SocketFlags.None, AddressOf ReceiveDataCallback, input)
            End If
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, "Error:" & ex.Message & "[" & System.Reflection.MethodBase.GetCurrentMethod().Name & "]")
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 表示処理をUPDATEする
    ''' </summary>
    ''' <param name="UpdateKoumoku">UPDATE項目</param>
    ''' <param name="value">変更理想値</param>
    ''' <remarks></remarks>
    Private Sub UpdateChkStatus(ByVal UpdateKoumoku As ComFunc.STATUS_KOUMOKU, ByVal value As Object)

        ' Runs on the UI thread through mUpdateChkStatusDelegate. For authorization, header read,
        ' data read, file creation and time check, the status text is set only when the value is
        ' True. DATA_COUNT sets the count label and PRG_DATA_READ sets the progress bar. The other
        ' listed items have no action. CType on a value of the wrong type throws, and that is only
        ' logged.
        Try
            Select Case UpdateKoumoku

                Case ComFunc.STATUS_KOUMOKU.PASSWORD_AUTH
                    If CType(value, Boolean) Then SetStatus("Password authorization")
                Case ComFunc.STATUS_KOUMOKU.HEADER_READ
                    If CType(value, Boolean) Then SetStatus("Import header data.")
                Case ComFunc.STATUS_KOUMOKU.DATA_COUNT
                    lblDataKensuu.Text = CType(value, String)
                Case ComFunc.STATUS_KOUMOKU.NEW_DATA_INDEX
                Case ComFunc.STATUS_KOUMOKU.CHK_DATA_READ
                    If CType(value, Boolean) Then SetStatus("Importing data")
                Case ComFunc.STATUS_KOUMOKU.PRG_DATA_READ
                    ' Setting ProgressBar.Value outside the bar's Minimum to Maximum range throws.
                    ' GET_MEAS_DATA passes the next memory map index plus one.
                    prgStep.Value = CType(value, Integer)
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL
                Case ComFunc.STATUS_KOUMOKU.CHK_QC_LOW
                Case ComFunc.STATUS_KOUMOKU.MAKE_FILE
                    If CType(value, Boolean) Then SetStatus("Create file.")
                Case ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU
                    If CType(value, Boolean) Then SetStatus("Check time.")
                Case ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY
                Case ComFunc.STATUS_KOUMOKU.CHECK_SUM01
                Case ComFunc.STATUS_KOUMOKU.TIME_SET_INFO01
                Case ComFunc.STATUS_KOUMOKU.RF_EEPROM
                Case ComFunc.STATUS_KOUMOKU.CHECK_SUM02
                Case ComFunc.STATUS_KOUMOKU.TIME_SET02
            End Select
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    Private Sub SetMode(ByVal strMode As String)
        ' Runs on the socket I/O thread. Only the text before the first character with code 4 is
        ' used, and it must equal UNLOAD exactly, letter case included, unlike the NORVOZO51 and
        ' UDP paths. Example: 'UNLOAD' followed by code 4 and more text gives 'UNLOAD'.
        Me.Invoke(mSetTxtLogDelegate, "Receive Socket:" & strMode)

        Dim UpperValue As String
        If strMode.Contains(Chr(4)) Then
            UpperValue = Split(strMode, Chr(4))(0)
        Else
            UpperValue = strMode
        End If

        '解析
        Select Case UpperValue
            Case "UNLOAD"
                EndProcess()
        End Select
    End Sub
    ''' <summary>
    ''' Shuts down every link that may be open, whatever the mode: the serial port, the SVMODE
    ''' socket, the UDP listener and the clsSocket client, each only if it exists. The flag set
    ''' first tells FormClosing to let the close through.
    ''' </summary>
    Private Sub EndProcess()
        Try
            '月夜用カプセル化！とりあえず後で拡張可能なようにしておき、構造上使い分けるのは作っておく。

            'COM拡張モード切替時登場予定
            isEndByContextMenu = True
            If ComPort.IsOpen Then
                ComPort.Close()
            End If
            '月夜用カプセル化！とりあえず後で拡張可能なようにしておき、構造上使い分けるのは作っておく。
            If Not IsNothing(client) AndAlso client.Connected = True Then
                client.Disconnect(False)
                client.Close()
            End If
            If Not IsNothing(ClientClassUDP) Then
                ClientClassUDP.UnLoadUDP()
            End If
            If Not IsNothing(ClientClass) AndAlso ClientClass.pfBlnGetClientState = True Then
                ClientClass.psClientClose()
            End If

            ' Can be reached from socket callbacks as well as from the menu, so the tray cleanup
            ' and Close are posted to the UI thread with BeginInvoke. BeginInvoke returns at once
            ' rather than waiting for the form to close.
            Me.BeginInvoke(Sub()
                               Notify.Visible = False
                               Notify.Dispose()
                               Close()
                           End Sub)
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' ※付き：月夜用
    ''' ベース側にパスワード設定するコマンド生成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SendPassCode()
        'パスワード：0001（下位上位ともに0x00
        Try
            ' Builds the same frame as SetBaseCmd_SendPassCode, but sends it at once and sets
            ' mReceiveMode to PRESENT_SECTOR_PASSWORD, so the reply is judged by that case in
            ' ComPort_DataReceived. The last four data bytes come from ComFunc.PASS_CODE, and the
            ' first seven are fixed.
            Dim def As New BaseCmd()
            Dim strData() As Byte
            def.Address = 0
            def.Command = 120
            def.DataLength = 11
            ' DataLength is set first because the array is sized from it; the array then holds
            ' indexes 0 to 10.
            ReDim strData(def.DataLength - 1)
            strData(0) = 255
            strData(1) = 130
            strData(2) = 3
            strData(3) = 67
            strData(4) = 179
            strData(5) = 2
            strData(6) = 2
            'IMPORTANT EL のパスコードはFLASH上で扱っているため、メモリー受領でなく、引数と返値で渡す仕様に留めた。
            strData(7) = (ComFunc.PASS_CODE(0))
            strData(8) = (ComFunc.PASS_CODE(1))
            strData(9) = (ComFunc.PASS_CODE(2))
            strData(10) = (ComFunc.PASS_CODE(3))

            def.Data = strData
            mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
            SerialSend(def.SendDt)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' 継続吸い上げ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeContinuousInventry()
        Try
            ' Stops the silence timer, which the next reception restarts. The receive index is
            ' cleared here because this method is called from the timers, outside NextSendCommand;
            ' without that, leftover bytes would be read as part of the next reply.
            mTimTimeout.Enabled = False
            Dim SendCommand As New BaseCmd

            SetBaseCmd_ContinuousInventry(SendCommand)

            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* Switch to continuous inventory mode.")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")


            mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
            mReceiveDataIndex = 0
            SerialSend(SendCommand.SendDt)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' タカヤリーダー制御のため、
    ''' ベースの通信ポートデータがベースに送信されているため、
    ''' リーダー内のタカヤ共通の情報を参照できるように、
    ''' 上位通信ポート用のデータに書き換えをかけている（困った鯖(書き込み不可）対処処理）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReaderPortInit()
        ' Starts the three-command reader port setup, sending only the first command here.
        ' NextSendCommand sends each later one once ComPort_DataReceived has
        ' READER_PORT_INIT_RETURN_DTLENGTH bytes for the current step. After the third, the reader
        ' is restarted and put into continuous inventory.
        Try
            Dim SendCommand As New BaseCmd

            SetBaseCmd_ReaderPortInit1(SendCommand)

            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* Change reader port(1/3)")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")

            mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT1
            SerialSend(SendCommand.SendDt)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' まとめては上位のエリアのベース情報をかき集めてクリア
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetGUI()
        ' Also called through Me.Invoke when a tag read arrives, so every run starts with a new,
        ' empty DeviceMemory. Errors are swallowed.
        Try
            mDeviceMemory = New DeviceMemory

            lblStatus.Text = ""
            lblDataKensuu.Text = ""
        Catch ex As Exception
            '必要ならロギング
            '必要なら表示
        End Try
    End Sub

    ''' <summary>
    ''' コマンドモードへの変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeCommandMode()
        ' Sends the command-mode frame but records END_STEP as the awaited mode. Its reply
        ' therefore falls to the Case Else in ComPort_DataReceived, and nothing further is sent.
        Try
            Dim SendCommand As New BaseCmd

            SetBaseCmd_CommandMode(SendCommand)

            Me.Invoke(mResetGUIDelegate) '添字？
            'システム表示関連の表示クリア（データ数、状態表示）
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* Stop import. ")
            Me.Invoke(mSetTxtLogDelegate, "* Switch to command mode.")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")


            mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.END_STEP
            SerialSend(SendCommand.SendDt)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Every outgoing frame passes through here, so it is hex-logged after a successful write. A
    ''' write failure is logged and swallowed, so callers never see it.
    ''' </summary>
    Private Sub SerialSend(ByVal sendBytes() As Byte)
        Try
            ComPort.Write(sendBytes, 0, sendBytes.Length)

            'ログ出力
            Call AddSendLog(sendBytes)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Each byte is written as two upper-case hex digits after a millisecond timestamp; for
    ''' example, bytes 10 and 255 give ' 0A FF'.
    ''' </summary>
    Private Sub AddSendLog(ByVal sendBytes() As Byte)
        Dim l_index As Integer
        Try
            Dim sb As New Text.StringBuilder
            sb.Append(Format(Date.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            sb.Append(" [send]")
            For l_index = 0 To sendBytes.Length - 1
                sb.Append(" " & Hex(sendBytes(l_index)).PadLeft(2, "0"c))
            Next
            Me.Invoke(mSetTxtLogDelegate, sb.ToString)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Same format as AddSendLog with a [recv] tag. It is called for each chunk read, so one reply
    ''' can span several log lines.
    ''' </summary>
    Private Sub AddRecvLog(ByVal recvdt() As Byte)
        Dim l_index As Integer
        Try
            Dim sb As New Text.StringBuilder
            sb.Append(Format(Date.Now, "yyyy/MM/dd HH:mm:ss.fff") & " ")
            sb.Append(" [recv]")
            For l_index = 0 To recvdt.Length - 1
                sb.Append(" " & Hex(recvdt(l_index)).PadLeft(2, "0"c))
            Next
            Me.Invoke(mSetTxtLogDelegate, sb.ToString)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub


#End Region

#Region "コマンド生成"


    ''' <summary>
    ''' すべて
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetBaseCmd(ByRef SendCommand As BaseCmd, ByVal StartBlockNo As Integer, ByVal BlockSuu As Integer)
        ' Builds a block read request. The third byte is BlockSuu × 4 + 3, the last is BlockSuu −
        ' 1, and the start block is split into low and high bytes. Example: the 20-block header
        ' read gives 83 and 19. A 32-block memory map read gives 131 and 31 and starts at index ×
        ' 32, so index 3 starts at block 96. BlockSuu above 63 pushes the third byte past 255,
        ' which throws and is only logged.
        Try
            ' ByRef: the caller's BaseCmd is replaced by this new instance, so the one
            ' NextSendCommand created beforehand is discarded.
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = 8
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 255
            strData(1) = 129
            strData(2) = BlockSuu * 4 + 3
            strData(3) = 11
            strData(4) = 35
            strData(5) = ComFunc.LowerValue(StartBlockNo)
            strData(6) = ComFunc.UpperValue(StartBlockNo)
            strData(7) = BlockSuu - 1
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Same frame as SendPassCode builds, returned through the ByRef argument for NextSendCommand
    ''' to send.
    ''' </summary>
    Private Sub SetBaseCmd_SendPassCode(ByRef SendCommand As BaseCmd)
        'パスワード：0001（下位上位ともに0x00
        Try
            SendCommand = New BaseCmd
            Dim strData() As Byte
            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = 11

            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 255
            strData(1) = 130
            strData(2) = 3
            strData(3) = 67
            strData(4) = 179
            strData(5) = 2
            strData(6) = 2
            'IMPORTANT EL のパスコードはFLASH上で扱っているため、メモリー受領でなく、引数と返値で渡す仕様に留めた。
            strData(7) = (ComFunc.PASS_CODE(0))
            strData(8) = (ComFunc.PASS_CODE(1))
            strData(9) = (ComFunc.PASS_CODE(2))
            strData(10) = (ComFunc.PASS_CODE(3))

            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Frame for continuous inventory. It is sent from ChangeContinuousInventry and from
    ''' NextSendCommand, and both then await CONTINUOUS_INVENTRY_RET.
    ''' </summary>
    Private Sub SetBaseCmd_ContinuousInventry(ByRef SendCommand As BaseCmd)
        '継続吸い上げスタート
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = 4
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 0
            strData(1) = 80
            strData(2) = 0
            strData(3) = 0
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Two-byte frame for RESET_TO_READY. ComPort_DataReceived retries it up to three times before
    ''' ERROR_STEP.
    ''' </summary>
    Private Sub SetBaseCmd_ResetToReady(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = 2
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 38
            strData(1) = 0
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' One six-byte frame serves all four lamp modes. The second byte picks the colour, 1 for the
    ''' blue modes and 4 for the red ones, and the fourth byte is 1 for on and 0 for off. A mode
    ''' that is not an LED mode gets the blue value and off.
    ''' </summary>
    Private Sub SetBaseCmd_LED(ByRef SendCommand As BaseCmd, ByVal NextCommandMode As ComFunc.SERIAL_RECEIVE_MODE)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = 6

            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 87
            Select Case NextCommandMode
                Case ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_ON, ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_OFF
                    strData(1) = 1
                Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_ON, ComFunc.SERIAL_RECEIVE_MODE.LED_RED_OFF
                    strData(1) = 4
                Case Else
                    '本来ありえない
                    strData(1) = 1
            End Select

            strData(2) = 2
            Select Case NextCommandMode
                Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_OFF, ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_OFF
                    strData(3) = 0
                Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_ON, ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_ON
                    strData(3) = 1
                Case Else
                    strData(3) = 0
            End Select
            strData(4) = 0
            strData(5) = 0
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The three port setup frames differ only in their second and third bytes. They go out in the
    ''' order 1, 2, 3, each after the reply to the one before.
    ''' </summary>
    Private Sub SetBaseCmd_ReaderPortInit1(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = 3
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)

            strData(0) = 180
            strData(1) = 30
            strData(2) = 5
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub
    Private Sub SetBaseCmd_ReaderPortInit2(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = 3
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 180
            strData(1) = 32
            strData(2) = 5
            SendCommand.Data = strData

        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    Private Sub SetBaseCmd_ReaderPortInit3(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = 3
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 180
            strData(1) = 33
            strData(2) = 0
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' ブザーを鳴らすコマンドを送信する
    ''' </summary>
    ''' <param name="BuzzarKbn">ブザー区分</param>
    ''' <remarks></remarks>
    Private Sub SetBaseCmd_Buzzar(ByVal BuzzarKbn As Integer)
        ' Sent at once without changing mReceiveMode or the receive index, so its reply bytes are
        ' gathered together with whatever reply the current mode awaits. This form uses kind 0 on
        ' entering command mode, kind 1 at the end of a run and kind 4 on error or timeout.
        Try
            Dim cmd As New BaseCmd
            cmd.Address = 0
            cmd.Command = 66
            cmd.DataLength = 2
            Dim senddata(cmd.DataLength - 1) As Byte
            senddata(0) = 0
            senddata(1) = BuzzarKbn
            cmd.Data = senddata
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* Buzzer sound")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            SerialSend(cmd.SendDt)
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sends the restart frame and then blocks the calling thread, here the serial event thread,
    ''' for 600 ms. Only after that does the caller go on to request continuous inventory.
    ''' </summary>
    Private Sub SetBaseCmd_Restart()
        Try
            Dim cmd As New BaseCmd
            cmd.Address = 0
            cmd.Command = 78
            cmd.DataLength = 1
            Dim senddata(cmd.DataLength - 1) As Byte
            senddata(0) = 157
            cmd.Data = senddata
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            Me.Invoke(mSetTxtLogDelegate, "* Restart")
            Me.Invoke(mSetTxtLogDelegate, "****************************************")
            SerialSend(cmd.SendDt)
            System.Threading.Thread.Sleep(600)
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Frame for the reader's command mode, used by ChangeCommandMode and by the COMMAND_MODE step
    ''' after a tag read.
    ''' </summary>
    Private Sub SetBaseCmd_CommandMode(ByRef SendCommand As BaseCmd)
        Try
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = 78
            SendCommand.DataLength = 4
            Dim strData() As Byte
            ReDim strData(SendCommand.DataLength - 1)
            strData(0) = 0
            strData(1) = 0
            strData(2) = 0
            strData(3) = 24
            SendCommand.Data = strData
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' ※付き：月夜用
    ''' 設定ファイルからBuzzerON/OFFを取得する
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function IsBuzzarOnConnected() As Boolean
        ' Each of the three settings counts as on for any non-zero INI value. Connected controls
        ' buzzer kind 0, Disconnected kind 1 and ErrDisconnected kind 4.
        If getIniBuzzarOnConnected() <> 0 Then Return True
        Return False
    End Function
    Private Function IsBuzzarOnDisconnected() As Boolean
        If getIniBuzzarOnDisconnected() <> 0 Then Return True
        Return False
    End Function
    Private Function IsBuzzarOnErrDisconnected() As Boolean
        If getIniBuzzarOnErrDisconnected() <> 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' async外部メッセージbox
    ''' </summary>
    ''' <param name="Prompt">メッセージ</param>
    ''' <param name="Buttons"></param>
    ''' <param name="Title"></param>
    ''' <returns > ボタン</returns>
    ''' <remarks></remarks>
    Public Function MyMsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = Nothing) As MsgBoxResult

        'タイムアウト監視を止める
        mTimTimeout.Enabled = False
        ' Disables the silence timer first. The text is shown on the UI thread in a modeless form,
        ' so the call returns at once and the result is always Ok.
        Me.Invoke(mFrmMessageShowDelegate, Prompt.ToString)
        MyMsgBox = MsgBoxResult.Ok
    End Function


    ''' <summary>
    ''' メッセージ表示（モーダレスメッセージ＆SHADOWメッセージに準拠した処理に）
    ''' </summary>
    ''' <param name="strMessage"></param>
    ''' <remarks></remarks>
    Private Sub FrmMessageShow(ByVal strMessage As String)
        ' Creates a new modeless frmMessage for each message, so several can be open at once. It
        ' must run on the UI thread, which is why callers go through mFrmMessageShowDelegate.
        Try
            Try
                Dim fs As New frmMessage

                fs.Hide()

                'フォームにメッセージを登録

                fs.gMessage = strMessage

                'モーダレス オプションであるので
                fs.Show()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        End Try
    End Sub

#End Region

#Region "シリアルポート応答時の実行処理"

    ''' <summary>
    ''' SerialPort raises this event on a secondary thread, so controls are touched only through
    ''' Me.Invoke. Each call appends the arrived bytes to mReceiveData and judges the reply for
    ''' mReceiveMode. Every exit, including Exit Sub inside the Try and the Catch, passes through
    ''' Finally, which calls NextSendCommand. NOT_SEND makes that call return at once and keeps the
    ''' bytes, so the next chunk can complete the reply.
    ''' </summary>
    Private Sub ComPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ComPort.DataReceived
        '受信時の動き
        Dim NextSendCommandMode As ComFunc.SERIAL_RECEIVE_MODE

        Try
            ' Turning the timer off and on again restarts its five-second count from this
            ' reception.
            mTimTimeout.Enabled = False
            mTimTimeout.Enabled = True
            '////////////////////////////////////////////////////////////////////////////////////
            '受信
            '////////////////////////////////////////////////////////////////////////////////////
            Dim recvdt(10000) As Byte
            ' Read returns only what is available now, which may be part of a reply. The array is
            ' cut to the bytes read before it is logged and appended.
            Dim RecvSize As Integer = ComPort.Read(recvdt, 0, recvdt.Length)

            ReDim Preserve recvdt(RecvSize - 1)
            AddRecvLog(recvdt)

            ' Chunks append after earlier ones. The index returns to 0 only when NextSendCommand
            ' moves to a new mode or a timer restarts continuous inventory.
            Array.Copy(recvdt, 0, mReceiveData, mReceiveDataIndex, recvdt.Length)
            mReceiveDataIndex = mReceiveDataIndex + recvdt.Length

            '////////////////////////////////////////////////////////////////////////////////////
            '判断(OK)
            '////////////////////////////////////////////////////////////////////////////////////
            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.NOT_SEND

            ' A complete NAK, with the ack byte at NAK and CR as the last byte gathered, extends
            ' the NAK run, and the third in a row goes to ERROR_STEP through Finally. A chunk
            ' without NAK in the ack byte clears the run. For the first and second NAK, the mode
            ' cases below still run and may retry.
            If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK Then
                '0:OK
                '1:NG
                If mReceiveData(mReceiveDataIndex - 1) = CR Then
                    mNAKLoopCounter += 1
                    If mNAKLoopCounter = 3 Then
                        NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                        Exit Sub
                    End If
                End If
            Else
                mNAKLoopCounter = 0
            End If

            ''//////////////////////////////////////////////////////////////////////////////////
            '表示目的表示を行っていく
            '////////////////////////////////////////////////////////////////////////////////////
            Select Case mReceiveMode
                ' Reply to the inventory poll sent by mWaitReset_Timer. A full reply of
                ' RESET_WAIT_SEND_RETURN_DTLENGTH bytes moves to WAIT_RESET_RECV_ACK or
                ' WAIT_RESET_RECV_NAK according to its ack byte. NextSendCommand only records that
                ' mode, and the next timer tick acts on it.
                Case ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_SEND
                    If mReceiveDataIndex > 0 Then
                        '////////////////////////////////////////////////////////////////////////////////////
                        '判断(OK)
                        '////////////////////////////////////////////////////////////////////////////////////
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= RESET_WAIT_SEND_RETURN_DTLENGTH Then
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_ACK
                                mReceiveDataIndex = 0
                            End If
                            '////////////////////////////////////////////////////////////////////////////////////
                            '判断(NAK)
                            '////////////////////////////////////////////////////////////////////////////////////
                        Else
                            If mReceiveDataIndex >= RESET_WAIT_SEND_RETURN_DTLENGTH Then
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_NAK
                                mReceiveDataIndex = 0
                            End If
                        End If
                    End If
                    Exit Sub
                ' Lamp replies. On a full ACK, the next mode is taken from the head of
                ' NextSendCommandModeArray, so one queue drives a chain such as red off, blue on,
                ' then read standby. On a full NAK, the same lamp command is sent again. The queue
                ' is filled before every LED chain starts.
                Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_ON, ComFunc.SERIAL_RECEIVE_MODE.LED_RED_OFF, _
                    ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_ON, ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_OFF
                    If mReceiveDataIndex > 0 Then
                        '////////////////////////////////////////////////////////////////////////////////////
                        '判断(OK)
                        '////////////////////////////////////////////////////////////////////////////////////
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= LED_RETURN_DTLENGTH_ACK Then
                                NextSendCommandMode = NextSendCommandModeArray(0)
                                If NextSendCommandModeArray.Count = 1 Then
                                    NextSendCommandModeArray.Clear()
                                Else
                                    NextSendCommandModeArray.RemoveAt(0)
                                End If
                                mReceiveDataIndex = 0
                            End If
                            '////////////////////////////////////////////////////////////////////////////////////
                            '判断(NAK)
                            '////////////////////////////////////////////////////////////////////////////////////
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK Then
                            If mReceiveDataIndex >= LED_RETURN_DTLENGTH_NAK Then
                                NextSendCommandMode = mReceiveMode
                                mReceiveDataIndex = 0
                            End If
                        End If
                    End If
                    Exit Sub
                ' The three port setup steps advance on length alone, without looking at the ack
                ' byte.
                Case ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT1
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= READER_PORT_INIT_RETURN_DTLENGTH Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT2
                            mReceiveDataIndex = 0
                        End If

                    End If
                    Exit Sub
                Case ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT2
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= READER_PORT_INIT_RETURN_DTLENGTH Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT3
                            mReceiveDataIndex = 0
                        End If

                    End If
                    Exit Sub
                ' After the third setup reply, the reader is restarted, which waits 600 ms, and
                ' continuous inventory is then requested.
                Case ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT3
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= READER_PORT_INIT_RETURN_DTLENGTH Then
                            'タカヤリーダー書き込み領域を書き換えても、タカヤリーダーは再起動しないため、タカヤ用紙の再起動向けメソッドを挟む。
                            Me.SetBaseCmd_Restart()
                            '後処理をコントロールすることでLED機能を実現する
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
                            mReceiveDataIndex = 0
                        End If

                    End If
                    Exit Sub
                ' Once continuous inventory is confirmed, the lamps go red off and then blue on.
                ' The form then waits in read standby with no command sent and the silence timer
                ' off.
                Case ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= CONTINUOUS_INVENTRY_COMMAND_RETURN_DTLENGTH Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.LED_RED_OFF
                            NextSendCommandModeArray = New List(Of ComFunc.SERIAL_RECEIVE_MODE)
                            NextSendCommandModeArray.Clear()
                            NextSendCommandModeArray.Add(ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_ON)
                            NextSendCommandModeArray.Add(ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_READMACHI)
                            mReceiveDataIndex = 0
                        End If
                    End If
                    Exit Sub
                ' In read standby, any reception of CONTINUOUS_INVENTRY_TAGDTLENGTH bytes or more
                ' is treated as a tag read. The display and DeviceMemory are reset, the lamps go
                ' blue off and then red on, and the reader is switched to command mode to start
                ' reading.
                Case ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_READMACHI
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= CONTINUOUS_INVENTRY_TAGDTLENGTH Then
                            '↑ははたして常に15文字のテキストが返るであろうか？？？？
                            '当該状態におけるBuzzorのSTOPも併せて
                            'READMACHIは継続吸い上げに切り替える必要がある。
                            Me.Invoke(mResetGUIDelegate) '添字？
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_OFF
                            NextSendCommandModeArray = New List(Of ComFunc.SERIAL_RECEIVE_MODE)
                            NextSendCommandModeArray.Clear()
                            NextSendCommandModeArray.Add(ComFunc.SERIAL_RECEIVE_MODE.LED_RED_ON)
                            NextSendCommandModeArray.Add(ComFunc.SERIAL_RECEIVE_MODE.COMMAND_MODE)
                            mReceiveDataIndex = 0
                        End If
                    End If
                    Exit Sub
                ' On a full ACK, the connect buzzer sounds if configured and the retry count is
                ' cleared before RESET_TO_READY. A NAK ending in CR resends the command-mode
                ' frame.
                Case ComFunc.SERIAL_RECEIVE_MODE.COMMAND_MODE
                    '==================================================================================
                    '0:EXT
                    '1:NACK
                    '==================================================================================
                    If mReceiveDataIndex > 0 Then
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= COMMAND_MODE_RETURN_DTLENGTH Then
                                If IsBuzzarOnConnected() Then
                                    SetBaseCmd_Buzzar(0)
                                End If
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.RESET_TO_READY
                                mLoopBuffer = 0
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.COMMAND_MODE
                        End If
                    End If
                    Exit Sub
                ' A full reply without ACK increments mLoopBuffer and resends, and the third such
                ' reply moves to ERROR_STEP. ACK clears the count and moves on to presenting the
                ' pass code.
                Case ComFunc.SERIAL_RECEIVE_MODE.RESET_TO_READY
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= RESET_TO_READY_RETURN_DTLENGTH Then
                            If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                                mLoopBuffer = 0
                            Else
                                mLoopBuffer += 1
                                If mLoopBuffer >= 3 Then
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                                Else
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.RESET_TO_READY
                                End If
                            End If
                        End If
                    End If
                    Exit Sub
                ' Eleven bytes with ACK mean the pass code was accepted, and the header read
                ' follows. A reply of CMD_PRESENT_SECTOR_PASSWORD_NAK_LENGTH bytes or more without
                ' ACK is a refusal: the count rises and is logged, and the third refusal goes to
                ' ERROR_STEP.
                Case ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                    If mReceiveDataIndex > 0 Then
                        If mReceiveDataIndex >= 11 AndAlso mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                                'パスワード認証完了
                                '0で確定

                                'Showもさせる
                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.PASSWORD_AUTH, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.HEADER_READ
                            Else
                                '認識なし、継続処理
                                mLoopBuffer += 1
                                If mLoopBuffer >= 3 Then
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                                Else
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                                End If
                            End If
                        End If
                        If mReceiveDataIndex >= CMD_PRESENT_SECTOR_PASSWORD_NAK_LENGTH Then
                            If mReceiveData(RECV_DATA_ACK_NAK_INDEX) <> RETURN_ACK Then
                                mLoopBuffer += 1
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                Me.Invoke(mSetTxtLogDelegate, "* Unable to authorize pass code.(" & mLoopBuffer & "/3)")
                                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                If mLoopBuffer >= 3 Then
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                                    Exit Sub
                                End If
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                                Exit Sub
                            End If
                        End If
                    End If
                    Exit Sub

                ' The header is 20 blocks, 80 bytes, copied from offset 6 of the reply to the
                ' start of DeviceMemory; a full reply is 91 bytes, 11 more than the data.
                ' HEADER_CALC is not a reply mode. NextSendCommand computes the header and issues
                ' the first memory read straight away.
                Case ComFunc.SERIAL_RECEIVE_MODE.HEADER_READ
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 91 Then
                                'Showもさせる
                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.HEADER_READ, True)
                                mDeviceMemory.SetRecvData(mReceiveData, 6, 80, 0)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.HEADER_CALC
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.HEADER_READ
                        End If
                    End If
                    Exit Sub

                ' HEADER_CALC and NEW_DATA_CALC are only passed to NextSendCommand, which then
                ' sets a different awaited mode, so a reception in either does nothing.
                Case ComFunc.SERIAL_RECEIVE_MODE.HEADER_CALC
                    Exit Sub
                ' Reads the memory entry flagged in HEADER_CALC. Each full 139-byte reply, 128
                ' data bytes from offset 6 plus 11, is stored at NowMemoryMapIndex × 128 and its
                ' flag is cleared. The lowest entry still flagged becomes current, and when none
                ' is left the mode moves to NEW_DATA_CALC. A NAK ending in CR repeats the read.
                Case ComFunc.SERIAL_RECEIVE_MODE.GET_NEW_DATA
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 139 Then
                                ' A negative current index means no entry was selected for
                                ' reading, so the reply is not stored and the counting step
                                ' follows.
                                If mDeviceMemory.NowMemoryMapIndex < 0 Then
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.NEW_DATA_CALC
                                Else
                                    mDeviceMemory.SetRecvData(mReceiveData, 6, 128, mDeviceMemory.NowMemoryMapIndex * 128)
                                    mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0
                                    mDeviceMemory.NowMemoryMapIndex = -1
                                    For i = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                        If mDeviceMemory.ReadMemoryMapFlg(i) = 1 Then
                                            mDeviceMemory.NowMemoryMapIndex = i
                                            Exit For
                                        End If
                                    Next
                                    If mDeviceMemory.NowMemoryMapIndex < 0 Then
                                        NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.NEW_DATA_CALC
                                    Else
                                        NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.GET_NEW_DATA
                                    End If
                                End If
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.GET_NEW_DATA
                        End If
                    End If
                    Exit Sub
                Case ComFunc.SERIAL_RECEIVE_MODE.NEW_DATA_CALC
                    Exit Sub
                ' Same read-and-advance loop as GET_NEW_DATA, over the entries flagged in
                ' NEW_DATA_CALC, with progress reported as index plus one. When no flagged entry
                ' remains, the measurement records are computed and written to files, and the
                ' device side is then queried in MEAS_DATA_CALC.
                Case ComFunc.SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 139 Then
                                mDeviceMemory.SetRecvData(mReceiveData, 6, 128, mDeviceMemory.NowMemoryMapIndex * 128)
                                mDeviceMemory.ReadMemoryMapFlg(mDeviceMemory.NowMemoryMapIndex) = 0
                                mDeviceMemory.NowMemoryMapIndex = -1
                                For i = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                                    If mDeviceMemory.ReadMemoryMapFlg(i) = 1 Then
                                        mDeviceMemory.NowMemoryMapIndex = i
                                        Exit For
                                    End If
                                Next
                                If mDeviceMemory.NowMemoryMapIndex >= 0 Then
                                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.PRG_DATA_READ, mDeviceMemory.NowMemoryMapIndex + 1)
                                End If
                                If mDeviceMemory.NowMemoryMapIndex < 0 Then
                                    '計算によるデータ作成
                                    mDeviceMemory.CalcMeasData()

                                    ' Using on Nothing disposes nothing, so the block only limits
                                    ' the scope of its locals.
                                    Using obj As Object = Nothing

                                        Dim MeasDataArray As New List(Of String)
                                        MeasDataArray.Clear()
                                        mCSVListCount = 0

                                        ' SVMODE takes records in ring order: from GluNewDataIndex
                                        ' to the end of the array, then, unless that index is 0,
                                        ' from 0 to GluLastDataIndex. Example with 100 records,
                                        ' new index 95 and last index 4: 95 to 99, then 0 to 4.
                                        ' Other modes take every record whose MeasDate equals
                                        ' today's yyyyMMdd. Both skip records with empty CSV text.
                                        If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                            For ptr = mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex To mDeviceMemory.mem_meas_data.Length - 1
                                                With mDeviceMemory.mem_meas_data(ptr)
                                                    If .GetCSVData.Length > 0 Then MeasDataArray.Add(.GetCSVData)
                                                End With
                                            Next
                                            If mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex <> 0 Then
                                                For ptr = 0 To mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                                    With mDeviceMemory.mem_meas_data(ptr)
                                                        If .GetCSVData.Length > 0 Then MeasDataArray.Add(.GetCSVData)
                                                    End With
                                                Next
                                            End If
                                        Else

                                            For ptr = 0 To mDeviceMemory.mem_meas_data.Length - 1
                                                With mDeviceMemory.mem_meas_data(ptr)
                                                    If .GetCSVData.Length > 0 Then
                                                        If Date.Now.ToString("yyyyMMdd").Equals(.MeasDate) Then
                                                            MeasDataArray.Add(.GetCSVData)
                                                        End If

                                                    End If
                                                End With
                                            Next
                                        End If

                                        'ダイアログ表示
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                        Me.Invoke(mSetTxtLogDelegate, "* Create measurement data file.")
                                        Me.Invoke(mSetTxtLogDelegate, "* Number of data:" & MeasDataArray.Count)
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                        ' SVMODE writes with FileCreater from the header CSV.
                                        ' Other modes use FileCreaterNorvozo and also pass the COM
                                        ' number. mCSVListCount keeps the count for the END_STEP
                                        ' balloon.
                                        If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                            Dim fileMaker As New FileCreater
                                            fileMaker.MakeDatFile(mDeviceMemory.GetHeaderCSVData(True), MeasDataArray)
                                            mCSVListCount = MeasDataArray.Count
                                        Else
                                            Dim fileMaker As New FileCreaterNorvozo
                                            fileMaker.MakeDatFile(mComPortNo, mDeviceMemory.GetHeaderCSVData(True), MeasDataArray)
                                            mCSVListCount = MeasDataArray.Count
                                        End If

                                    End Using
                                    '計算によるデータ作成
                                    If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                                        Using obj As Object = Nothing
                                            Dim MeasDataArray As New List(Of String)
                                            MeasDataArray.Clear()
                                            If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then MeasDataArray.Add(mDeviceMemory.mem_meas_kekka_high.GetCSVData())
                                            If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then MeasDataArray.Add(mDeviceMemory.mem_meas_kekka_normal.GetCSVData())
                                            If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then MeasDataArray.Add(mDeviceMemory.mem_meas_kekka_low.GetCSVData())

                                            'ダイアログ表示
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                            Me.Invoke(mSetTxtLogDelegate, "* Create QC data file.")
                                            Me.Invoke(mSetTxtLogDelegate, "* Number of data:" & MeasDataArray.Count)
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                            Dim fileMaker As New FileCreaterQC
                                            fileMaker.MakeDatFile(mDeviceMemory.GetHeaderCSVData(False), MeasDataArray)
                                        End Using
                                    End If

                                    'ファイル生成処理
                                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.MAKE_FILE, True)
                                    ' The MAKE_FILE status appears after the files are written.
                                    ' The next frame queries the device side through
                                    ' mem_rf_control.
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                                Else
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                                End If
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                        End If
                    End If
                    Exit Sub
                ' Reply to the device-side query. With TimeSetInfo 2, byte 6 of the reply equal to
                ' 1 starts the start-instruction update chain; otherwise the query repeats. With
                ' TimeSetInfo 1, the run ends. Any other value leads to comparing the newest
                ' record's time with the PC clock.
                Case ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================

                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 15 Then
                                If mDeviceMemory.mem_motion_control.TimeSetInfo = 2 Then
                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                    Me.Invoke(mSetTxtLogDelegate, "* Clock setting information: 2: Setting screen display")
                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                    If mReceiveData(6) = 1 Then
                                        'HOST SIDE変更（設定画面表示指示になってもちゃんと取れているよう、HOST SIDE指令は一旦やっておく）
                                        NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                                    Else
                                        NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                                    End If
                                ElseIf mDeviceMemory.mem_motion_control.TimeSetInfo = 1 Then
                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                    Me.Invoke(mSetTxtLogDelegate, "* Clock setting information: 1: Setting screen display instruction")
                                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                    'やることは初期値化、問題がある表示の出力
                                    '終了モードに入る
                                    If IsBuzzarOnDisconnected() Then
                                        SetBaseCmd_Buzzar(1)
                                    End If
                                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.END_STEP
                                Else
                                    Using obj As Object = Nothing

                                        ' With no records, the clock is not checked and the run
                                        ' ends, with the finish buzzer if configured.
                                        Dim Lastindex As Integer = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                                        If Lastindex < 0 Then
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                            Me.Invoke(mSetTxtLogDelegate, "* Check of time setting is not necessary.")
                                            Me.Invoke(mSetTxtLogDelegate, "* 0 data")
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                            'Norvozoは0データに対してBuzzz止めるので追加
                                            Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                            '0データ
                                            If IsBuzzarOnDisconnected() Then
                                                SetBaseCmd_Buzzar(1)
                                            End If
                                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.END_STEP
                                            Exit Sub
                                        End If
                                        Dim LastDataTime As String = mDeviceMemory.mem_meas_data(Lastindex).MeasDatetime

                                        ' Builds the current time as 14 digits, yyyyMMddHHmmss, so
                                        ' it can be compared as a string with MeasDatetime. Digit
                                        ' strings of equal length in this field order sort the
                                        ' same way as the times they stand for.
                                        Dim NowDateTime As String = String.Format("{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}", _
                                                                Date.Now.Year, _
                                                                Date.Now.Month, _
                                                                Date.Now.Day, _
                                                                Date.Now.Hour, _
                                                                Date.Now.Minute, _
                                                                Date.Now.Second)

                                        ' Only a newest record strictly earlier than now ends the
                                        ' run normally. An equal or later record time is logged as
                                        ' a future date. Then, if byte 6 of the reply is 1, the
                                        ' screen-display update chain starts; otherwise the device
                                        ' side is queried again, 500 ms later.
                                        If LastDataTime < NowDateTime Then
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                            Me.Invoke(mSetTxtLogDelegate, "* Check time setting. No problem")
                                            Me.Invoke(mSetTxtLogDelegate, "* Current time:" & FormatDateTime(NowDateTime))
                                            Me.Invoke(mSetTxtLogDelegate, "* Latest data time:" & FormatDateTime(LastDataTime))
                                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                            Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True)
                                            If IsBuzzarOnDisconnected() Then
                                                SetBaseCmd_Buzzar(1)
                                            End If
                                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.END_STEP
                                            Exit Sub
                                        End If
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                                        Me.Invoke(mSetTxtLogDelegate, "* Check time setting. Future date exists.")
                                        Me.Invoke(mSetTxtLogDelegate, "* Current time:" & FormatDateTime(NowDateTime))
                                        Me.Invoke(mSetTxtLogDelegate, "* Latest data time:" & FormatDateTime(LastDataTime))
                                        Me.Invoke(mSetTxtLogDelegate, "****************************************")

                                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True) ' ★20091013暫定

                                        If mReceiveData(6) = 1 Then
                                            Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_JIKOKU, True) ' ★20091013暫定
                                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                                        Else
                                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                                        End If

                                    End Using
                                End If
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                        End If
                    End If
                    Exit Sub

                ' Each step of the two update chains advances on an 11-byte ACK and repeats its
                ' command on a NAK ending in CR. The screen-display chain runs host side only,
                ' checksum, time set info, then EEPROM host side. The start-instruction chain runs
                ' host side only, checksum, date-time 01, 02 and 03, then EEPROM host side.
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then

                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI
                        End If
                    End If
                    Exit Sub

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then

                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.RF_HOST_ONLY, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                        End If
                    End If
                    Exit Sub

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then
                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_SUM01, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                        End If
                    End If
                    Exit Sub

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then
                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHECK_SUM02, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI
                        End If
                    End If
                    Exit Sub

                ' This step and the EEPROM step advance on any reception, without checking its
                ' length or ack byte.
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO
                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.TIME_SET_INFO01, True)
                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                    Exit Sub
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then

                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME02
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                        End If
                    End If
                    Exit Sub
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME02
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then
                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.TIME_SET02, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME02
                        End If
                    End If
                    Exit Sub
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                    If mReceiveDataIndex > 0 Then
                        '==================================================================================
                        '0:EXT
                        '1:NACK
                        '==================================================================================
                        If mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_ACK Then
                            If mReceiveDataIndex >= 11 Then
                                Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.TIME_SET_INFO02, True)
                                NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                            End If
                        ElseIf mReceiveData(RECV_DATA_ACK_NAK_INDEX) = RETURN_NAK AndAlso mReceiveData(mReceiveDataIndex - 1) = CR Then
                            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                        End If
                    End If
                    Exit Sub
                ' Last command of both update chains. Any reply ends the run, with the finish
                ' buzzer if configured.
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.RF_EEPROM, True)
                    If IsBuzzarOnDisconnected() Then
                        SetBaseCmd_Buzzar(1)
                    End If

                    NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.END_STEP
                    Exit Sub
                ' ERROR_STEP and any mode not listed ignore received bytes.
                Case ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                    Exit Sub


                Case Else
                    Exit Sub
            End Select


        Catch ex As Exception

            ' Any exception, including overrunning the receive buffer, becomes ERROR_STEP, which
            ' Finally then passes on.
            Me.Invoke(mSetTxtLogDelegate, ex.Message)

            NextSendCommandMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Exit Sub
        Finally
            ' The single place where the next command goes out; the cases above only choose the
            ' mode.
            NextSendCommand(NextSendCommandMode)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Turns the chosen mode into the next frame and records the reply to await. Some modes send
    ''' nothing and only set state or start a timer: the inventory results, read standby,
    ''' ERROR_STEP, END_STEP and a model ID mismatch. For every mode except NOT_SEND, the receive
    ''' index is cleared before sending.
    ''' </summary>
    Private Sub NextSendCommand(ByVal receivemode As ComFunc.SERIAL_RECEIVE_MODE)
        '次の送信コマンドを生成し、実行
        Dim i As Integer
        Dim SendCommand As BaseCmd
        Try
            ' Builder methods take this ByRef and replace it. Cases that send nothing set it to
            ' Nothing, so the final check skips SerialSend.
            SendCommand = New BaseCmd

            Select Case receivemode
                ' Only records the inventory result; mWaitReset_Timer reads it on its next tick.
                Case ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_ACK, ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_NAK
                    SendCommand = Nothing
                    Select Case receivemode
                        Case ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_ACK
                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                            Me.Invoke(mSetTxtLogDelegate, "* Inventory ACK")
                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                            mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_ACK
                        Case ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_NAK
                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                            Me.Invoke(mSetTxtLogDelegate, "* Inventory NAK")
                            Me.Invoke(mSetTxtLogDelegate, "****************************************")
                            mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_NAK
                    End Select
                Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_OFF, ComFunc.SERIAL_RECEIVE_MODE.LED_RED_ON, _
                    ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_OFF, ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_ON
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Select Case receivemode
                        Case ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_OFF
                            Me.Invoke(mSetTxtLogDelegate, "* LED blue light off")
                        Case ComFunc.SERIAL_RECEIVE_MODE.LED_BLUE_ON
                            Me.Invoke(mSetTxtLogDelegate, "* LED blue light on")
                        Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_OFF
                            Me.Invoke(mSetTxtLogDelegate, "* LED red light off")
                        Case ComFunc.SERIAL_RECEIVE_MODE.LED_RED_ON
                            Me.Invoke(mSetTxtLogDelegate, "* LED red light on")
                    End Select

                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    ' mReceiveMode takes the lamp mode itself, so the reply is judged by the LED
                    ' case.
                    SetBaseCmd_LED(SendCommand, receivemode)
                    mReceiveMode = receivemode
                Case ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT1
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change reader port(1/3)")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_ReaderPortInit1(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT1
                Case ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT2
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change reader port(2/3)")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_ReaderPortInit2(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT2
                Case ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT3
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change reader port(3/3)")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_ReaderPortInit3(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.READER_PORT_INIT3

                Case ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Switch to continuous inventory mode.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_ContinuousInventry(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_RET
                ' Read standby sends nothing and stops the silence timer, so the form can wait
                ' indefinitely for a tag; the next reception restarts the timer.
                Case ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_READMACHI
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Read standby")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SendCommand = Nothing
                    mMeasDataCount = 0
                    mTimTimeout.Enabled = False
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.CONTINUOUS_INVENTRY_READMACHI
                Case ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Pass code authorization")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                    SetBaseCmd_SendPassCode(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.PRESENT_SECTOR_PASSWORD

                Case ComFunc.SERIAL_RECEIVE_MODE.RESET_TO_READY
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* ResetToReady")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd_ResetToReady(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.RESET_TO_READY

                Case ComFunc.SERIAL_RECEIVE_MODE.HEADER_READ
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Import header data.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                    ' Reads the 20-block header starting at block 0.
                    SetBaseCmd(SendCommand, 0, 20)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.HEADER_READ
                ' Computed right after the header reply, without another exchange. A model ID that
                ' does not match shows a message, sends nothing and starts mWaitReset. Otherwise
                ' the QC flags are reported. With no records, the first 32 blocks are read;
                ' otherwise the memory entry holding the newest record is flagged and read. Both
                ' replies are judged as GET_NEW_DATA.
                Case ComFunc.SERIAL_RECEIVE_MODE.HEADER_CALC
                    mDeviceMemory.CalcHeaderData()
                    If Not mDeviceMemory.mem_kishu_index.IsKishuIDEquals() Then
                        'キットIDが違う
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        Me.Invoke(mSetTxtLogDelegate, "* Model ID does not match.")
                        Me.Invoke(mSetTxtLogDelegate, "* Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", ""))
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        MyMsgBox("Model ID does not match." & vbCrLf & "Model ID:" & mDeviceMemory.mem_kishu_index.KishuID.Replace(" ", "") & vbCrLf & "Measuring devices away from the card reader, " & vbCrLf & "please place the blue lamp to illuminate a reader then you again", vbOKOnly, "Mismatch in model ID")
                        SendCommand = Nothing
                        mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                        mWaitReset.Enabled = True
                        Exit Select
                    End If
                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.NEW_DATA_INDEX, mDeviceMemory.mem_meas_data_kanri.GluNewDataIndex)
                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuHigh = 1 Then
                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH, True)
                    Else
                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_HIGH, False)
                    End If
                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuNormal = 1 Then
                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL, True)
                    Else
                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_NORMAL, False)
                    End If
                    If mDeviceMemory.mem_meas_data_kanri.RecordUmuLow = 1 Then
                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_LOW, True)
                    Else
                        Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_QC_LOW, False)
                    End If

                    Dim lastindex As Integer = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                    If lastindex < 0 Then
                        '0データ
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        Me.Invoke(mSetTxtLogDelegate, "* 0 data")
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")

                        mDeviceMemory.ResetReadMemoryMapFlg()
                        SetBaseCmd(SendCommand, 0, 32)
                    Else
                        '最新データ取得
                        mDeviceMemory.ResetReadMemoryMapFlg()

                        mDeviceMemory.SetReadMemoryMapFlg(lastindex)
                        mDeviceMemory.mem_meas_data(lastindex).DataSetFlg = True
                        '取得場所の数とインデックス

                        For i = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                            If mDeviceMemory.ReadMemoryMapFlg(i) = 1 Then
                                mDeviceMemory.NowMemoryMapIndex = i
                                Exit For
                            End If
                        Next
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        Me.Invoke(mSetTxtLogDelegate, "* Obtain latest measurement data.")
                        Me.Invoke(mSetTxtLogDelegate, "****************************************")
                        ' The entry index × 32 is the start block, so index 2 reads blocks 64 to
                        ' 95.
                        SetBaseCmd(SendCommand, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    End If
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.GET_NEW_DATA
                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.CHK_DATA_READ, True)
                Case ComFunc.SERIAL_RECEIVE_MODE.GET_NEW_DATA
                    SetBaseCmd(SendCommand, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.GET_NEW_DATA
                Case ComFunc.SERIAL_RECEIVE_MODE.NEW_DATA_CALC
                    Dim DataCount As Integer
                    Dim lastindex As Integer = mDeviceMemory.mem_meas_data_kanri.GluLastDataIndex
                    If lastindex < 0 Then
                        DataCount = 0
                    Else
                        '計算によるデータ作成
                        mDeviceMemory.CalcMeasData()
                        ' CalcData takes the device serial number. The newest record's
                        ' MeasNoNotReset is then compared with the sequence stored for that serial
                        ' number.
                        mDeviceMemory.mem_meas_data(lastindex).CalcData(mDeviceMemory.mem_kiki_info.SerialNo)

                        ' The device measurement number wraps at 65536, so a negative difference
                        ' is brought back into range. For example, device number 3 against a
                        ' stored 65534 gives 3 - 65534 + 65536 = 5 new records. When
                        ' GetDBReadIndex returns -1 (no row, a null, an empty value or an error), the difference
                        ' is the device number plus one, and the caps below then limit it.
                        If mDeviceMemory.mem_meas_data(lastindex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) < 0 Then
                            DataCount = mDeviceMemory.mem_meas_data(lastindex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo) + 65536
                        Else
                            DataCount = mDeviceMemory.mem_meas_data(lastindex).MeasNoNotReset - GetDBReadIndex(mDeviceMemory.mem_kiki_info.SerialNo)
                        End If

                        '合計件数を越していたら誤差を出すので合計件数を採用
                        If DataCount > 100 Then ' 最大100件の為
                            DataCount = 100
                        End If

                        ' The count is capped first at 100, the number of ring positions, and then
                        ' at GluDataCount. Example: device number 200 against stored 150 with 40
                        ' records on the device gives 50, then 40.
                        If DataCount > mDeviceMemory.mem_meas_data_kanri.GluDataCount Then
                            DataCount = mDeviceMemory.mem_meas_data_kanri.GluDataCount
                        End If
                    End If

                    mMeasDataCount = DataCount
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    If DataCount <> 0 Then
                        Me.Invoke(mSetTxtLogDelegate, "* 開始Location:" & lastindex)
                    End If
                    Me.Invoke(mSetTxtLogDelegate, "* Number of obtained data:" & DataCount)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mUpdateChkStatusDelegate, ComFunc.STATUS_KOUMOKU.DATA_COUNT, DataCount)

                    '情報詰め込み処理（以降の処理に書き込まなくてすむよう、必要なI/Oはやっておく
                    mDeviceMemory.ResetReadMemoryMapFlg()
                    mDeviceMemory.ResetMemData_dataSetFlg()
                    ' Flags records from the newest backwards, wrapping from position 0 to 99.
                    ' Example: newest at 2 with a count of 5 flags 2, 1, 0, 99 and 98. After
                    ' setReadMemoryMapFlg_TailInfo, the lowest flagged entry is read first.
                    For j = 0 To DataCount - 1
                        mDeviceMemory.SetReadMemoryMapFlg(lastindex)
                        mDeviceMemory.mem_meas_data(lastindex).DataSetFlg = True
                        lastindex -= 1
                        If lastindex < 0 Then lastindex = 99
                    Next

                    mDeviceMemory.setReadMemoryMapFlg_TailInfo()

                    For i = 0 To mDeviceMemory.ReadMemoryMapFlg.Length - 1
                        If mDeviceMemory.ReadMemoryMapFlg(i) = 1 Then
                            mDeviceMemory.NowMemoryMapIndex = i
                            Exit For
                        End If
                    Next


                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Obtain new measurement data & QC data.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    ' Progress is logged as the entry plus one out of a fixed 64.
                    Me.Invoke(mSetTxtLogDelegate, "* Location:" & mDeviceMemory.NowMemoryMapIndex + 1 & "/" & 64)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")

                    SetBaseCmd(SendCommand, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                Case ComFunc.SERIAL_RECEIVE_MODE.GET_MEAS_DATA
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Location:" & mDeviceMemory.NowMemoryMapIndex + 1 & "/" & 64)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    SetBaseCmd(SendCommand, mDeviceMemory.NowMemoryMapIndex * 32, 32)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.GET_MEAS_DATA

                Case ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC
                    '計測・QC用データ作成
                    If mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.MEAS_DATA_CALC Then Threading.Thread.Sleep(500)

                    ' The 500 ms pause applies only when the query repeats with mReceiveMode
                    ' already at MEAS_DATA_CALC, which spaces out polls of the device. The first
                    ' query after the measurement files goes out at once.
                    mDeviceMemory.mem_rf_control.SetBaseCmd_GetDeviceSide(SendCommand)
                    mReceiveMode = receivemode

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change setting screen display instruction (checksum update).")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI)
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateCheckSum(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change time and setting start instruction (checksum update). ")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.PreUpdateTimeSetInfo(MemMotionControl.TIME_SET_INFO.START_SHIJI)
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateCheckSum(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_CHECK_SUM_START_SHIJI

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change to setting start display instruction.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateTimeSetInfo(SendCommand, MemMotionControl.TIME_SET_INFO.GMN_HYOJI_SHIJI)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_TIME_SET_INFO
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* First half of the time change")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateDateTime01(SendCommand, MemMotionControl.TIME_SET_INFO.GMN_HYOJI)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME01
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME02
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Last half of the time change")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateDateTime02(SendCommand)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME02
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Change to setting start instruction")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_motion_control.SetBaseCmd_UpdateDateTime01(SendCommand, MemMotionControl.TIME_SET_INFO.START_SHIJI)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_DATETIME03
                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* RF control　host side change (EEPROM access OK)")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_rf_control.SetBaseCmd_UpdateHostSide(SendCommand, MemRFControl.HOST_SIDE.EEPROM_ACCESS_OK)
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_EEPROM

                Case ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI, _
                     ComFunc.SERIAL_RECEIVE_MODE.UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* RF control  host side change (device occupancy)")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mDeviceMemory.mem_rf_control.SetBaseCmd_UpdateHostSide(SendCommand, MemRFControl.HOST_SIDE.DEVICE_ONLY)
                    mReceiveMode = receivemode

                ' Sends nothing. After the optional error buzzer and a message chosen by whether
                ' the port is still open, mWaitReset starts polling, which leads back to
                ' continuous inventory.
                Case ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                    SendCommand = Nothing
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.ERROR_STEP
                    'システムアラートを表示
                    If IsBuzzarOnErrDisconnected() Then
                        SetBaseCmd_Buzzar(4)
                    End If
                    If ComPort.IsOpen Then
                        MyMsgBox("Unable to obtain measurement data." & vbCrLf & "Measuring devices away from the card reader, please place the blue lamp to illuminate a reader then you again", vbOKOnly, "Unable to obtain measurement data")
                    Else
                        MyMsgBox("Card reader is not recognized." & vbCrLf & _
                            "To check if the card reader is connected from the measuring device, please place reader.", vbOKOnly, _
                            "Unable to obtain measurement data")
                    End If
                    mWaitReset.Enabled = True

                ' Outside SVMODE, the user gets a message chosen by mMeasDataCount and a
                ' three-second balloon chosen by mCSVListCount; SVMODE shows neither. Both then
                ' start mWaitReset.
                Case ComFunc.SERIAL_RECEIVE_MODE.END_STEP
                    SendCommand = Nothing
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.END_STEP
                    If getIniPGMode() <> ComDef.PG_MODE.SVMODE Then
                        If (mMeasDataCount = 0) Then
                            MyMsgBox("Measurement data does not exist." & vbCrLf & _
                            "Measuring devices away from the reader, the blue lamp, holding " & vbCrLf & _
                            "reader terminals following confirmation", vbOKOnly, _
                            "No measurement data")
                        Else
                            MyMsgBox("Measurement data is obtained." & vbCrLf & _
                            "Measuring devices away from the reader, the blue lamp, holding " & vbCrLf & _
                            "reader terminals following confirmation", vbOKOnly, "Obtaining of measurement data is completed.")
                        End If

                        With Notify
                            .BalloonTipIcon = ToolTipIcon.Info
                            .BalloonTipTitle = "Information"
                            If mCSVListCount = 0 Then
                                .BalloonTipText = "Newly imported data does not exist." & vbCrLf & "S/N:" & mDeviceMemory.mem_kiki_info.SerialNo
                            Else
                                .BalloonTipText = "PocketChemBG data reception process is completed. " & vbCrLf & mCSVListCount & "  S/N:" & mDeviceMemory.mem_kiki_info.SerialNo
                            End If

                            .ShowBalloonTip(3000)
                        End With
                    End If

                    mWaitReset.Enabled = True

                Case ComFunc.SERIAL_RECEIVE_MODE.COMMAND_MODE
                    SetBaseCmd_CommandMode(SendCommand)
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    Me.Invoke(mSetTxtLogDelegate, "* Switch to command mode.")
                    Me.Invoke(mSetTxtLogDelegate, "****************************************")
                    mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.COMMAND_MODE
                Case ComFunc.SERIAL_RECEIVE_MODE.NOT_SEND
                    Exit Sub
            End Select
            ' Clearing here means each new reply is gathered from the start of the buffer.
            mReceiveDataIndex = 0
            If SendCommand Is Nothing Then Exit Sub
            SerialSend(SendCommand.SendDt)
        Catch ex As Exception
            Me.Invoke(mSetTxtLogDelegate, ex.Message)
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Returns the last measurement sequence saved for this serial number, or -1. SVMODE reads it
    ''' through a different database class and table than the other modes.
    ''' </summary>
    Private Function GetDBReadIndex(ByVal SerialNO As String) As Integer
        If getIniPGMode() = ComDef.PG_MODE.SVMODE Then
            Return GetDBReadIndexSVMode(SerialNO)
        Else
            Return GetDBReadIndexNorvozoMode(SerialNO)
        End If
    End Function

    Private Function GetDBReadIndexNorvozoMode(ByVal SerialNO As String) As Integer
        Dim ret As Integer = 0
        Dim SQL As String = ""
        Dim mDB As DBCommon = Nothing

        Try
            mDB = New DBCommon
            mDB.Connect()
            ' Single quotes in the serial number are doubled, so the value stays inside the SQL
            ' string literal.
            SQL = "SELECT * FROM PGRFIDDIFFMAS WHERE SERIALNO ='" & Replace(SerialNO, "'", "''") & "'"
            Dim dt As DataTable = mDB.GetDataTable(SQL)
            ' This returns -1 when there is no row, the column is null or empty, or the query
            ' fails.
            If dt.Rows.Count = 0 Then Return -1

            If IsDBNull(dt.Rows(0)("LASTMEASSEQ")) Then
                Return -1
            Else
                Dim wk As String = dt.Rows(0)("LASTMEASSEQ")
                If wk <> "" Then
                    ' Integer.Parse on non-numeric text throws and also ends in the Catch's -1.
                    Return Integer.Parse(wk)
                End If
                Return -1
            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return -1
        Finally
            ' Finally runs even after the Return statements above, so the connection is closed on
            ' every path.
            If IsNothing(mDB) = False Then
                mDB.Disconnect()
                mDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses Common.DBCommon rather than the DBCommon of the other mode.
    ''' </summary>
    Private Function GetDBReadIndexSVMode(ByVal SerialNO As String) As Integer
        Dim ret As Integer = 0
        Dim SQL As String = ""
        Dim mDB As Common.DBCommon = Nothing

        Try
            mDB = New Common.DBCommon
            mDB.Connect()
            ' The same rules apply as in the Norvozo version, read from LAST_MEAS_SEQ.
            SQL = "SELECT * FROM INF_POCT_DEVICE WHERE SERIAL_NO ='" & Replace(SerialNO, "'", "''") & "'"
            Dim dt As DataTable = mDB.GetDataTable(SQL)
            If dt.Rows.Count = 0 Then Return -1

            If IsDBNull(dt.Rows(0)("LAST_MEAS_SEQ")) Then
                Return -1
            Else
                Dim wk As String = dt.Rows(0)("LAST_MEAS_SEQ")
                If wk <> "" Then
                    Return Integer.Parse(wk)
                End If
                Return -1
            End If

        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return -1
        Finally
            If IsNothing(mDB) = False Then
                mDB.Disconnect()
                mDB = Nothing
            End If
        End Try
    End Function

    Private Sub menuHelpVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuHelpVersion.Click
        Try
            ' Shows the assembly version taken from the application info.
            Dim ver As String = "Version:" & My.Application.Info.Version.ToString
            MsgBox(ver, MsgBoxStyle.Information, Me.Text)
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub menuSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSetting.Click
        Try
            ' Opens the settings form modally through its default instance; errors are swallowed.
            frmTakayaSetting.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub

    '月夜用of月夜用
    ''' <summary>
    ''' タスクトレイアイコンを最小化した時にタスクにアプリが表示されるのを消す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMainTakaya_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Minimizing hides the window entirely, leaving only the tray icon, and Notify_Click
            ' brings it back.
            If WindowState = FormWindowState.Minimized Then
                Me.Visible = False
            End If
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub menuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEnd.Click
        Try
            EndProcess()
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub


    ''' <summary>
    ''' 中断処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mWaitReset_Timer(ByVal sender As Object, ByVal e As EventArgs)

        ' Polls the reader once a second after a run. The first tick finds END_STEP or ERROR_STEP,
        ' sends the inventory frame and sets WAIT_RESET_SEND. A later tick that still finds
        ' WAIT_RESET_SEND, meaning no full reply yet, or finds NAK stops the timer and returns to
        ' continuous inventory. A tick that finds ACK sends the inventory frame again.
        Try
            If mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_RECV_NAK Or mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_SEND Then
                mWaitReset.Enabled = False
                ChangeContinuousInventry()
            Else
                Dim cmd As New BaseCmd
                cmd.Address = 0
                cmd.Command = 120
                cmd.DataLength = 2
                Dim senddata(cmd.DataLength - 1) As Byte
                senddata(0) = 1
                senddata(1) = 64
                cmd.Data = senddata
                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                Me.Invoke(mSetTxtLogDelegate, "* Inventory")
                Me.Invoke(mSetTxtLogDelegate, "****************************************")
                mReceiveMode = ComFunc.SERIAL_RECEIVE_MODE.WAIT_RESET_SEND
                SerialSend(cmd.SendDt)
            End If
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

#End Region

    Private Sub Notify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notify.Click
        Try
            ' Only a Ctrl+click on the tray icon shows the window; a plain click does nothing.
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Me.Show()
                WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub frmMainTakaya_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' With a port argument, the window is hidden once it has been shown, so only the tray
            ' icon stays.
            If _serverPort.Length > 0 Then
                ' コマンドでスマートモードで起動している場合は起動時に非表示にする
                Me.Visible = False
                WindowState = FormWindowState.Minimized
            End If
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub
End Class
