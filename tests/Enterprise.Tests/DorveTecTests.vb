Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports DorveTec
Imports Xunit

''' <summary>
''' 003_DorveTec: the tray program (run for real against a listener) and its meter jobs, fed with meter
''' answers made from the protocol the code writes (a meter on the SVHID boundary, above hid.dll).
''' </summary>
Public Class DorveTecTests

    Private Const BF As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private Shared ReadOnly ACK As String = ChrW(6)
    Private Shared ReadOnly NAK As String = ChrW(21)
    ' Product code (7) and the 20-character serial field at the head of the [ENQ] answer; the settings
    ' keep the serial trimmed (WORK_METER_SETUP.SERIAL_NO is 15 wide), the download the whole field.
    Private Const SERIAL As String = "GT0001234567890"
    Private Const SERIAL_FIELD As String = "     " & SERIAL
    Private Const HEADER As String = "GT-1820" & SERIAL_FIELD & "|"

    ''' <summary>A meter answering each report written to it; the command is the report as text.</summary>
    Private Class TestMeter
        Inherits SVHID
        Public ReadOnly Sent As New List(Of String)
        Private ReadOnly _answer As Func(Of String, String)
        Private _reply As String = ""

        Public Sub New(ByVal answer As Func(Of String, String))
            MyBase.New("3835", "20")
            _answer = answer
        End Sub

        Public Overrides Function Write(ByVal nReportNo As Integer, ByVal bBuffer() As Byte) As Boolean
            Dim cmd As String = SVHIDCommon.GetByteToString(bBuffer).Replace("[0]", "")
            SyncLock Sent
                Sent.Add(cmd)
            End SyncLock
            _reply = If(_answer(cmd), ACK)
            Return True
        End Function

        Public Overrides Function Read(ByVal nReportNo As Integer, ByRef bBuffer() As Byte) As Boolean
            Dim b As Byte() = System.Text.Encoding.UTF8.GetBytes(_reply)
            Array.Copy(b, bBuffer, Math.Min(b.Length, bBuffer.Length))
            Return True
        End Function
    End Class

    ''' <summary>frmMain as InitializeComponent makes it, without the socket and HID start of New (no port argument here).</summary>
    Private Shared Function NewMainForm() As frmMain
        Dim frm As frmMain = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(frm, Nothing)
        GetType(frmMain).GetMethod("InitializeComponent", BF).Invoke(frm, Nothing)
        Dim handle As IntPtr = frm.Handle
        Return frm
    End Function

    Private Shared Function Member(ByVal obj As Object, ByVal name As String) As Object
        Dim p As PropertyInfo = obj.GetType.GetProperty(name, BF)
        If p IsNot Nothing Then Return p.GetValue(obj, Nothing)
        Return obj.GetType.GetField(name, BF).GetValue(obj)
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(name, BF).Invoke(obj, args)
    End Function

    Private Shared Sub WaitEnd(ByVal process As BaseProcess)
        Dim limit As Date = Now.AddSeconds(20)
        Do While process.ExecFlg AndAlso Now < limit
            Threading.Thread.Sleep(20)
        Loop
        Assert.False(process.ExecFlg)
    End Sub

    Private Shared Function MeasFolder() As String
        Dim folder As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "Meas") & Path.DirectorySeparatorChar
        TestDb.SetConfig("SMBG.config", "meter", "HidFilePath", folder)
        Return folder
    End Function

    ' Job 1: started with the CommMng port, the program connects to 127.0.0.1:<port>; UNLOAD ends it.
    <Fact>
    Public Sub Start_ConnectsToCommMng_AndUnloadEndsIt()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(bin, "DorveTec.exe") & """ " & port)
        psi.WorkingDirectory = bin
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            Try
                Dim limit As Date = Now.AddSeconds(60)
                Do While Not listener.Pending AndAlso Now < limit AndAlso Not p.HasExited
                    Threading.Thread.Sleep(100)
                Loop
                Assert.True(listener.Pending, "DorveTec did not connect")
                Using client As Socket = listener.AcceptSocket()
                    Threading.Thread.Sleep(1000)
                    client.Send(System.Text.Encoding.UTF8.GetBytes("UNLOAD"))
                    Assert.True(p.WaitForExit(30000), "UNLOAD did not end DorveTec")
                    Assert.Equal(0, p.ExitCode)
                End Using
            Finally
                If Not p.HasExited Then p.Kill()
                listener.Stop()
            End Try
        End Using
    End Sub

    ' Job 2: each CommMng command (one per message, Chr(4) before an argument) selects what the next meter runs.
    <Fact>
    Public Sub SocketCommands_SelectTheNextMeterJob()
        Dim frm As frmMain = NewMainForm()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        GetType(frmMain).GetField("_serverPort", BF).SetValue(frm, CType(listener.LocalEndpoint, IPEndPoint).Port.ToString)
        CallPrivate(frm, "InitSocket")
        Using server As Socket = listener.AcceptSocket()
            Dim expect = Sub(cmd As String, mode As String, check As Func(Of Boolean))
                             server.Send(System.Text.Encoding.UTF8.GetBytes(cmd))
                             Dim limit As Date = Now.AddSeconds(5)
                             Do Until (Member(frm, "_commMode").ToString = mode AndAlso check()) OrElse Now > limit
                                 Threading.Thread.Sleep(20)
                             Loop
                             Assert.Equal(mode, Member(frm, "_commMode").ToString)
                             Assert.True(check(), cmd)
                         End Sub
            expect("CLEAR", "DataClear", Function() Member(frm, "_clearMode").ToString = "MeasData")
            expect("CONFIG_CLEAR", "DataClear", Function() Member(frm, "_clearMode").ToString = "SettingData")
            expect("ReadStart", "ReadSetting", Function() True)
            expect("WriteEditSetting", "WriteSettig", Function() True)
            expect("PatientRead" & ChrW(4) & "P001", "dataRecive", Function() CStr(Member(frm, "recivePatientId")) = "P001" AndAlso CBool(Member(frm, "isPatientSelected")))
            expect("ModeDataRecive", "dataRecive", Function() Not CBool(Member(frm, "isPatientSelected")))
        End Using
        listener.Stop()
        Application.DoEvents()
    End Sub

    ' Job 3: a differential download with clock sync writes the records newer than INF_PATIENT's last
    ' meter date to the next NNNNNN.DAT, and the clock sync to the AutoClockSync log.
    <Fact>
    Public Sub Download_WritesNewRecordsToDatFile_AndSyncsClock()
        TestDb.Create()
        Dim meas As String = MeasFolder()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, CARD_SERIAL, LAST_METER_DATE, LAST_METER_TIME) VALUES ('P001', '" & SERIAL_FIELD & "', '20250112', '0000')")
        Dim records() As String = {"0120250115083008|", "0005250114070080|", "0150250110080000|"}
        Dim meter As New TestMeter(Function(cmd)
                                       If cmd = "[ENQ]" Then Return HEADER
                                       If cmd = "R100|" Then Return "003|"
                                       If cmd.StartsWith("R102") Then Return records(CInt(cmd.Substring(4, 3)))
                                       Return Nothing
                                   End Function)
        Dim rcv As New DataReciver(NewMainForm(), meter)
        ' As StartDataRecive passes them for AUTO_SYNC_CLOCK "1", ALL_DOWNLOAD "0" and RECEIVE_MODE "0".
        rcv.SetParameter(True, False, True, False, False, False, "", "")
        rcv.ExecFlg = True
        rcv.DataReadStart()
        WaitEnd(rcv)

        Assert.False(rcv.ErrFlg)
        Assert.False(rcv.IsZeroData)
        Assert.Equal(3, rcv.CalcDataCount)
        Assert.Equal({"[ENQ]", "COMMAND", "R100|", "R102000|", "R102001|", "R102002|", "[EOT]"}, meter.Sent.Where(Function(c) Not c.StartsWith("W001")))
        Assert.Matches("^W001\d{10}00\|$", meter.Sent(2))
        Dim lines() As String = File.ReadAllLines(Path.Combine(meas, "000001.DAT"), System.Text.Encoding.GetEncoding("shift_jis"))
        Assert.Equal({HEADER, "120,0,,202501150830,〇,,,", "10,<,,202501140700,,,,"}, lines)
        Dim log As String = Directory.GetFiles(meas, "*.log", SearchOption.AllDirectories).Single
        Assert.Contains("S/N=" & SERIAL_FIELD & ", ID=P001", File.ReadAllText(log))
    End Sub

    ' Job 4: settings read into WORK_METER_SETUP, edited there, and written back to the meter.
    <Fact>
    Public Sub Settings_ReadIntoWorkMeterSetup_AndWrittenBack()
        TestDb.Create()
        Dim answers As New Dictionary(Of String, String) From {
            {"[ENQ]", HEADER}, {"R001|", "2501150830|"}, {"R000|", "01A5|"},
            {"R010|", "10730" & "00000" & "11200" & "00000" & "02100" & "|"}, {"R009|", "070|"}}
        Dim frm As frmMain = NewMainForm()
        Dim db As New DorveTec.Common.DBCommon
        db.Connect()

        Dim reader As New SettingReader(frm, New TestMeter(Function(cmd) If(answers.ContainsKey(cmd), answers(cmd), Nothing)))
        reader.ExecFlg = True
        reader.ReadStart()
        WaitEnd(reader)
        Assert.False(reader.ErrFlg)
        Assert.True(reader.UpdateDataBase(db))
        Dim row As DataRow = TestDb.Table("SELECT * FROM WORK_METER_SETUP").Rows.Cast(Of DataRow).Single
        Assert.Equal(New Object() {Environment.MachineName, SERIAL, "GT-1820", "20250115", "0830", "1", "0", "1", "1", "10730", "02100", "1070", "0"},
                     New Object() {row("TERM_ID"), row("SERIAL_NO"), row("PRODUCT_CODE"), row("METER_DATE"), row("METER_TIME"), row("TIME_DISP"), row("YYMM_DISP"),
                      row("BUZZER_VOLUME"), row("AVERAGE_DISP"), row("ALARM2_1"), row("ALARM2_5"), row("TARGET_VAL_LOWER"), row("STATUS")})

        ' The meter setting program edits the row: loud buzzer, hypo off, lower limit 80, a new clock.
        TestDb.Exec("UPDATE WORK_METER_SETUP SET BUZZER_VOLUME = '3', TARGET_VAL_LOWER = '0080', METER_DATE = '20250201', METER_TIME = '0915'")
        Dim meter As New TestMeter(Function(cmd) If(answers.ContainsKey(cmd), answers(cmd), Nothing))
        Dim writer As New SettingWriter(frm, meter)
        Dim loaded As Setting.Info = writer.GetSettingData(db, reader.GetTermID, reader.GetSerialNo)
        Assert.Equal(SERIAL, writer.GetSerialNo)
        writer.ExecFlg = True
        writer.WriteStart(loaded)
        WaitEnd(writer)
        db.Disconnect()
        Assert.False(writer.ErrFlg, writer.Message)
        Assert.Equal({"[ENQ]", "COMMAND", "W001250201091500|", "R000|", "W00001A3|", "W010" & "10730000001120000000" & "02100|", "W009080|", "[EOT]"}, meter.Sent)
        Assert.Equal(7, BaseProcess.GetProcessCount)
    End Sub

    ' Job 4: clearing the meter (data or settings) sends W101 in command mode, then powers off.
    <Fact>
    Public Sub Clear_SendsW101InCommandMode()
        Dim meter As New TestMeter(Function(cmd) If(cmd = "[ENQ]", HEADER, Nothing))
        Dim clear As New ClearData(NewMainForm(), meter)
        clear.ExecFlg = True
        clear.ClearStart(ClearData.clearType.MeasData)
        WaitEnd(clear)
        Assert.False(clear.ErrFlg)
        Assert.Equal({"[ENQ]", "COMMAND", "W101|", "[EOT]"}, meter.Sent)
        Assert.Equal(3, BaseProcess.GetProcessCount)
    End Sub

    ' A refused record, a refused write and a missing settings row end in error, with nothing written;
    ' so do a refused clear and a meter that does not answer [ENQ], for a clear and for a settings read.
    <Fact>
    Public Sub MeterRefusals_EndInError()
        TestDb.Create()
        Dim meas As String = MeasFolder()
        Dim frm As frmMain = NewMainForm()
        Dim rcv As New DataReciver(frm, New TestMeter(Function(cmd)
                                                          If cmd = "[ENQ]" Then Return HEADER
                                                          If cmd = "R100|" Then Return "002|"
                                                          If cmd = "R102001|" Then Return NAK
                                                          If cmd.StartsWith("R102") Then Return "0120250115083000|"
                                                          Return Nothing
                                                      End Function))
        rcv.SetParameter(False, False, False, False, False, False, "", "")
        rcv.ExecFlg = True
        rcv.DataReadStart()
        WaitEnd(rcv)
        Assert.True(rcv.ErrFlg)
        Assert.False(Directory.Exists(meas) AndAlso Directory.GetFiles(meas, "*.DAT").Any)

        Dim db As New DorveTec.Common.DBCommon
        db.Connect()
        Dim writer As New SettingWriter(frm, New TestMeter(Function(cmd) If(cmd = "[ENQ]", HEADER, If(cmd.StartsWith("W001"), NAK, Nothing))))
        Assert.Null(writer.GetSettingData(db, "", "").TermID)
        TestDb.Exec("INSERT INTO WORK_METER_SETUP (TERM_ID, SERIAL_NO, METER_DATE, METER_TIME, TIME_DISP, YYMM_DISP, BUZZER_VOLUME, AVERAGE_DISP, TARGET_VAL_LOWER) VALUES ('" & Environment.MachineName & "', '" & SERIAL & "', '20250115', '0830', '1', '0', '1', '1', '1070')")
        Dim loaded As Setting.Info = writer.GetSettingData(db, "", "")
        db.Disconnect()
        Assert.Equal(SERIAL, loaded.SerialNo)
        ' With the meter connected (as UpdateStatus sets it) the message names the refused step.
        BaseProcess.SetHidConnFlg(True)
        Try
            writer.ExecFlg = True
            writer.WriteStart(loaded)
            WaitEnd(writer)
        Finally
            BaseProcess.SetHidConnFlg(False)
        End Try
        Assert.True(writer.ErrFlg)
        Assert.Contains("W001", writer.Message)

        For Each answer As Func(Of String, String) In {Function(cmd As String) If(cmd = "[ENQ]", HEADER, If(cmd = "W101|", NAK, Nothing)), Function(cmd As String) CStr(Nothing)}
            Dim clear As New ClearData(frm, New TestMeter(answer))
            clear.ExecFlg = True
            clear.ClearStart(ClearData.clearType.MeasData)
            WaitEnd(clear)
            Assert.True(clear.ErrFlg)
        Next
        Dim reader As New SettingReader(frm, New TestMeter(Function(cmd) Nothing))
        reader.ExecFlg = True
        reader.ReadStart()
        WaitEnd(reader)
        Assert.True(reader.ErrFlg)
    End Sub

    ' Job 5: the read progress screen is the full-screen lock screen when INF_ENVIRONMENT has
    ' LOCK_STATUS and START_LOCK "1", else the dialog; both follow the count; the end screen takes
    ' its wait from Lock.xml and its picture from Lock2.png.
    <Fact>
    Public Sub ProgressScreens_FollowLockSettings()
        TestDb.Create()
        TestDb.Exec("INSERT INTO INF_ENVIRONMENT (TERM_ID, LOCK_STATUS, START_LOCK) VALUES ('" & Environment.MachineName & "', '1', '1')")
        Dim frm As frmMain = NewMainForm()

        CallPrivate(frm, "OpenReadMsgForm", 0)
        Dim lockForm As Object = Member(frm, "MaximumMsgForm")
        Assert.True(lockForm.Visible)
        Assert.Equal("Transferring data ", Member(lockForm, "lblTitle").Text)
        CallPrivate(frm, "UpdateReadMsg", 5, 20)
        Assert.Equal("25", Member(lockForm, "lblProgressPercent").Text)
        Assert.Equal(CInt(Member(lockForm, "PnlProgress").Width * 0.25), Member(lockForm, "PnlProgressChild").Width)
        CallPrivate(frm, "CloseMsgForm")

        TestDb.Exec("UPDATE INF_ENVIRONMENT SET START_LOCK = '0'")
        CallPrivate(frm, "OpenReadMsgForm", 0)
        Assert.False(CBool(Member(frm, "_IsMaximumOpen")))
        Dim dialog As Object = Member(frm, "DialogMsgForm")
        Assert.False(Member(dialog, "lblCount").Visible)
        CallPrivate(frm, "UpdateReadMsg", 3, 12)
        Assert.Equal(New Object() {"3", "12"}, New Object() {Member(dialog, "lblCount").Text, Member(dialog, "lblAllcount").Text})
        Assert.True(Member(dialog, "lblCount").Visible)
        CallPrivate(frm, "CloseMsgForm")

        Dim endForm As New MaximunEndMsgForm("Done")
        endForm.Show()
        Assert.Equal(New Object() {"Data transfer is completed. ", "Done"}, New Object() {Member(endForm, "lbltitle").Text, Member(endForm, "lblMessage").Text})
        Assert.Equal(5000, Member(endForm, "Timer1").Interval)
        Assert.NotNull(Member(endForm, "PicImg").Image)
        endForm.Hide()
        Application.DoEvents()
    End Sub

    ' Job 6: the debug window's buttons clear the log and pick read, write or clear (of the combo's type).
    <Fact>
    Public Sub DebugButtons_ClearLogAndPickTheJob()
        Dim frm As frmMain = NewMainForm()
        frm.Show()
        frm.addLog("Socket", "test")
        Dim click = Sub(name As String)
                        Dim b As Button = CType(Member(frm, name), Button)
                        b.Visible = True
                        b.PerformClick()
                    End Sub
        click("btnClear")
        Assert.Equal(0, CType(Member(frm, "lstLog"), ListBox).Items.Count)
        click("btnReadSetting")
        Assert.Equal("ReadSetting", Member(frm, "_commMode").ToString)
        click("Button1")
        Assert.Equal("WriteSettig", Member(frm, "_commMode").ToString)
        CType(Member(frm, "ComboBox1"), ComboBox).SelectedIndex = 1
        click("Button2")
        Assert.Equal(New String() {"DataClear", "SettingData"}, New String() {Member(frm, "_commMode").ToString, Member(frm, "_clearMode").ToString})
        frm.Hide()
        Application.DoEvents()
    End Sub

    ' Name images: a line narrower than one character puts each character on its own line, and a
    ' 16-colour GIF is made of a picture whose extremes differ by a few steps of red near 255.
    <Fact>
    Public Sub NameImage_NarrowLine_AndCloseColours()
        Using bmp As New Drawing.Bitmap(2, 1), g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp), f As New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 20)
            Assert.Equal("A" & vbCrLf & "B", DorveTec.MyCommon.AdjustImageString("AB", g, f, 1))
            bmp.SetPixel(0, 0, Drawing.Color.FromArgb(246, 0, 0))
            bmp.SetPixel(1, 0, Drawing.Color.FromArgb(255, 0, 0))
            Dim png As String = Path.Combine(Path.GetTempPath(), "p003_red_" & Guid.NewGuid.ToString("N") & ".png")
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
            Dim converter As New DorveTec.MyBitmap
            Assert.True(converter.Create4bppIndexedGifBy24RGB(png, png & ".gif"), converter.Message)
            Assert.Equal(16, converter.GetPalette.Entries.Length)
            File.Delete(png)
        End Using
    End Sub

    ' The CRC (CCITT, initial 0) and the frames: HID reports of 64 bytes with [ENQ]/[EOT] as one control
    ' byte and control bytes read back as tags; image blocks STX, number, complement, 1024 bytes, CRC high first.
    <Fact>
    Public Sub Crc16Ccitt_AndFrames()
        Dim crc As New Norrera.SVHIDCS.SVHIDCRC2()
        crc.Crc16Ccitt(Norrera.SVHIDCS.InitialCrcValue.Zeros)
        Assert.Equal(New Byte() {&HC3, &H31}, crc.ComputeChecksumBytes(System.Text.Encoding.ASCII.GetBytes("123456789")))

        Dim report As Byte() = SVHIDCommon.GetWriteBuffer("[ENQ]", Nothing)
        Assert.Equal(64, report.Length)
        Assert.Equal({5, 0}, report.Take(2).Select(Function(b) CInt(b)))
        Assert.Equal("R102007|", System.Text.Encoding.UTF8.GetString(SVHIDCommon.GetWriteBuffer("R102007|", Nothing), 0, 8))
        Assert.Equal("[STX]AB[ETX][0]", SVHIDCommon.GetByteToString(New Byte() {2, 65, 66, 3, 0}))
        ' A binary report (SendBinary) carries its data; a command given with its own bytes goes once.
        Assert.Equal({2, 70, 185, 0}, SVHIDCommon.GetWriteBuffer("", New Byte() {2, 70, 185}).Take(4).Select(Function(b) CInt(b)))
        Assert.Equal("U|" & ChrW(0), System.Text.Encoding.UTF8.GetString(SVHIDCommon.GetWriteBuffer("U|", System.Text.Encoding.UTF8.GetBytes("U|")), 0, 3))

        Dim png As String = Path.Combine(Path.GetTempPath(), "p003_bk_" & Guid.NewGuid.ToString("N") & ".png")
        Using bmp As New Drawing.Bitmap(8, 8)
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim img As New clsImageMng()
        img.BkImagePath = png
        Dim head As Byte() = img.BkImageData.HeaderBlock
        Assert.Equal(1029, head.Length)
        Assert.Equal({2, 0, 255}, head.Take(3).Select(Function(b) CInt(b)))
        Assert.Equal("customim.bin", System.Text.Encoding.ASCII.GetString(head, 3, 12))
        Dim payloadCrc As Byte() = crc.ComputeChecksumBytes(head.Skip(3).Take(1024).ToArray)
        Assert.Equal({payloadCrc(1), payloadCrc(0)}, {head(1027), head(1028)})
        Assert.Equal(69, img.BkImageData.DataBlock.Count)
        Assert.Equal({2, 70, 185}, img.BkImageData.EndBlock.Take(3).Select(Function(b) CInt(b)))
        File.Delete(png)
    End Sub

End Class
