Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Imports LogLib.LogClass

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '終了
    Public WithEvents MainMode As CALRITIX.MainModeControl
    Private WithEvents sFormSetCtrl As FormSetParam
    Private WithEvents sFormGetErrLog As FormGetMeterErrorLog

#Region "フォーム制御フラグ"
        ''' <summary>
        ''' This runs each time the form gains focus, not only once at start.
        ''' </summary>
        Private Sub MainForm_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
            '印刷中のジョブが終了した時点でバックグランドの印刷管理に処理を引き渡す
            Common.Process.PrintMngActivate()
        End Sub
#End Region

    '**************************************************************************************************
    '* 機能     ： フォームクロージングが発生した時に呼ばれる
    '* 注意事項 ：
    '**************************************************************************************************
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '単独起動(ボタン)以外からの起動の場合でタスクトレイからの終了指示以外の時
        If Not blStandAlone Then
            'タスクトレイを見えなくする。
            TaskDispatch(MEvtClickEnd, 0)
            ' Cancelling keeps a launcher-started process alive, so the close box only hides it to
            ' the tray. The close goes through only once blStandAlone is True, either from a
            ' stand-alone start or from EndProcess.
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    '**************************************************************************************************
    '* 機能     ： フォームロード
    '* 注意事項 ：
    '**************************************************************************************************
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim pro As System.Diagnostics.Process
            Dim blUnloaded As Boolean

            Cmds = System.Environment.GetCommandLineArgs()

            If Cmds.Length > 1 Then
                ' Any first argument is kept as the launcher port. For "-close" the process exits
                ' before the port is ever used.
                _serverPort = Cmds(1)
            End If

            'プロセスを終了指示がある時
            If Cmds.Length = 2 AndAlso Cmds(1).ToLower = "-close" Then
                '起動中のものを終了する。
                For Each pro In System.Diagnostics.Process.GetProcessesByName("CALRITIX")
                    If pro.Id = System.Diagnostics.Process.GetCurrentProcess().Id Then Continue For
                    ' The flag is reset for each process found, so every one gets its own close in
                    ' Finally.
                    blUnloaded = False
                    Try
                        '終了を指示する
                        If Not pro.CloseMainWindow Then
                            pro.Kill()              '終了指示が正常にいかない場合はプロセスを抹殺する
                            pro.Dispose()
                            blUnloaded = True
                        End If
                    Finally
                        'プロセスが終了しなかった場合は強制終了
                        If Not blUnloaded Then
                            If Not pro.WaitForExit(5000) Then pro.Kill()
                            pro.Close()
                            pro.Dispose()
                        End If
                    End Try

                Next
                ' The -close run exits here without showing a form or tray icon.
                System.Environment.Exit(-1)
            End If

            ' Under Mono, ShowInTaskbar below recreates the handle and raises Load again; that run returns here.
            If NotifyIcon1 IsNot Nothing Then Exit Sub
            NotifyIcon1 = New System.Windows.Forms.NotifyIcon
            NotifyIcon1.Icon = NotifyIcon_Dummy.Icon() 'アイコンを設定する
            NotifyIcon1.Text = "CALRITIX"
            NotifyIcon1.Visible = True

            '単体起動かを示すフラグ
            blStandAlone = False

            ' An empty port means a stand-alone start with a normal window. Otherwise the form
            ' starts minimized and appears only in the tray.
            If _serverPort.Length = 0 Then
                ' SDI
                '初期状態を 通常にする。（デバッグ用..毎回調整が面倒なため）
                Me.WindowState = FormWindowState.Normal
                '単体起動
                blStandAlone = True
            Else
                ' MDI
                ' ShowInTaskbar recreates the window, so it is set before the window is minimized
                ' (a minimized window is not mapped again under X11).
                Me.ShowInTaskbar = False
                Me.WindowState = FormWindowState.Minimized
            End If

            InitDB()
            'Initializes the socket to accept new process activating request
            InitSocket()
            'Initializes the class which controls the I/F to USB
            HIDCommCntr = New ClassHIDForBG(MeterVID, MeterPID, intMaxGBHID, Me)
            'Register the device notification
            HIDCommCntr.hid_register_notification(Me.Handle)

            ' This follows the HID registration, which needs the window handle so that
            ' WM_DEVICECHANGE reaches WndProc.
            DBAccess = New ClsThdDBAccess(Me)

            '各種値
            Dim culture As System.Globalization.CultureInfo
            ' A specific culture is created so its date pattern can be changed. The change affects
            ' only this thread's formatting.
            culture = System.Globalization.CultureInfo.CreateSpecificCulture( _
                          System.Globalization.CultureInfo.CurrentCulture.Name)

            '日付セパレータ変更
            culture.DateTimeFormat.ShortDatePattern = "yyyy/MM/dd"
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
            '管理クラスの初期化
            MainMode = New MainModeControl
            'Initializes forms
            InitForm()
            'Initializes meter settings
            DefineMeterSettings.InitAllTable()
            'Starts processing of the main thread
            InitMainTask()

        Catch ex As System.Exception
            'log output
            MyCommon.OutputLog(CLASS_NAME, "MainForm_Load", 1, "Error occurred during CALRITIX startup process." & ex.Message)
            'error message
            MsgBox("Error occurred during CALRITIX startup process." & vbCrLf & ex.Message, _
                    MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, _
                    "CALRITIX")
            Me.Close()
        End Try
    End Sub

    '**************************************************************************************************
    '* 機能     ： フォームクローズされた時に呼ばれる
    '* 注意事項 ：
    '**************************************************************************************************
    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim i As Int32
        If HIDCommCntr IsNot Nothing Then
            'Unregister device notification
            HIDCommCntr.hid_unregister_notification()
            ' Device notifications are unregistered before the threads stop, so no new arrival is
            ' handled while the devices close.
            HIDCommCntr.ThreadAbortAll()

            'Close all HID (Human Interface Device)
            For i = 1 To intMaxGBHID
                HIDCommCntr.hid_close(i)
            Next i
            HIDCommCntr = Nothing
        End If
        NotifyIcon1.Visible = False
        NotifyIcon1.Dispose()
    End Sub

    '*****************************************************************************************
    '*  機能： Begins the listening mode through sockets
    '*  注意： None
    '*****************************************************************************************
    Private Sub InitSocket()
        Try
            If _serverPort.Length = 0 Then Exit Sub

            Dim ipString As String = "localhost"
            Dim ipAddr As IPAddress = Nothing

            ' The launcher listens on this machine's loopback address, so the first IPv4 address of
            ' ipString ("localhost") is used. Without one no socket is opened.
            Dim hostEntry As IPHostEntry = Dns.GetHostEntry(ipString)
            For Each item As IPAddress In hostEntry.AddressList
                If item.AddressFamily = AddressFamily.InterNetwork Then
                    ' Found an IP v4 address.
                    ipAddr = item
                    Exit For
                End If
            Next
            If ipAddr Is Nothing Then
                Exit Sub
            End If

            ' A port argument that is not numeric throws here and ends in the message box below.
            Dim ipEP As New IPEndPoint(ipAddr, Int32.Parse(_serverPort))

            ' This process connects as the client, so the launcher must already be listening on
            ' the port.
            client = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

            client.Connect(ipEP)

            ' Begins receiving
            StartReceive(client)
        Catch ex As Exception
            If client IsNot Nothing Then
                client.Close()
                client = Nothing
            End If
            MessageBox.Show("InitSocket Error" + ex.Message)
        End Try

    End Sub

    '*****************************************************************************************
    '*  機能： Begins the reception through socket
    '*  注意： None
    '*****************************************************************************************
    Private Sub StartReceive(ByVal soc As Socket)
        ' The state object carries the receive buffer and the collected data through every
        ' callback of this connection.
        Dim stateObj As New AsyncStateObject(soc)

        soc.BeginReceive(stateObj.ReceiveBuffer, 0, stateObj.ReceiveBuffer.Length, _
        SocketFlags.None, AddressOf ReceiveDataCallback, stateObj)
    End Sub

    '*****************************************************************************************
    '*  機能： Callback function for the reception completed through socket
    '*  注意： None
    '*****************************************************************************************
    Private Sub ReceiveDataCallback(ByVal ar As IAsyncResult)
        Try
            Dim stateObj As AsyncStateObject = CType(ar.AsyncState, AsyncStateObject)

            Dim rennum As Int32 = 0
            Try
                rennum = stateObj.Socket.EndReceive(ar)
            Catch disp As ObjectDisposedException
                ' After a disposed socket or a socket error, client is dropped and the receive
                ' chain ends without retrying.
                client.Close()
                client = Nothing
                Return
            Catch sockerr As System.Net.Sockets.SocketException
                client.Close()
                client = Nothing
                Return
            End Try

            ' A zero-byte read means the launcher closed its side. No new receive is posted, so
            ' show or close commands stop arriving.
            If rennum <= 0 Then
                stateObj.Socket.Close()
                Return
            End If

            ' Appends the data to a received data
            stateObj.ReceivedData.Write(stateObj.ReceiveBuffer, 0, rennum)

            ' Available = 0 is taken as the end of one command, so a command that arrives in
            ' several pieces is joined before SetMode sees it.
            If stateObj.Socket.Available = 0 Then
                ' All the data has been read. Processes the received command.
                SetMode(Encoding.UTF8.GetString(stateObj.ReceivedData.ToArray()))
                ' The buffer is replaced after each command, so the next command starts empty and
                ' is not appended to the old text.
                stateObj.ReceivedData.Close()
                stateObj.ReceivedData = New System.IO.MemoryStream
            End If

            ' Get the rest of the data.
            stateObj.Socket.BeginReceive(stateObj.ReceiveBuffer, 0, stateObj.ReceiveBuffer.Length, _
                SocketFlags.None, AddressOf ReceiveDataCallback, stateObj)

        Catch ex As Exception

        End Try
    End Sub

    '*****************************************************************************************
    '*  機能： Checks the reception data and executes appropriate process
    '*  注意： None
    '*****************************************************************************************
    Private Sub SetMode(ByVal strMode As String)
        Dim strCmd As String

        ' Only the text before the first Chr(4) is compared, so anything after the separator is
        ' ignored.
        If strMode.Contains(Chr(4)) Then
            strCmd = Split(strMode, Chr(4))(0)
        Else
            strCmd = strMode
        End If

        ' Any text that matches neither command is silently ignored.
        Select Case strCmd
            Case SOCKET_CMD_UNLOAD
                EndProcess()
            Case SOCKET_CMD_SHOW
                DispMain()
        End Select
    End Sub

    '*****************************************************************************************
    '*  機能： Terminates the main process
    '*  注意： None
    '*****************************************************************************************
    Private Sub EndProcess()
        Dim diaend As DelegFunc

        Try
            ' The socket is disconnected before the form closes, so the launcher sees the
            ' connection end.
            If Not IsNothing(client) Then
                If client.Connected Then
                    client.Disconnect(False)
                    client.Close()
                End If
            End If

            ' This must be set before CloseForm runs, or FormClosing would cancel the close that
            ' the launcher asked for.
            blStandAlone = True
            diaend = New DelegFunc(AddressOf CloseForm)
            ' The receive callback runs on a worker thread, so the close is marshalled to the UI
            ' thread and does not wait for it.
            BeginInvoke(diaend)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub

    '*****************************************************************************************
    '*  機能： Closes the main form
    '*  注意： None
    '*****************************************************************************************
    Private Sub CloseForm()
        Me.Close()
    End Sub

    '*****************************************************************************************
    '*  機能： Displays the main form
    '*  注意： None
    '*****************************************************************************************
    Private Sub DispMain()
        Dim diaend As DelegFunc

        Try
            'Displays the form
            diaend = New DelegFunc(AddressOf DispMainForm)
            ' This is marshalled to the UI thread for the same reason as in EndProcess.
            BeginInvoke(diaend)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub

    '*****************************************************************************************
    '*  機能： Overrides the WndProc procedure to execute self-defined functions
    '*  注意： None
    '*****************************************************************************************
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Device errors are caught here so they do not escape the message loop. OnDeviceChange
        ' catches its own errors, so the base WndProc is still reached.
        Try
            'Checks if the message is device notification
            If m.Msg = WM_DEVICECHANGE Then
                'Processes the message if necessary
                OnDeviceChange(m)
            End If

            'Calls the parent procedure
            MyBase.WndProc(m)

        Catch ex As Exception
            'log output
            MyCommon.OutputLog(CLASS_NAME, "WndProc", 1, "Error occurred during USB installation/removal process." & ex.Message)
            MsgBox("Error occurred during USB installation/removal process." & vbCrLf & ex.Message, _
                MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, _
                "CALRITIX")
        End Try
    End Sub

    '*****************************************************************************************
    '*  機能： Detects the device notification and execute appropriate process
    '*  注意： None
    '*****************************************************************************************
    Private Sub OnDeviceChange(ByVal m As Message)
        Dim hDevNotify As Int32
        Try
            '機器が新規に付け外しされた時.  使用しても認識されていない機器もWPARAMは来るのでその部分をチェック
            If m.WParam.ToInt32() = DBT_DEVICEARRIVAL Then
                Dim i As Int32
                i = 0
                ' At most 11 new handles are taken per arrival message (i runs 0 to 10), and the
                ' loop stops early when no new device is left.
                Do
                    ' Checks the handle of the new device and obtains the value to hDevNotify
                    SyncLock sUSBGetLock
                        hDevNotify = HIDCommCntr.get_new_device_handle()
                    End SyncLock

                    'If the device hasn't been specified
                    If hDevNotify = -1 Then
                        Exit Do
                    End If

                    USBOnComm(hDevNotify)

                    i = i + 1
                Loop Until i > intMaxGBHID
            Else
                'device removal
                If m.WParam.ToInt32() = DBT_DEVICEREMOVECOMPLETE Then
                    '自機器であった時
                    If HIDCommCntr.hid_mydevice_notification(m, hDevNotify) Then
                        USBOffComm(hDevNotify)
                    End If
                End If
            End If

        Catch ex As System.Exception
        End Try
    End Sub

    '*****************************************************************************************
    '*  機能： Updates once a second
    '*  注意：  
    '*****************************************************************************************
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TimeOut()
    End Sub

End Class
