Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports LogLib.LogWriter

''' <summary>
''' 通信管理。One server per communication program (My.Settings.COMM_PROGRAMS, started from this
''' program's folder with the port of its server), one client connection to the SMBG host's port.
''' Commands from the host go to the target program and its answers go back to the host, both as
''' Shift-JIS text; a word and its argument are separated by Chr(4). A program that has dropped is
''' started again at the monitoring interval (My.Settings.COMM_INTERVAL).
''' </summary>
Public Class CommManager

    ''' <summary>
    ''' Prefix written into every log entry from this class, so that its errors can be told apart in
    ''' the action log.
    ''' </summary>
    Private Const CLASS_NAME As String = "CommManager"

    ''' <summary>
    ''' BGShow is the word of CALRITIX (its SOCKET_CMD_SHOW); every other command goes to the target
    ''' program, the first of COMM_PROGRAMS.
    ''' </summary>
    Private Const BG_PROGRAM As String = "CALRITIX"

    ''' <summary>
    ''' One shared encoding covers every conversion. SMBGReceiveCallback decodes the host's bytes
    ''' with it, while SendProgram and SendSMBG encode with it, so a command keeps the same bytes on
    ''' both legs of the relay.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("SHIFT-JIS")

    ''' <summary>
    ''' 通信管理の状態
    ''' </summary>
    Public Enum StatusType
        ''' <summary>
        ''' Normal is the resting state. The property starts here, and end answers, ModeDataRecive,
        ''' EditCancel and ProcessCancel all bring the status back to it.
        ''' </summary>
        Normal
        WaitSetting
        WaitEditConnect
        ''' <summary>
        ''' ReadyEdit is set by WriteEditSetting and ReadyWrite by WriteStart or ImageWriteStart.
        ''' When the program then answers MeterConnect, they move on to Updating and Writing.
        ''' </summary>
        ReadyEdit
        ReadyWrite
        Writing
        Updating
        ''' <summary>
        ''' Set by SettingReadStart. The program's MeterSettingReadEnd answer then moves the status
        ''' to WaitSetting.
        ''' </summary>
        ReadySettingRead
        Editing
        WaitConnect
        ''' <summary>
        ''' Set by each of the five clear commands, together with Message1 and Message2.
        ''' </summary>
        WaitClearConnect
    End Enum

    Public Event ModeChenged()
    Public Event CommConnected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CommDisConnected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SMBGConnected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SMBGDisConnected(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised by SetStatus on every assignment, even when the new status equals the old one.
    ''' </summary>
    Public Event StatusChenged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>sender is the server of the program that sent the data.</summary>
    Public Event DataRecived(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The sender is Me. Listeners read SendTarget and SendCommand to learn which program got which
    ''' text.
    ''' </summary>
    Public Event DataSended(ByVal sender As Object, ByVal e As EventArgs)
    Public Event TargetChenged()
    Public Event SerialNoChenged()
    Public Event MeterConnected()
    ''' <summary>
    ''' Raised after ErrorMsg is set, when a host command could not be handed to a program.
    ''' </summary>
    Public Event ErrorOccurred()
    Public Event PatientFileDetect()
    ''' <summary>
    ''' Raised only for the host's UNLOAD command. Nothing is closed here; closing is left to
    ''' CloseMng.
    ''' </summary>
    Public Event commMngEnd()
    Public Event SMBGDataRecived(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SMBGDataSended(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MeterSettingClosed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PatientReadStart()
    Public Event PatientReadEnd()
    Public Event RevisionReadStart()
    Public Event RevisionReadEnd()
    ''' <summary>sender is the server of the program that was started again.</summary>
    Public Event CommReConected(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' True only when the constructor ran to its end without an exception. When it is False, some
    ''' servers or the timer may not be set up.
    ''' </summary>
    Public ReadOnly Property IsOK As Boolean
    ''' <summary>
    ''' Set after a successful Connect. It is cleared by a zero-byte or failed receive, or by
    ''' CloseMng, and each monitor tick reconnects while it is False.
    ''' </summary>
    Public ReadOnly Property SMBGConnect As Boolean
    ''' <summary>
    ''' The host's port as text. When it is empty or Nothing, ConnectSMBG never connects. A
    ''' non-numeric value makes CInt throw inside ConnectSMBG, where the error is logged.
    ''' </summary>
    Public ReadOnly Property SMBGPortNo As String
    Public ReadOnly Property ErrorMsg As String
    ''' <summary>
    ''' Holds the argument of the serial-mode command. It is "" in patient-select mode or when no
    ''' argument came.
    ''' </summary>
    Public ReadOnly Property SerialNo As String = ""
    Public ReadOnly Property IsSerial As Boolean = True
    Public ReadOnly Property ServerStatus As StatusType = StatusType.Normal
    ''' <summary>Prompt texts for WaitClearConnect.</summary>
    Public ReadOnly Property Message1 As String = ""
    Public ReadOnly Property Message2 As String = ""
    ''' <summary>Server of the program the host's commands go to.</summary>
    Public ReadOnly Property TargetServer As server
    ''' <summary>Server and text of the last command sent to a program; SendCommand also holds the last text sent to the host.</summary>
    Public ReadOnly Property SendTarget As server
    Public ReadOnly Property SendCommand As String
    Public ReadOnly Property SMBGReciveCommand As String
    ''' <summary>
    ''' Keeps the COMM_PROGRAMS order, so index 0 is the only server whose TargetChenged is handled.
    ''' </summary>
    Public ReadOnly Property ServerList As New List(Of server)

    ''' <summary>
    ''' Replaced by a new socket on every ConnectSMBG attempt.
    ''' </summary>
    Private _smbgSocket As Socket
    ''' <summary>
    ''' One 1024-byte buffer is reused by every receive. Each completed receive is decoded and run
    ''' as one whole command, so one command is read from at most 1024 bytes.
    ''' </summary>
    Private _smbgBuffer As Byte() = New Byte(1023) {}
    ''' <summary>
    ''' Maps a server to the process last started for it. A server whose exe was not found never
    ''' gets an entry, so CommWatch never starts it.
    ''' </summary>
    Private _procList As New Dictionary(Of server, Process)
    Private _timer As New Timers.Timer
    ''' <summary>
    ''' Guards CloseMng so that its body runs once.
    ''' </summary>
    Private _isClosed As Boolean = False

    ''' <summary>
    ''' The order of steps matters. Every server is created and its program started first, then the
    ''' host connection is made. The timer starts last, so the first monitor pass sees the full
    ''' ServerList.
    ''' </summary>
    Public Sub New(ByVal prmPort As String)
        Try
            _SMBGPortNo = prmPort
            '通信プログラムごとにサーバーを開いて起動
            For Each name As String In My.Settings.COMM_PROGRAMS.Split(","c)
                ' An empty entry, for example from a trailing comma, still gets a server, but
                ' StartProgram finds no exe for it.
                Dim svr As New server
                svr.TargetName = name.Trim
                AddHandler svr.ClientConnected, AddressOf Server_ClientConnected
                AddHandler svr.ClientDisConnected, AddressOf Server_ClientDisConnected
                AddHandler svr.DataRecived, AddressOf Server_DataRecived
                ' Only the first program takes the host's commands, so only its (re)connection changes the target.
                If ServerList.Count = 0 Then AddHandler svr.TargetChenged, AddressOf Server_TargetChenged
                ServerList.Add(svr)
                ' The result is ignored. A missing exe leaves the server listening with no
                ' process, and it is never watched afterwards.
                StartProgram(svr)
            Next
            'SMBGへ接続
            ConnectSMBG()
            '監視タイマー
            _timer.Interval = My.Settings.COMM_INTERVAL
            AddHandler _timer.Elapsed, AddressOf CommWatch
            _timer.Start()
            _IsOK = True
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "New Error:" & ex.Message)
            _IsOK = False
        End Try
    End Sub

#Region "Communication program"
    ''' <summary>
    ''' 通信プログラムの起動（このプログラムのフォルダーにある場合のみ）。起動したらTrue
    ''' </summary>
    Private Function StartProgram(ByVal prmServer As server) As Boolean
        ' The exe is looked up in this program's base directory, not in the current directory. For
        ' example, the target CALRITIX resolves to CALRITIX.exe beside this program.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, prmServer.TargetName & ".exe")
        If Not File.Exists(exe) Then Return False
        ' The server's port is passed as the only command-line argument.
        Dim psi As New ProcessStartInfo(exe, prmServer.Port.ToString)
        psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        psi.UseShellExecute = False
        ' Overwrites any earlier process for the same server, so only the newest start is watched.
        _procList(prmServer) = Process.Start(psi)
        Return True
    End Function

    ''' <summary>
    ''' 監視：接続がなく、プロセスも終わっている通信プログラムを再起動する
    ''' </summary>
    Private Sub CommWatch(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Try
            ' Each tick first retries the host connection, then checks the programs.
            If Not SMBGConnect Then ConnectSMBG()
            For Each svr As server In ServerList
                ' A server with a connected client is skipped, whatever state its process is in.
                If svr.IsArrive Then Continue For
                Dim proc As Process = Nothing
                ' A restart needs both a recorded process and the exit of that process. A process
                ' that is still running but not yet connected is left to connect on its own.
                If Not _procList.TryGetValue(svr, proc) OrElse Not proc.HasExited Then Continue For
                ' The event is raised only when the exe was found and started again.
                If StartProgram(svr) Then RaiseEvent CommReConected(svr, EventArgs.Empty)
            Next
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "Watch Error:" & ex.Message)
        End Try
    End Sub

    Private Sub Server_ClientConnected(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CommConnected(sender, e)
    End Sub

    Private Sub Server_ClientDisConnected(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CommDisConnected(sender, e)
    End Sub

    Private Sub Server_TargetChenged(ByVal sender As Object, ByVal e As EventArgs)
        ' The sending server becomes the target. Only the first server's event is wired, so
        ' TargetServer is either Nothing or that server.
        _TargetServer = sender
        RaiseEvent TargetChenged()
    End Sub

    ''' <summary>
    ''' 通信プログラムからの応答：状態を進め、そのままSMBGへ返す
    ''' </summary>
    Private Sub Server_DataRecived(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim svr As server = sender
            Dim answer As String = svr.ReciveData
            RaiseEvent DataRecived(sender, e)
            ' Only the first Chr(4)-separated word chooses the state change. The whole answer,
            ' with its argument, is still passed to the host after the Select.
            Select Case Split(answer, Chr(4))(0)
                Case mdlCommand.MeterConnect
                    ' The two checks run in order, but Writing is not ReadyEdit, so at most one
                    ' step happens. From any other state, only MeterConnected is raised.
                    If ServerStatus = StatusType.ReadyWrite Then SetStatus(StatusType.Writing)
                    If ServerStatus = StatusType.ReadyEdit Then SetStatus(StatusType.Updating)
                    RaiseEvent MeterConnected()
                Case mdlCommand.MeterSettingReadEnd
                    SetStatus(StatusType.WaitSetting)
                ' These end answers return the status to Normal from any state.
                Case mdlCommand.MeterWriteEnd, mdlCommand.MeterClearEnd, mdlCommand.MeterReadEnd, mdlCommand.SerialReadEnd
                    SetStatus(StatusType.Normal)
                Case mdlCommand.PatientReadEnd
                    RaiseEvent PatientReadEnd()
                    SetStatus(StatusType.Normal)
                Case mdlCommand.RevisionReadEnd, mdlCommand.RevisionReadCancel
                    RaiseEvent RevisionReadEnd()
                    SetStatus(StatusType.Normal)
                Case mdlCommand.FileDetect
                    RaiseEvent PatientFileDetect()
            End Select
            ' Every answer is forwarded, including unknown words. SendSMBG drops it when the host
            ' is not connected.
            SendSMBG(answer)
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "DataRecived Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 通信プログラムへコマンドを送る。接続がなければFalse
    ''' </summary>
    Private Function SendProgram(ByVal prmServer As server, ByVal prmCommand As String) As Boolean
        ' Returns False without sending when there is no server or no connected client. SendTarget
        ' and SendCommand change only after an actual send.
        If prmServer Is Nothing OrElse Not prmServer.IsArrive Then Return False
        prmServer.SendMessage(SJIS.GetBytes(prmCommand))
        _SendTarget = prmServer
        _SendCommand = prmCommand
        RaiseEvent DataSended(Me, EventArgs.Empty)
        Return True
    End Function
#End Region

#Region "SMBG"
    ''' <summary>
    ''' SMBGのポートへ接続（ポートがなければ接続しない）
    ''' </summary>
    Private Sub ConnectSMBG()
        ' With no port there are no connection attempts at all, including from each CommWatch
        ' tick.
        If String.IsNullOrEmpty(SMBGPortNo) Then Return
        Try
            _smbgSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' Connects to the local machine only. For example, the text "5000" becomes port 5000.
            _smbgSocket.Connect(New IPEndPoint(IPAddress.Loopback, CInt(SMBGPortNo)))
            ' The flag is set and SMBGConnected raised before the first receive is posted.
            ' Listeners therefore see the connection before any command arrives.
            _SMBGConnect = True
            RaiseEvent SMBGConnected(Me, EventArgs.Empty)
            _smbgSocket.BeginReceive(_smbgBuffer, 0, _smbgBuffer.Length, SocketFlags.None, AddressOf SMBGReceiveCallback, Nothing)
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "SMBG Connect Error:" & ex.Message)
        End Try
    End Sub

    Private Sub SMBGReceiveCallback(ByVal ar As IAsyncResult)
        ' n stays 0 when EndReceive throws, so a failed receive takes the same path as a closed
        ' connection.
        Dim n As Integer = 0
        Try
            n = _smbgSocket.EndReceive(ar)
        Catch ex As Exception
        End Try
        ' 0バイトまたはエラーは切断
        If n <= 0 Then
            ' The flag check runs the disconnect handling only once. CloseMng clears the flag
            ' before closing, so a callback ended by that close raises no SMBGDisConnected.
            If _SMBGConnect Then
                _SMBGConnect = False
                _smbgSocket.Close()
                RaiseEvent SMBGDisConnected(Me, EventArgs.Empty)
            End If
            Return
        End If
        Try
            ' Only the first n bytes are decoded, so leftover bytes from an earlier, longer
            ' receive are ignored.
            _SMBGReciveCommand = SJIS.GetString(_smbgBuffer, 0, n)
            RaiseEvent SMBGDataRecived(Me, EventArgs.Empty)
            ' The command runs on the callback thread before the next receive is posted, so host
            ' commands are handled one at a time and in order.
            ExecCommand(SMBGReciveCommand)
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "SMBG Command Error:" & ex.Message)
        End Try
        Try
            ' Posts the next receive to continue the loop. An error here is swallowed.
            _smbgSocket.BeginReceive(_smbgBuffer, 0, _smbgBuffer.Length, SocketFlags.None, AddressOf SMBGReceiveCallback, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' SMBGへ送る
    ''' </summary>
    Private Sub SendSMBG(ByVal prmCommand As String)
        ' The text is dropped when the host is not connected.
        If Not SMBGConnect Then Return
        Try
            _smbgSocket.Send(SJIS.GetBytes(prmCommand))
            ' Overwrites the text that SendProgram stored, so SendCommand holds whichever send
            ' came last.
            _SendCommand = prmCommand
            RaiseEvent SMBGDataSended(Me, EventArgs.Empty)
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "SMBG Send Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SMBGからのコマンド：状態を変え、対象の通信プログラムへ送る
    ''' </summary>
    Private Sub ExecCommand(ByVal prmCommand As String)
        ' A command with no Chr(4) splits into one element, so words(1) is read only after
        ' checking Length.
        Dim words As String() = Split(prmCommand, Chr(4))
        ' Commands go to the target program by default; only BgSetting changes the destination.
        Dim target As server = TargetServer
        Select Case words(0)
            ' UNLOAD, the two mode commands and MeterSettingEdit return early, so they never reach
            ' a program.
            Case mdlCommand.UNLOAD
                RaiseEvent commMngEnd()
                Return
            Case mdlCommand.SerialMode, mdlCommand.PatientSelect
                ' MODESIRIAL␄serial No. / MODESELECT
                _IsSerial = (words(0) = mdlCommand.SerialMode)
                ' Example: the serial-mode word, then Chr(4), then 123 gives IsSerial True and
                ' SerialNo "123". The patient-select word gives IsSerial False and SerialNo "".
                _SerialNo = If(IsSerial AndAlso words.Length > 1, words(1), "")
                RaiseEvent ModeChenged()
                RaiseEvent SerialNoChenged()
                Return
            Case mdlCommand.MeterSettingEdit
                SetStatus(StatusType.Editing)
                Return
            Case mdlCommand.BgSetting
                ' If no server carries that name, target becomes Nothing, the send fails and
                ' ErrorOccurred is raised.
                target = ServerList.Find(Function(s) s.TargetName = BG_PROGRAM)
            Case mdlCommand.ModeDataRecive
                SetStatus(StatusType.Normal)
            Case mdlCommand.SerialReadStart
                SetStatus(StatusType.WaitEditConnect)
            Case mdlCommand.SettingReadStart
                SetStatus(StatusType.ReadySettingRead)
            Case mdlCommand.WriteStart, mdlCommand.ImageWriteStart
                SetStatus(StatusType.ReadyWrite)
            Case mdlCommand.WriteEditSetting
                SetStatus(StatusType.ReadyEdit)
            Case mdlCommand.ShowSetting
                SetStatus(StatusType.WaitSetting)
            Case mdlCommand.EditCancel
                SetStatus(StatusType.Normal)
                RaiseEvent MeterSettingClosed(Me, EventArgs.Empty)
            Case mdlCommand.PatientReadStart
                SetStatus(StatusType.WaitConnect)
                RaiseEvent PatientReadStart()
            Case mdlCommand.RevisionRead
                RaiseEvent RevisionReadStart()
            ' All five clear commands share Message1, and Message2 names what will be erased.
            ' AllClear takes the Else branch.
            Case mdlCommand.MeterClear, mdlCommand.NameClear, mdlCommand.CustomImageClear, mdlCommand.AllConfigClear, mdlCommand.AllClear
                _Message1 = "Connect the meter."
                Select Case words(0)
                    Case mdlCommand.MeterClear : _Message2 = "Delete memory data of the connected meter."
                    Case mdlCommand.NameClear : _Message2 = "Delete name images of the connected meter."
                    Case mdlCommand.CustomImageClear : _Message2 = "Delete custom images of the connected meter."
                    Case mdlCommand.AllConfigClear : _Message2 = "Initialize settings of the connected meter."
                    Case Else : _Message2 = "Initialize all data of the connected meter."
                End Select
                ' The status and messages are set before the send, so a failed send still leaves
                ' WaitClearConnect.
                SetStatus(StatusType.WaitClearConnect)
        End Select
        ' Each case that falls out of the Select is forwarded unchanged, the full text with its
        ' argument, including words that match no case.
        If Not SendProgram(target, prmCommand) Then
            _ErrorMsg = "The communication program is not connected."
            RaiseEvent ErrorOccurred()
        End If
    End Sub
#End Region

    Private Sub SetStatus(ByVal prmStatus As StatusType)
        ' There is no transition check, so any state can follow any other.
        _ServerStatus = prmStatus
        RaiseEvent StatusChenged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 処理の取り消し（メーター接続待ちのキャンセル）：通信プログラムを通常受信に戻し、SMBGへ知らせる
    ''' </summary>
    Public Sub ProcessCancel()
        ' Puts the program back into normal receiving. The result is ignored, so the host is told
        ' of the cancel even when no program is connected.
        SendProgram(TargetServer, mdlCommand.ModeDataRecive)
        SendSMBG(mdlCommand.ProcessCancel)
        SetStatus(StatusType.Normal)
    End Sub

    ''' <summary>
    ''' 終了：各通信プログラムへUNLOAD、サーバーとSMBG接続を閉じる（2回目以降は何もしない）
    ''' </summary>
    Public Sub CloseMng()
        If _isClosed Then Return
        _isClosed = True
        ' The timer stops first, so the monitor cannot restart the programs that are being closed.
        TimerOFF()
        For Each svr As server In ServerList
            Try
                ' Written at once, not through SendMessage: the process ends right after this call.
                If svr.IsArrive Then svr.TargetClient.netWorkStream.Write(CommandUnload, 0, CommandUnload.Length)
            Catch ex As Exception
                WriteActionLog(OccuerdPointID.UnExpectedError, CLASS_NAME, EventLogEntryType.Error, "CloseMng Error:" & ex.Message)
            End Try
            ' Each server is closed even when its UNLOAD write failed.
            svr.CloseServer()
        Next
        ' The flag is cleared before Close, so the receive callback ended by this close raises no
        ' disconnect event.
        If SMBGConnect Then
            _SMBGConnect = False
            _smbgSocket.Close()
        End If
    End Sub

#Region "Timer"
    ''' <summary>
    ''' 監視間隔（My.Settings.COMM_INTERVAL）を保存してタイマーに反映
    ''' </summary>
    Public Sub SetTimerValue()
        ' Saves the current settings before applying them. Setting Interval on a running timer
        ' takes effect without a restart.
        My.Settings.Save()
        _timer.Interval = My.Settings.COMM_INTERVAL
    End Sub

    Public Sub TimerOn()
        _timer.Start()
    End Sub

    Public Sub TimerOFF()
        _timer.Stop()
    End Sub
#End Region

#Region "Test"
    ''' <summary>
    ''' Runs a host command locally through ExecCommand, with its state change and its send to the
    ''' program, without needing the host.
    ''' </summary>
    Public Sub SettingModeTest()
        ExecCommand(mdlCommand.WriteEditSetting)
    End Sub

    Public Sub DataClearTest()
        ExecCommand(mdlCommand.MeterClear)
    End Sub

    Public Sub NameClearTest()
        ExecCommand(mdlCommand.NameClear)
    End Sub

    Public Sub CustomImageClearTest()
        ExecCommand(mdlCommand.CustomImageClear)
    End Sub

    Public Sub ConfigInigTest()
        ExecCommand(mdlCommand.AllConfigClear)
    End Sub

    Public Sub AllInigTest()
        ExecCommand(mdlCommand.AllClear)
    End Sub

    Public Sub ImageWriteTest()
        ExecCommand(mdlCommand.ImageWriteStart)
    End Sub
#End Region

End Class
