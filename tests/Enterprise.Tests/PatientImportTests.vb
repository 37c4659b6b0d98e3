Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports PatientImport

' 009_PatientImport: the tray form as the program starts it (Load reads PatientImport.config, INF_KARTE_OPTION
' and INF_MASTER, connects both databases), its timer, buttons and tray icon; the program's own message boxes
' are answered by clicking their buttons.
Public Class PatientImportTests

    ''' <summary>
    ''' Public and non-public instance flags, so reflection reaches the form's private handlers and
    ''' fields such as Timer1, Worker and isDoWork.
    ''' </summary>
    Private Const BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' Built once when the class loads: the patient log's folder for the current year, holding the
    ''' monthly files that PatientLog reads and the Temp.log written when debug output is on.
    ''' </summary>
    Private Shared ReadOnly LogFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PatientLog", Now.ToString("yyyy"))

    ''' <summary>
    ''' The import writes discharged-patient logs under this folder in year and month subfolders;
    ''' one test seeds a 2000 folder here to see old folders pruned.
    ''' </summary>
    Private Shared ReadOnly DeleteLogFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PatientLog", "DeleteInfoLog")

    ''' <summary>
    ''' Set by Start to a "csv" folder beside the fresh database and written to the SavePath
    ''' setting; the tests drop PDATA files into it, and processed files end up under its Log
    ''' subfolder.
    ''' </summary>
    Private _csv As String
    ''' <summary>
    ''' Set by Start to a "link" folder written to ReadPath; in link mode the program keeps Index,
    ''' Data and Log folders with OK and NG subfolders under it.
    ''' </summary>
    Private _link As String

#Region "helpers"

    ''' <summary>
    ''' Looks for a property first, then a field. If neither exists, GetField returns Nothing and
    ''' the call throws NullReferenceException, so a misspelt name fails the test instead of
    ''' yielding Nothing.
    ''' </summary>
    Private Shared Function Member(ByVal obj As Object, ByVal name As String) As Object
        Dim p As PropertyInfo = obj.GetType.GetProperty(name, BF)
        If p IsNot Nothing Then Return p.GetValue(obj, Nothing)
        Return obj.GetType.GetField(name, BF).GetValue(obj)
    End Function

    ''' <summary>
    ''' Looks the method up by name alone, so an overloaded name would throw
    ''' AmbiguousMatchException; tests pass the form and EventArgs.Empty as an event handler's
    ''' sender and e.
    ''' </summary>
    Private Shared Function CallPrivate(ByVal obj As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(name, BF).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' Searches all nested children, so controls inside panels or group boxes are found; if no
    ''' control has that name, indexing the empty result throws.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal frm As Form, ByVal name As String) As T
        Return DirectCast(frm.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Pumps messages between 50 ms sleeps so the form's timers, the worker's completion callbacks
    ''' and Answer's timer can run on this thread. The final call to done() also counts a condition
    ''' that turns true right at the deadline. The default limit is 20 seconds.
    ''' </summary>
    Private Shared Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    ''' <summary>Answers the program's message boxes in turn by clicking the button with each text.</summary>
    Private Shared Function Answer(ParamArray buttons() As String) As Timer
        ' Button texts are answered in order. The queue is also stored in Tag so a caller can poll
        ' until Count reaches zero, meaning every expected dialog was clicked.
        Dim queue As New Queue(Of String)(buttons)
        ' A Forms timer ticks on the UI thread, and a modal message box runs its own message loop,
        ' so ticks keep coming while the dialog waits. That is why a PerformClick that opens a box
        ' returns only after this timer has answered it.
        Dim t As New Timer With {.Interval = 200, .Tag = queue}
        AddHandler t.Tick, Sub()
                               ' Once every text is used up, ticks do nothing, but the timer keeps
                               ' running until the caller's Using disposes it.
                               If queue.Count = 0 Then Return
                               ' Takes a snapshot, because forms can open or close while the loop
                               ' runs.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   ' Skips the program's own forms, whose types live in other
                                   ' namespaces, and hidden ones. Only the library's dialog
                                   ' windows are searched, so the tray form's buttons are never
                                   ' clicked by mistake.
                                   If f.GetType.Namespace <> "System.Windows.Forms" OrElse Not f.Visible Then Continue For
                                   ' The "&" mnemonic marker is removed, so "&Yes" matches "Yes".
                                   ' Only the front of the queue is sought, so a dialog that lacks
                                   ' that button is left open.
                                   Dim b As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = queue.Peek())
                                   If b IsNot Nothing Then
                                       queue.Dequeue()
                                       ' Posted with BeginInvoke so the click runs after this tick
                                       ' returns rather than inside the timer handler. At most one
                                       ' button is clicked per tick, so the next answer waits at
                                       ' least 200 ms for its dialog.
                                       f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Waits while another process of this name runs: the form's start refuses a second one and ends the process.</summary>
    Private Shared Sub WaitAlone()
        ' Name of the test host process itself; any other process of this name, such as a parallel
        ' test run, counts as a second instance.
        Dim name As String = Process.GetCurrentProcess().ProcessName
        ' Up to 300 tries at 2 seconds each, about ten minutes. After that it returns anyway and
        ' lets the form start.
        For i As Integer = 1 To 300
            If Process.GetProcessesByName(name).Length <= 1 Then Return
            Threading.Thread.Sleep(2000)
        Next
    End Sub

    ''' <summary>A fresh database pair, this machine's karte link row, the CSV folders in the settings; the form shown.</summary>
    Private Function Start(Optional ByVal omronLink As String = "0", Optional ByVal prepare As Action = Nothing) As Frm_PatientImport
        TestDb.Create()
        ' The karte link row is keyed by this machine's name so Load finds this terminal's karte
        ' database; with KNJ_DBTYPE '0' the form later shows "Access" for the karte database type.
        TestDb.Exec("INSERT INTO INF_KARTE_OPTION (TERM_ID, KNJ_DBPATH, KNJ_TBL_NAME, KNJ_DBTYPE) VALUES ('" & Environment.MachineName & "', '" & TestDb.KartePath & "', 'KARTE_PATIENT', '0')")
        ' omronLink '1' switches on link mode: Load then builds the Index/Data/Log folders and
        ' shows "ON" for the link mode. TZ_TIME1_0 is what new patients receive as ZONE_01.
        TestDb.Exec("UPDATE INF_MASTER SET PATIENT_INFO_LINK = '1', OMRON_SC_SYSTEM = '" & omronLink & "', TZ_TIME1_0 = '0600', TZ_TIME2_0 = '0800'")
        Dim folder As String = Path.GetDirectoryName(TestDb.DbPath)
        _csv = Path.Combine(folder, "csv")
        _link = Path.Combine(folder, "link")
        Directory.CreateDirectory(_csv)
        Directory.CreateDirectory(_link)
        ' Timer "60" is in seconds: the Save test shows "5" becoming a 5000 ms interval, so 60
        ' gives 60000 ms and timed passes stay out of the way of direct Tick calls. The paths
        ' carry a trailing "\", the form the program itself saves them in.
        For Each kv In New Dictionary(Of String, String) From {
                {"SavePath", _csv & "\"}, {"ReadPath", _link & "\"}, {"Timer", "60"}, {"RegistMode", "True"},
                {"NonDataPatientDelete", "False"}, {"TempCheckOutput", "OFF"}, {"WarnLog", "OFF"},
                {"Optimization", "OFF"}, {"DeleteDayCount", "90"}, {"TimerCheckCount", "120"}}
            TestDb.SetConfig("PatientImport.config", "csv", kv.Key, kv.Value)
        Next
        ' Status checking is off by default; only the server-status test turns it on.
        TestDb.SetConfig("SVDBCheck.config", "env", "SVDbCheckFlg", "OFF")
        ' Runs after the defaults and before the form exists, so it can override anything Load
        ' reads, for example a 1-second Timer.
        If prepare IsNot Nothing Then prepare()
        ' Called just before the form is created, so the start check sees only this process.
        WaitAlone()
        ' Off the screen, away from the pointer: Mono leaves the window that ShowInTaskbar replaces in Load behind,
        ' and a mouse message there after the form is disposed would close every form of the next test.
        Dim frm As New Frm_PatientImport With {.StartPosition = FormStartPosition.Manual, .Location = New Drawing.Point(-3000, -3000)}
        ' Show raises Load, which reads the settings and connects both databases; DoEvents then
        ' drains what Load posted.
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Hidden first: Mono can still deliver a mouse message to a disposed form's window, and the error it raises there closes every form.</summary>
    Private Shared Sub Finish(ByVal frm As Frm_PatientImport)
        ' The End menu test has already disposed the form by the time Finally calls this.
        If frm.IsDisposed Then Return
        frm.Hide()
        Application.DoEvents()
        frm.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>One pass of the import as the timer starts it; returns when the worker is done.</summary>
    Private Shared Sub Tick(ByVal frm As Frm_PatientImport)
        ' Runs the tick handler directly instead of waiting for the interval; sender is the form
        ' itself.
        CallPrivate(frm, "Timer1_Tick", frm, EventArgs.Empty)
        Dim worker As System.ComponentModel.BackgroundWorker = Member(frm, "Worker")
        ' Both are checked because the worker can stop being busy before isDoWork is cleared, or
        ' the other way round. If either is still set after 20 seconds, the test fails.
        Assert.True(PumpUntil(Function() Not worker.IsBusy AndAlso Not CBool(Member(frm, "isDoWork"))))
        ' One more pump for anything posted as the pass ended.
        Application.DoEvents()
    End Sub

    Private Shared Function PatientLog() As String
        ' One log file per month, named yyyyMM.log. A missing file reads as "", so Assert.Contains
        ' fails by showing the text instead of throwing.
        Dim file As String = Path.Combine(LogFolder, Now.ToString("yyyyMM") & ".log")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Private Shared Function Setting(ByVal key As String) As String
        ' Reads the value back through the program's own config reader, so the tests see exactly
        ' what the program would load.
        Return PatientImport.Common.XML.GetValueByPatientImport("csv", key)
    End Function

    Private Shared Function Karte(ByVal sql As String) As DataTable
        ' Same as TestDb.Table but against the karte database instead of the main one.
        Return TestDb.Table(sql, TestDb.KartePath)
    End Function

#End Region

    <Fact>
    Public Sub TimedImport_NormalMode_RegistersPatientsInBothDatabases_AndFilesTheCsv()
        ' A 1-second Timer lets Timer1 run the pass on its own, with no direct Tick call.
        Dim frm As Frm_PatientImport = Start(prepare:=Sub() TestDb.SetConfig("PatientImport.config", "csv", "Timer", "1"))
        Try
            ' Fields as the assertions use them: 1st ID, 3rd name, 4th birthday as yyyyMMdd or
            ' yyyy/MM/dd (1970/03/04 is stored as 19700304), 5th sex, 8th ward, 9th and 10th room
            ' parts, 11th last access ("2025/01/15 10:20:30" becomes 20250115102030).
            File.WriteAllText(Path.Combine(_csv, "PDATA20250115120000.csv"),
                              "P001,,Yamada Taro,19600102,1,20250110,,W1,301,A,2025/01/15 10:20:30" & vbCrLf &
                              "P002,,Suzuki Hanako,1970/03/04,2,20250111,,W2,302,," & vbCrLf)
            ' The name lacks the PDATA plus timestamp pattern, so this file is rejected whole.
            File.WriteAllText(Path.Combine(_csv, "WRONGNAME.csv"), "P009,,Nobody,19800101,1,,,,,," & vbCrLf)

            ' Timer1 (1 second) runs the worker; the pass ends with both files moved out of the folder.
            Assert.True(PumpUntil(Function() Directory.GetFiles(_csv).Length = 0))
            ' Processed files go to Log\yyyyMM under the CSV folder: a "Log" prefix for files
            ' imported, an "Err" prefix for rejected ones.
            Dim moved As String = Path.Combine(_csv, "Log", Now.ToString("yyyyMM"))
            Assert.True(File.Exists(Path.Combine(moved, "LogPDATA20250115120000.csv")))
            Assert.True(File.Exists(Path.Combine(moved, "ErrWRONGNAME.csv")))
            Assert.Contains("CSV import file name error:[file name:WRONGNAME.csv]", PatientLog())

            Dim inf As DataTable = TestDb.Table("SELECT * FROM INF_PATIENT ORDER BY PATIENT_ID")
            Assert.Equal({"P001", "P002"}, inf.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("PATIENT_ID"))).ToArray())
            Assert.Equal("Yamada Taro", inf.Rows(0)("NAME_KANJI"))
            Assert.Equal("19700304", inf.Rows(1)("BIRTHDAY"))
            Assert.Equal("20250115102030", inf.Rows(0)("LAST_ACCESS_DATETIME"))
            Dim kp As DataTable = Karte("SELECT * FROM KARTE_PATIENT ORDER BY PATIENT_ID")
            Assert.Equal(2, kp.Rows.Count)
            ' Room "301" and part "A" are joined with a hyphen.
            Assert.Equal("301-A", kp.Rows(0)("ROOM_NO"))
            Assert.Equal(Environment.MachineName, kp.Rows(1)("UPDATE_PCNAME"))
            ' New patients get their settings and time zones from INF_MASTER.
            Assert.Equal("180", TestDb.Scalar("SELECT NORMAL_MAX1 FROM INF_CONFIG WHERE PATIENT_ID = 'P002'"))
            Assert.Equal("0600", TestDb.Scalar("SELECT ZONE_01 FROM INF_TIMEZONE WHERE PATIENT_ID = 'P001'"))
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub CsvLineRules_PadRejectCutAndJoin()
        ' With padding on and length 8, IDs are left-filled with zeros: "123" becomes "00000123",
        ' "R1" becomes "000000R1", and "A-1" becomes "00000A-1". Since the log reports the padded
        ' form, padding comes before the alphanumeric check.
        Dim frm As Frm_PatientImport = Start(prepare:=Sub() TestDb.Exec("UPDATE INF_MASTER SET ID_ZERO_PADDING_ENTRY = '1', ID_MAX_LENGTH = '8'"))
        Try
            ' 60 characters are cut to 50 in the karte name.
            Dim longName As String = New String("N"c, 60)
            File.WriteAllText(Path.Combine(_csv, "PDATA20250115120000.csv"), String.Join(vbCrLf, {
                "123,,Padded,29990101,9,,,W,301,B,",
                "ABCDEFGHIJKLMNOP,,Too long,,1,,,,,,",
                "A-1,,Not alnum,,1,,,,,,",
                "R1,," & longName & ",19500101,2,,,W," & New String("1"c, 15) & "," & New String("2"c, 15) & ","}) & vbCrLf)
            Tick(frm)

            Dim ids As String() = TestDb.Table("SELECT PATIENT_ID FROM INF_PATIENT ORDER BY PATIENT_ID").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
            ' Ordinal order: after "00000" the sixth characters are '0' against '1', so "000000R1"
            ' sorts first.
            Assert.Equal({"000000R1", "00000123"}, ids)
            Dim padded As DataRow = Karte("SELECT * FROM KARTE_PATIENT WHERE PATIENT_ID = '00000123'").Rows(0)
            Assert.Equal("", padded("BIRTHDAY"))          ' a future birthday is blanked
            Assert.Equal("9", padded("SEIBETU"))          ' an unknown sex is only reported
            Assert.Equal("301-B", padded("ROOM_NO"))
            Dim cut As DataRow = Karte("SELECT * FROM KARTE_PATIENT WHERE PATIENT_ID = '000000R1'").Rows(0)
            Assert.Equal(New String("N"c, 50), cut("PATIENT_NM"))
            Assert.Equal(New String("1"c, 15) & New String("2"c, 15), cut("ROOM_NO"))   ' 30 characters: no hyphen
            Dim log As String = PatientLog()
            ' The 16-character ID is logged unpadded, so the length limit is checked before
            ' padding.
            Assert.Contains("CSV patient ID exceeds 15digits and is not registered.:[ABCDEFGHIJKLMNOP]", log)
            Assert.Contains("CSV patient ID is not one-byte alphanumeric characters and is not registered.:[00000A-1]", log)
            Assert.Contains("CSV date of birth is a future date:[29990101] Patient ID:[00000123]", log)
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub CsvWithARejectedRow_IsFiledAsError_AndABlankIdIsNotPaddedToZeros()
        Dim frm As Frm_PatientImport = Start(prepare:=Sub() TestDb.Exec("UPDATE INF_MASTER SET ID_ZERO_PADDING_ENTRY = '1', ID_MAX_LENGTH = '8'"))
        Try
            File.WriteAllText(Path.Combine(_csv, "PDATA20250115120000.csv"),
                              "123,,Padded,19600102,1,,,,,," & vbCrLf & ",,No Id,19600102,1,,,,,," & vbCrLf)
            Tick(frm)

            ' Only "00000123" is registered; the blank ID is neither padded nor stored.
            Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM INF_PATIENT"))
            Assert.Equal(0L, Karte("SELECT COUNT(*) FROM KARTE_PATIENT WHERE PATIENT_ID = '00000000'").Rows(0)(0))
            ' A row failed its check, so the file goes to the error files, not to the done ones.
            Assert.True(File.Exists(Path.Combine(_csv, "Log", Now.ToString("yyyyMM"), "ErrPDATA20250115120000.csv")))
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub RunNow_OmronLink_MovesPairsToOkAndNg_WithTheirLogs()
        ' "1" turns on link mode, so Load builds the read-folder tree.
        Dim frm As Frm_PatientImport = Start("1")
        Try
            ' Load made the INDEX/DATA/LOG folders with their OK and NG folders under the read folder.
            Assert.True(Directory.Exists(Path.Combine(_link, "Index", "NG")))
            ' Data and Index files pair by base name: K1 is good, K2 has one line with no ID, and
            ' K3 has only an index.
            File.WriteAllText(Path.Combine(_link, "Data", "K1.csv"), "L001,,Link One,19550505,2,20250101,,W3,10,B,2025/01/02 03:04:05" & vbCrLf)
            File.WriteAllText(Path.Combine(_link, "Index", "K1.idx"), "")
            File.WriteAllText(Path.Combine(_link, "Data", "K2.csv"), "L002,,Link Two,19550505,2,,,,,," & vbCrLf & ",,No Id,19550505,1,,,,,," & vbCrLf)
            File.WriteAllText(Path.Combine(_link, "Index", "K2.idx"), "")
            File.WriteAllText(Path.Combine(_link, "Index", "K3.idx"), "")

            ' "Yes" confirms the run and "OK" closes the completion message the worker raises
            ' after the click has returned, so the queue is polled rather than relying on Using
            ' alone.
            Using answers As Timer = Answer("Yes", "OK")
                Find(Of Button)(frm, "Cmd_Execute").PerformClick()
                ' The worker ends with "Import of CSV file is completed." for a run started here.
                Assert.True(PumpUntil(Function() CType(answers.Tag, Queue(Of String)).Count = 0))
            End Using
            ' The worker can still be finishing after its last message box closes.
            Assert.True(PumpUntil(Function() Not CType(Member(frm, "Worker"), System.ComponentModel.BackgroundWorker).IsBusy))

            Assert.True(File.Exists(Path.Combine(_link, "Index", "OK", "K1.idx")))
            Assert.True(File.Exists(Path.Combine(_link, "Data", "OK", "K1.csv")))
            Assert.True(File.Exists(Path.Combine(_link, "Index", "OK", "K3.idx")))   ' an index without its CSV
            Assert.True(File.Exists(Path.Combine(_link, "Index", "NG", "K2.idx")))
            Assert.True(File.Exists(Path.Combine(_link, "Data", "NG", "K2.csv")))
            Dim day As String = Now.ToString("yyyyMMdd")
            ' OK and NG logs are daily files named PDATA_yyyyMMdd_R_OK.log and
            ' PDATA_yyyyMMdd_R_NG.log, each naming the data file.
            Assert.Contains("FILE:K2.csv", File.ReadAllText(Path.Combine(_link, "Log", "NG", "PDATA_" & day & "_R_NG.log")))
            Assert.Contains("FILE:K1.csv", File.ReadAllText(Path.Combine(_link, "Log", "OK", "PDATA_" & day & "_R_OK.log")))
            Assert.Equal("Link One", TestDb.Scalar("SELECT PATIENT_NM FROM INF_PATIENT WHERE PATIENT_ID = 'L001'"))
            Assert.Equal(2L, Karte("SELECT COUNT(*) AS N FROM KARTE_PATIENT").Rows(0)(0))
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub TimerStopSetAndSave_WriteTheSettings_AndRejectAnIntervalOutOfRange()
        Dim frm As Frm_PatientImport = Start()
        Try
            ' Member returns Object; this relies on implicit narrowing to Timer.
            Dim timer1 As Timer = Member(frm, "Timer1")
            Dim interval As TextBox = Find(Of TextBox)(frm, "Txt_TimerInterval")
            ' Load starts Timer1.
            Assert.True(timer1.Enabled)
            ' Stopping the timer unlocks the interval box for editing.
            Find(Of Button)(frm, "Cmd_TimerStop").PerformClick()
            Assert.False(timer1.Enabled)
            Assert.True(interval.Enabled)

            ' "0" is out of range: Save shows one message and leaves Timer at "60".
            interval.Text = "0"
            Using Answer("OK")
                Find(Of Button)(frm, "Cmd_Save").PerformClick()
            End Using
            Assert.Equal("60", Setting("Timer"))

            Dim other As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "other")
            Directory.CreateDirectory(other)
            ' "5" is accepted; Save writes the interval, the path with "\" appended, and the
            ' checkbox as "True".
            interval.Text = "5"
            Find(Of TextBox)(frm, "Txt_Path").Text = other
            Find(Of CheckBox)(frm, "chkNonDataPatientDelete").Checked = True
            Using Answer("OK")
                Find(Of Button)(frm, "Cmd_Save").PerformClick()
            End Using
            Assert.Equal("5", Setting("Timer"))
            Assert.Equal(other & "\", Setting("SavePath"))
            Assert.Equal("True", Setting("NonDataPatientDelete"))

            ' Restarts the timer with the saved seconds times 1000, here 5 × 1000 = 5000 ms.
            Find(Of Button)(frm, "Cmd_TimerSet").PerformClick()
            Assert.True(timer1.Enabled)
            Assert.Equal(5000, timer1.Interval)

            ' The folder picker opens at the current folder and hands it back with a trailing "\".
            Using Answer("OK")
                Find(Of Button)(frm, "Cmd_SelectFolder").PerformClick()
            End Using
            Assert.EndsWith("\", Find(Of TextBox)(frm, "Txt_Path").Text)
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteButtons_ClearTheKartePatientsAndHcpUsers()
        ' Seeded before Load, straight into the karte database.
        Dim frm As Frm_PatientImport = Start(prepare:=Sub()
                                                         TestDb.Exec("INSERT INTO KARTE_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('K1', 'A'), ('K2', 'B')", TestDb.KartePath)
                                                         TestDb.Exec("INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME) VALUES ('U1', 'Nurse')", TestDb.KartePath)
                                                     End Sub)
        Try
            ' "No" leaves the table as it is.
            Using Answer("No")
                Find(Of Button)(frm, "btnDelPatient").PerformClick()
            End Using
            Assert.Equal(2L, Karte("SELECT COUNT(*) FROM KARTE_PATIENT").Rows(0)(0))
            Using Answer("Yes", "OK")
                Find(Of Button)(frm, "btnDelPatient").PerformClick()
            End Using
            Assert.Equal(0L, Karte("SELECT COUNT(*) FROM KARTE_PATIENT").Rows(0)(0))
            Using Answer("Yes", "OK")
                Find(Of Button)(frm, "btnDelUser").PerformClick()
            End Using
            Assert.Equal(0L, Karte("SELECT COUNT(*) FROM INF_MEAS_USER").Rows(0)(0))
            ' The delete stops the timer and starts it again.
            Assert.True(CType(Member(frm, "Timer1"), Timer).Enabled)   ' restarted after the delete
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Import_DeletesDischargedAndStalePatientsWithoutData_AndLogsTheDischarged()
        Dim frm As Frm_PatientImport = Start(prepare:=Sub()
                                                         ' Deleting patients without data is on only for this
                                                         ' test.
                                                         TestDb.SetConfig("PatientImport.config", "csv", "NonDataPatientDelete", "True")
                                                         Directory.CreateDirectory(Path.Combine(DeleteLogFolder, "2000", "01"))
                                                         ' Registered long ago and never measured / measured once.
                                                         TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, NYUGAI_FLG, LAST_ACCESS_DATETIME) VALUES ('OLD1', '2', '20000101000000'), ('OLD2', '2', '20000101000000')")
                                                         TestDb.Exec("INSERT INTO INF_CONFIG (PATIENT_ID) VALUES ('OLD1')")
                                                         TestDb.Exec("INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE) VALUES ('OLD2', '20000101', '0800', 100), ('D002', '20250101', '0800', 120)")
                                                     End Sub)
        Try
            ' The 7th field is the discharge date, 20250110; D002 already has measurements in
            ' DATA_HINKAI.
            File.WriteAllText(Path.Combine(_csv, "PDATA20250115120000.csv"),
                              "D001,,Gone Home,19600102,1,20250101,20250110,W1,1,," & vbCrLf &
                              "D002,,Gone With Data,19600102,1,20250101,20250110,W1,1,," & vbCrLf)
            Tick(frm)

            Dim ids As String() = TestDb.Table("SELECT PATIENT_ID FROM INF_PATIENT ORDER BY PATIENT_ID").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
            ' OLD1 (stale, no data) and D001 (discharged, no data) are deleted; OLD2 and D002 stay
            ' because they have data.
            Assert.Equal({"D002", "OLD2"}, ids)
            Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_CONFIG WHERE PATIENT_ID IN ('OLD1', 'D001')"))
            Assert.Equal(2L, Karte("SELECT COUNT(*) FROM KARTE_PATIENT").Rows(0)(0))   ' the karte keeps them
            ' One file a month; folders more than a year old are removed.
            Dim lines As String = File.ReadAllText(Path.Combine(DeleteLogFolder, Now.ToString("yyyy"), Now.ToString("MM"), Now.ToString("yyyyMM") & ".log"))
            Assert.False(Directory.Exists(Path.Combine(DeleteLogFolder, "2000")))
            ' Each line ends "] ID,discharge date".
            Assert.Contains("] D001,20250110", lines)
            Assert.Contains("] D002,20250110", lines)   ' logged as discharged, kept for its data
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Compaction_ByButtonAndAtTheSetTime_KeepsTheKarteData()
        ' A karte row, to show compaction keeps the data.
        Dim frm As Frm_PatientImport = Start(prepare:=Sub() TestDb.Exec("INSERT INTO KARTE_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('K1', 'A')", TestDb.KartePath))
        Try
            Dim folder As String = Path.GetDirectoryName(TestDb.KartePath)
            ' Compaction leaves this backup and no working CompactedPI.mdb.
            Dim backup As String = Path.Combine(folder, "CompactedPIBackup.mdb")
            Using Answer("Yes", "OK")
                Find(Of Button)(frm, "btnOptimization").PerformClick()
            End Using
            Assert.True(File.Exists(backup))
            Assert.False(File.Exists(Path.Combine(folder, "CompactedPI.mdb")))
            Assert.Equal("A", Karte("SELECT PATIENT_NM FROM KARTE_PATIENT").Rows(0)(0))

            ' The minute timer compacts when the set time comes and Optimization is ON.
            File.Delete(backup)
            ' Start set Optimization to OFF, so this tick does nothing.
            CallPrivate(frm, "TimerOptimization_Tick", frm, EventArgs.Empty)
            Assert.False(File.Exists(backup))
            ' The tick reads these fields, which Load filled from the settings, so they are set
            ' directly; the time is the current minute in HHmm form.
            frm.GetType.GetField("mstrOptimization", BF).SetValue(frm, "ON")
            frm.GetType.GetField("mstrOptimizationTime", BF).SetValue(frm, Now.ToString("HHmm"))
            CallPrivate(frm, "TimerOptimization_Tick", frm, EventArgs.Empty)
            Assert.True(File.Exists(backup))
            Assert.Equal(1L, Karte("SELECT COUNT(*) FROM KARTE_PATIENT").Rows(0)(0))
        Finally
            Finish(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ServerDbStatus_StopsTheImportUntilOn_AndReloadShowsTheDbAndLinkInfo()
        ' A unique file per run; GUID format "N" is 32 hex digits with no hyphens.
        Dim status As String = Path.Combine(Path.GetTempPath(), "EnterpriseTests", Guid.NewGuid().ToString("N") & "-status.db")
        Dim frm As Frm_PatientImport = Start(prepare:=Sub()
                                                         Directory.CreateDirectory(Path.GetDirectoryName(status))
                                                         ' DB_STATUS '0' is off; the test later sets '1' to
                                                         ' let the import run.
                                                         TestDb.Exec("CREATE TABLE INF_DB_STATUS (DB_STATUS TEXT(1)); INSERT INTO INF_DB_STATUS VALUES ('0')", status)
                                                         TestDb.SetConfig("SVDBCheck.config", "env", "DbchkPath_1", status)
                                                         TestDb.SetConfig("SVDBCheck.config", "env", "SVDbCheckFlg", "ON")
                                                     End Sub)
        Try
            ' These labels are filled at Load from the karte link row and INF_MASTER.
            Assert.Equal("Access", Find(Of Label)(frm, "lblDbType").Text)
            Assert.Equal("Access", Find(Of Label)(frm, "lblKnjDbType").Text)
            Assert.Equal("OFF", Find(Of Label)(frm, "lblLinkMode").Text)

            Dim csv As String = Path.Combine(_csv, "PDATA20250115120000.csv")
            File.WriteAllText(csv, "S001,,Status,19600102,1,,,,,," & vbCrLf)
            ' The status database named by DbchkPath_1 says the server is off: nothing is read or moved.
            Tick(frm)
            Assert.True(File.Exists(csv))
            Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_PATIENT"))
            TestDb.Exec("UPDATE INF_DB_STATUS SET DB_STATUS = '1'", status)
            Tick(frm)
            Assert.False(File.Exists(csv))
            Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM INF_PATIENT"))

            TestDb.Exec("UPDATE INF_MASTER SET OMRON_SC_SYSTEM = '1'")
            ' Reload reads INF_MASTER again, so the changed link flag shows without a restart.
            Find(Of Button)(frm, "btnReloadDBInfo").PerformClick()
            Assert.Equal("ON", Find(Of Label)(frm, "lblLinkMode").Text)
        Finally
            Finish(frm)
            ' SVDBCheck.config is shared by every test, including those that never call Start.
            TestDb.SetConfig("SVDBCheck.config", "env", "SVDbCheckFlg", "OFF")
        End Try
    End Sub

    ''' <summary>
    ''' readlink returns the link's byte count, or -1 on error, and writes no terminating zero.
    ''' </summary>
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function readlink(ByVal path As String, ByVal buf As Byte(), ByVal size As IntPtr) As IntPtr
    End Function

    ''' <summary>How many of this process's open files are the given file (Linux /proc/self/fd).</summary>
    Private Shared Function OpenHandles(ByVal file As String) As Integer
        ' The buffer is reused for each descriptor; only the first n bytes are decoded. The match
        ' is exact, so the path must be in the absolute form the system reports.
        Dim buf(4095) As Byte
        Return Directory.GetFileSystemEntries("/proc/self/fd").Count(Function(fd)
                                                                        Dim n As Integer = readlink(fd, buf, New IntPtr(buf.Length)).ToInt32
                                                                        Return n > 0 AndAlso System.Text.Encoding.UTF8.GetString(buf, 0, n) = file
                                                                    End Function)
    End Function

    ' The status check opens the status database named by DbchkPath_1 and closes it again, whether it reads
    ' the status or fails to (no INF_DB_STATUS table).
    <Fact>
    Public Sub DbStatusCheck_ClosesTheStatusDatabase()
        ' No form here: DBCheck is used on its own against the fresh database folder.
        TestDb.Create()
        Dim status As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "status.db")
        Dim empty As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "empty.db")
        TestDb.Exec("CREATE TABLE INF_DB_STATUS (DB_STATUS TEXT(1)); INSERT INTO INF_DB_STATUS VALUES ('1')", status)
        TestDb.Exec("CREATE TABLE OTHER (A TEXT(1))", empty)
        Try
            ' The handle counts are taken before Dispose, so any closing must come from
            ' IsDBStatusOn itself.
            Using check As New DBCheck
                TestDb.SetConfig("SVDBCheck.config", "env", "DbchkPath_1", status)
                Assert.True(check.IsDBStatusOn())
                Assert.Equal(0, OpenHandles(status))
                TestDb.SetConfig("SVDBCheck.config", "env", "DbchkPath_1", empty)
                Assert.False(check.IsDBStatusOn())
                Assert.Equal(0, OpenHandles(empty))
            End Using
        Finally
            ' Puts DbchkPath_1 back to the value that other tests start from.
            TestDb.SetConfig("SVDBCheck.config", "env", "DbchkPath_1", "SMBG.db")
        End Try
    End Sub

    <Fact>
    Public Sub DebugLogSwitch_TrayStart_AndEnd()
        Dim frm As Frm_PatientImport = Start()
        ' Deleted first so the check sees only this run's output.
        Dim temp As String = Path.Combine(LogFolder, "Temp.log")
        If File.Exists(temp) Then File.Delete(temp)
        Try
            Dim chk As CheckBox = Find(Of CheckBox)(frm, "chkTempCheckOutput")
            chk.Checked = True
            ' Setting Checked does not raise Click, so the handler is called by hand with the box
            ' as sender.
            CallPrivate(frm, "chkTempCheckOutput_Click", chk, EventArgs.Empty)
            Assert.Equal("ON", Setting("TempCheckOutput"))
            Tick(frm)
            ' With debug output ON, a pass writes "Start timer." to Temp.log.
            Assert.True(PumpUntil(Function() File.Exists(temp) AndAlso File.ReadAllText(temp).Contains("Start timer.")))

            ' Load takes the form off the taskbar (the tray icon brings it back; Mono keeps ShowInTaskbar False
            ' once the window is remade, so the restore is not observable here).
            Assert.False(frm.ShowInTaskbar)

            ' End asks for confirmation; after "Yes" the form is disposed, and Finish then returns
            ' early.
            Using Answer("Yes")
                CType(Member(frm, "EndToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            End Using
            Assert.True(PumpUntil(Function() frm.IsDisposed))
        Finally
            Finish(frm)
            ' Restores the default so later tests start with debug output off.
            TestDb.SetConfig("PatientImport.config", "csv", "TempCheckOutput", "OFF")
        End Try
    End Sub

End Class
