Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports CommMng
Imports Xunit

''' <summary>
''' 001_CommMng: commMngForm and its CommManager as StartUp makes them, with a TcpListener on 127.0.0.1 as
''' the SMBG host and a loopback socket as the communication program, doing what DorveTec's frmMain does
''' (InitSocket connects to its server's port, ReceiveDataCallback reads a command as UTF-8, answers go out
''' as UTF-8). COMM_PROGRAMS names "TestTarget", which has no exe in bin/, so nothing real is started.
''' </summary>
Public Class CommMngTests
    Implements IDisposable

    ''' <summary>
    ''' The host side sends and expects Shift-JIS, and the target side sends UTF-8. The tests
    ''' compare bytes in both encodings to check what CommManager passes through and what it
    ''' converts.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("SHIFT-JIS")
    ''' <summary>
    ''' Reflection reaches the private fields and methods of commMngForm, CommManager and Control
    ''' through these flags. Instance members only; shared members would need BindingFlags.Static.
    ''' </summary>
    Private Const NonPublic As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' MySettings is reached by type name and held as Object. Its indexer and its Reload and Save
    ''' calls are therefore late-bound, which needs Option Strict Off. Default is the single shared
    ''' settings instance, so changes made here are seen by the CommManager under test.
    ''' </summary>
    Private ReadOnly _settings As Object = Type.GetType("CommMng.My.MySettings, CommMng").GetProperty("Default").GetValue(Nothing)
    ''' <summary>
    ''' Port 0 lets the OS pick a free port. HostPort reads the actual port only after Start has
    ''' bound the listener.
    ''' </summary>
    Private ReadOnly _host As New TcpListener(IPAddress.Loopback, 0)
    Private _hostSock As Socket
    Private _target As Socket
    Private _form As commMngForm
    Private _mng As CommManager

    ''' <summary>
    ''' xUnit builds a new instance for each test. COMM_PROGRAMS is therefore set before any
    ''' CommManager reads it, and the listener is already accepting before OpenForm connects to it.
    ''' </summary>
    Public Sub New()
        _settings("COMM_PROGRAMS") = "TestTarget"
        _host.Start()
    End Sub

    ''' <summary>
    ''' Teardown order: the target socket closes first, then CloseMng shuts the manager's servers.
    ''' The form is hidden, and the host side goes last, so the manager never meets a closed host
    ''' while it is still running.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _target IsNot Nothing Then _target.Close()
        If _mng IsNot Nothing Then _mng.CloseMng()
        If _form IsNot Nothing Then _form.Hide()
        If _hostSock IsNot Nothing Then _hostSock.Close()
        _host.Stop()
        ' Reload drops the unsaved COMM_PROGRAMS change from memory, so each test starts from the
        ' stored settings. Interval_IsSavedToMySettingsAndSetOnTheTimer saves its own change and
        ' restores it itself.
        _settings.Reload()
    End Sub

#Region "Helpers"
    Private ReadOnly Property HostPort As Integer
        Get
            ' LocalEndpoint is an IPEndPoint once Start has run. Before that it would still show
            ' port 0.
            Return CType(_host.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>commMngForm started with argument 1 = the host's port (in a test, xunit's own arguments stand there).</summary>
    Private Sub OpenForm()
        ' The constructor already makes a CommManager in _server from argument 1. Under a test
        ' runner that argument is whatever the runner passed.
        _form = New commMngForm
        Dim field As FieldInfo = GetType(commMngForm).GetField("_server", NonPublic)
        ' That first manager is closed so its servers and its host connection attempt do not
        ' linger alongside the one built next.
        CType(field.GetValue(_form), CommManager).CloseMng()
        GetType(commMngForm).GetField("_serverPort", NonPublic).SetValue(_form, HostPort.ToString)
        GetType(commMngForm).GetMethod("OpenServer", NonPublic).Invoke(_form, Nothing)
        ' The late-bound read from Object is assigned to CommManager without a cast.
        _mng = field.GetValue(_form)
        _form.Show()
        ' AcceptSocket blocks until the manager's connection is there. The accepted socket is the
        ' host's end for sending commands and reading answers.
        _hostSock = _host.AcceptSocket()
    End Sub

    ''' <summary>The communication program's side: connects to the port of its server.</summary>
    Private Sub ConnectTarget()
        _target = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        ' ServerList(0) is the server for TestTarget, the only name in COMM_PROGRAMS. The target
        ' connects to that server's port the way a real communication program would.
        _target.Connect(IPAddress.Loopback, _mng.ServerList(0).Port)
        ' IsConnect is set on the manager's side after the accept completes, so it is polled
        ' rather than read at once.
        Assert.True(WaitFor(Function() _mng.ServerList(0).IsConnect))
    End Sub

    ''' <summary>Waits up to 5 s, keeping the form's message loop going (the manager's events Invoke onto it).</summary>
    Private Shared Function WaitFor(ByVal cond As Func(Of Boolean)) As Boolean
        ' The test thread is the form's UI thread. Without DoEvents, any event the manager Invokes
        ' onto the form would never run, and the condition would stay false until the 5 s limit.
        Dim limit As Date = Now.AddSeconds(5)
        Do Until cond()
            ' A timeout returns False instead of throwing, so each caller's Assert.True reports
            ' the failure.
            If Now > limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>What arrives on a socket, read until nothing more is pending (as ReceiveDataCallback does).</summary>
    Private Shared Function ReceiveBytes(ByVal sock As Socket) As Byte()
        Dim data As New List(Of Byte)
        ' This waits only for the first byte. After that the loop reads whatever is already
        ' pending, so a message that arrives in two pieces with a gap between them could be split
        ' across two calls.
        Assert.True(WaitFor(Function() sock.Available > 0), "nothing received")
        Do While sock.Available > 0
            ' The buffer is sized to what is pending now. Take keeps only the count Receive
            ' actually returned.
            Dim buf(sock.Available - 1) As Byte
            data.AddRange(buf.Take(sock.Receive(buf)))
        Loop
        Return data.ToArray
    End Function

    Private Shared Function Receive(ByVal sock As Socket, ByVal enc As Encoding) As String
        Return enc.GetString(ReceiveBytes(sock))
    End Function

    Private Function Ctl(Of T As Control)(ByVal name As String) As T
        ' The search covers nested containers. Index 0 throws if no control of that name exists,
        ' and the cast throws if it has another type.
        Return DirectCast(_form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(ByVal ctl As Control)
        ' OnClick as a press does: PerformClick skips the hidden debug buttons.
        GetType(Control).GetMethod("OnClick", NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    Private Shared Function OpenPrompt() As MessageForm
        ' The result is Nothing when no MessageForm is open. The prompt tests use that to see when
        ' the prompt has closed.
        Return Application.OpenForms.OfType(Of MessageForm)().FirstOrDefault()
    End Function

    Private Function Timer() As Timers.Timer
        ' This is the manager's private System.Timers.Timer. btnSetInterval sets it, Button8 and
        ' Button9 switch it, and its ticks drive the restart of programs that have ended.
        Return GetType(CommManager).GetField("_timer", NonPublic).GetValue(_mng)
    End Function
#End Region

    <Fact>
    Public Sub Start_ConnectsToTheHostAndListsTheConnectedProgram()
        OpenForm()
        ' The port is appended straight after the text, with no space, for example "SMBG is
        ' connected.5000" for port 5000.
        Assert.Equal("SMBG is connected." & HostPort, Ctl(Of Label)("lblSmbg").Text)

        ConnectTarget()
        Dim lstClient As ListBox = Ctl(Of ListBox)("lstClient")
        Assert.True(WaitFor(Function() lstClient.Items.Count = 1))
        ' The list entry names the program and its server's port, not the host port.
        Assert.Equal("TestTarget(" & _mng.ServerList(0).Port & ") is connected.", lstClient.Items(0))
        Assert.Equal("Current communication target is [TestTarget].", Ctl(Of Label)("lblTarget").Text)

        _target.Close()
        ' A normal close, FIN rather than reset, also removes the entry.
        Assert.True(WaitFor(Function() lstClient.Items.Count = 0))
    End Sub

    <Fact>
    Public Sub Disconnect_ProgramResetsItsConnection_IsNoLongerListed()
        OpenForm()
        ConnectTarget()
        Dim lstClient As ListBox = Ctl(Of ListBox)("lstClient")
        Assert.True(WaitFor(Function() lstClient.Items.Count = 1))

        ' A program that ends abruptly resets its connection instead of closing it.
        _target.LingerState = New LingerOption(True, 0)
        _target.Close()
        Assert.True(WaitFor(Function() lstClient.Items.Count = 0))
        ' IsArrive goes back to False for the dropped program.
        Assert.False(_mng.ServerList(0).IsArrive)
    End Sub

    <Fact>
    Public Sub Start_WithoutHost_ShowsNotConnectedAndWritesTheActionLog()
        ' The port is read before Stop, because afterwards nothing listens there and the connect
        ' is refused.
        Dim port As Integer = HostPort
        _host.Stop()
        Dim log As String = LogLib.LogWriter.LogFilePath()
        ' The lines already in the log are counted so that only the line written by this test is
        ' examined. A missing log counts as 0 lines.
        Dim before As Integer = If(File.Exists(log), File.ReadAllLines(log).Length, 0)

        _mng = New CommManager(port.ToString)

        ' The manager is still built, marked OK, when the host is unreachable. Only SMBGConnect
        ' reports the failure.
        Assert.True(_mng.IsOK)
        Assert.False(_mng.SMBGConnect)
        ' The last new line is split on tabs. Cells 1 to 3 are the kind, the class and the level,
        ' and cell 4 is the message.
        Dim cells As String() = File.ReadAllLines(log).Skip(before).Last().Split(ControlChars.Tab)
        Assert.Equal({"UnExpectedError", "CommManager", "Error"}, cells.Skip(1).Take(3).ToArray())
        Assert.StartsWith("SMBG Connect Error:", cells(4))
    End Sub

    <Fact>
    Public Sub Relay_HostCommandReachesTheProgramAndItsAnswerTheHost_LogsFillAndClear()
        OpenForm()
        ConnectTarget()
        Dim port As Integer = _mng.ServerList(0).Port

        ' For ASCII text, Shift-JIS and UTF-8 give the same bytes. This test checks routing and
        ' logging, and the Framing test checks encodings.
        _hostSock.Send(SJIS.GetBytes("ReadStart"))
        Assert.Equal("ReadStart", Receive(_target, Encoding.UTF8))
        ' The status label reflects the last host command, here the edit-setting read.
        Assert.True(WaitFor(Function() Ctl(Of Label)("lblServerStatus").Text = "Meter connection standby (Edit setting)"))

        _target.Send(Encoding.UTF8.GetBytes("SettingReadEnd"))
        Assert.Equal("SettingReadEnd", Receive(_hostSock, SJIS))

        Dim lstRecive As ListBox = Ctl(Of ListBox)("lstReciveLog")
        Dim lstWrite As ListBox = Ctl(Of ListBox)("lstWriteLog")
        ' Both log lists are filled through the form's thread, hence the wait. Each list holds one
        ' entry per direction, in the order the messages passed.
        Assert.True(WaitFor(Function() lstRecive.Items.Count = 2 AndAlso lstWrite.Items.Count = 2))
        Assert.EndsWith("From SMBG (" & HostPort & ") to [ReadStart] are received.", lstRecive.Items(0))
        Assert.EndsWith("From TestTarget(" & port & ") to [SettingReadEnd] are received.", lstRecive.Items(1))
        Assert.EndsWith("TestTarget(" & port & ") is sent to [ReadStart]", lstWrite.Items(0))
        Assert.EndsWith("SMBG(" & HostPort & ") is sent to [SettingReadEnd]", lstWrite.Items(1))

        ' The clear buttons empty their lists at once, so there is no WaitFor.
        Click(Ctl(Of Button)("btnLogClear"))
        Click(Ctl(Of Button)("btnwriteLogClear"))
        Assert.Empty(lstRecive.Items)
        Assert.Empty(lstWrite.Items)
    End Sub

    <Fact>
    Public Sub Framing_Chr4SeparatesTheArgument_ShiftJisGoesOut()
        OpenForm()
        ConnectTarget()

        ' Chr(4) separates the command from its argument, and the argument here holds non-ASCII
        ' text.
        Dim command As String = "PatientRead" & Chr(4) & "患者01"
        _hostSock.Send(SJIS.GetBytes(command))
        Dim got As Byte() = ReceiveBytes(_target)
        ' Host-to-program traffic arrives as the host's Shift-JIS bytes unchanged, not re-encoded
        ' as UTF-8.
        Assert.Equal(SJIS.GetBytes(command), got)
        ' Splitting on Chr(4) gives exactly the command and its argument.
        Assert.Equal({"PatientRead", "患者01"}, Split(SJIS.GetString(got), Chr(4)))

        _target.Send(Encoding.UTF8.GetBytes("SerialReadEnd" & Chr(4) & "済"))
        ' Program-to-host traffic is converted: UTF-8 bytes in, Shift-JIS bytes of the same text
        ' out, Chr(4) included.
        Assert.Equal(SJIS.GetBytes("SerialReadEnd" & Chr(4) & "済"), ReceiveBytes(_hostSock))
    End Sub

    <Fact>
    Public Sub Prompts_OpenForTheMeter_CloseOnTheAnswer_CancelSendsProcessCancel()
        OpenForm()

        ' No program connected: the error is shown in the prompt.
        _hostSock.Send(SJIS.GetBytes("ReadStart"))
        ' With no program connected, the meter prompt opens anyway and shows the error in
        ' lblMessage.
        Assert.True(WaitFor(Function() OpenPrompt() IsNot Nothing AndAlso OpenPrompt().Controls("lblMessage").Text = "The communication program is not connected."))

        ConnectTarget()
        _hostSock.Send(SJIS.GetBytes("PatientRead" & Chr(4) & "P001"))
        Assert.True(WaitFor(Function() OpenPrompt() IsNot Nothing AndAlso OpenPrompt().Controls("lblSubMessage").Text = "Import data from the connected meter."))
        ' The forwarded command is drained so the next Receive on the target sees only later
        ' traffic.
        Receive(_target, Encoding.UTF8)
        ' The program's end answer, here with argument False, closes the prompt.
        _target.Send(Encoding.UTF8.GetBytes("PatientReadEnd" & Chr(4) & "False"))
        Assert.True(WaitFor(Function() OpenPrompt() Is Nothing))
        ' The answer relayed to the host is drained, for the same reason as on the target side.
        Receive(_hostSock, SJIS)

        _hostSock.Send(SJIS.GetBytes("CLEAR"))
        Assert.Equal("CLEAR", Receive(_target, Encoding.UTF8))
        Assert.True(WaitFor(Function() OpenPrompt() IsNot Nothing AndAlso OpenPrompt().Controls("lblSubMessage").Text = "Delete memory data of the connected meter."))
        ' The label is set together with the prompt, so it is read without waiting.
        Assert.Equal("Meter connection standby (Clear process)", Ctl(Of Label)("lblServerStatus").Text)

        ' Cancel triggers two messages: ModeDataRecive to the program and ProcessCancel to the
        ' host. The status label goes back to Normal and the prompt closes before Click returns.
        Click(OpenPrompt().Controls("btnCancel"))
        Assert.Equal("ModeDataRecive", Receive(_target, Encoding.UTF8))
        Assert.Equal("ProcessCancel", Receive(_hostSock, SJIS))
        Assert.Equal("Normal", Ctl(Of Label)("lblServerStatus").Text)
        Assert.Null(OpenPrompt())
    End Sub

    <Fact>
    Public Sub Interval_IsSavedToMySettingsAndSetOnTheTimer()
        OpenForm()
        Dim interval As NumericUpDown = Ctl(Of NumericUpDown)("CommInterval")
        ' The form shows 10000 ms to begin with, from the stored COMM_INTERVAL.
        Assert.Equal(10000D, interval.Value)
        Try
            interval.Value = 20000
            Click(Ctl(Of Button)("btnSetInterval"))

            ' Timers.Timer.Interval is a Double in milliseconds, hence 20000.0.
            Assert.Equal(20000.0, Timer().Interval)
            ' Reload rereads the stored file, so the value is only there if btnSetInterval called
            ' Save.
            _settings.Reload()
            Assert.Equal(20000, _settings("COMM_INTERVAL"))
        Finally
            ' The default is restored and saved even on failure, so later tests and runs start at
            ' 10000 again.
            _settings("COMM_INTERVAL") = 10000
            _settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub Watch_RestartsAProgramThatEnded_AndLogsItInTheBootLog()
        ' A program that ends at once, where CommManager starts programs from (bin/).
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestTarget.exe")
        ' A shell script stands in for an executable. It needs a Unix-like system with /bin/sh and
        ' chmod, and started as a process it exits at once.
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "exit 0" & vbLf)
        Try
            ' Without the execute bit, starting the file would fail rather than run and end.
            Process.Start("chmod", "+x """ & exe & """").WaitForExit()
            OpenForm()
            ' The timer is set directly because btnSetInterval cannot go below 10 s. At 300 ms the
            ' restart shows within WaitFor's 5 s.
            Timer().Interval = 300   ' the form allows 10 s at least
            Dim lstCommOpen As ListBox = Ctl(Of ListBox)("lstCommOpenLog")
            Assert.True(WaitFor(Function() lstCommOpen.Items.Count > 0))
            ' The boot log entry ends with the program and its server port after a closing
            ' bracket.
            Assert.EndsWith("]TestTarget(" & _mng.ServerList(0).Port & ") rebooted", lstCommOpen.Items(0))

            Click(Ctl(Of Button)("btnCommLogClear"))
            Assert.Empty(lstCommOpen.Items)
        Finally
            ' Stopping the timer before deleting the file keeps the watcher from trying to start
            ' it again during teardown.
            If _mng IsNot Nothing Then _mng.TimerOFF()
            File.Delete(exe)
        End Try
    End Sub

    <Fact>
    Public Sub DebugButtons_SendTheirCommandToTheProgram_AutoStartStopsTheTimer()
        OpenForm()
        ConnectTarget()
        ' Button1 to Button7 send these words in this order, each one straight to the program.
        Dim words As String() = {"WriteEditSetting", "CLEAR", "NAME_CLEAR", "IMAGE_CLEAR", "CONFIG_CLEAR", "ALL_CLEAR", "ImageWriteStart"}
        For i As Integer = 0 To words.Length - 1
            Click(Ctl(Of Button)("Button" & (i + 1)))
            Assert.Equal(words(i), Receive(_target, Encoding.UTF8))
        Next

        Click(Ctl(Of Button)("Button9"))
        ' Button9 stops the watch timer, and Button8 starts it again.
        Assert.False(Timer().Enabled)
        Click(Ctl(Of Button)("Button8"))
        Assert.True(Timer().Enabled)
    End Sub

    <Fact>
    Public Sub Quit_HostUnloadEndsCommMng_CloseMngSendsUnloadOnceAndClosesTheServers()
        _mng = New CommManager(HostPort.ToString)
        Dim ended As Boolean = False
        ' commMngEnd is raised when the host sends UNLOAD. The form's handler for it is what leads
        ' to CloseMng.
        AddHandler _mng.commMngEnd, Sub() ended = True
        _hostSock = _host.AcceptSocket()
        ConnectTarget()
        Dim port As Integer = _mng.ServerList(0).Port

        _hostSock.Send(SJIS.GetBytes("UNLOAD"))
        Assert.True(WaitFor(Function() ended))

        ' What commMngForm.ProcessEnd and then its FormClosing do.
        _mng.CloseMng()
        ' The second call, as FormClosing makes after ProcessEnd, must not send again. Two sends
        ' would usually arrive together and read as "UNLOADUNLOAD".
        _mng.CloseMng()
        Assert.Equal("UNLOAD", Receive(_target, Encoding.UTF8))
        ' After CloseMng nothing listens on the program's port, so a new connect is refused with a
        ' SocketException.
        Assert.Throws(Of SocketException)(Sub() Call New TcpClient().Connect(IPAddress.Loopback, port))
        ' A socket that polls readable with 0 bytes available has received the manager's FIN, so
        ' the host connection was closed.
        Assert.True(WaitFor(Function() _hostSock.Poll(0, SelectMode.SelectRead) AndAlso _hostSock.Available = 0))
    End Sub

End Class
