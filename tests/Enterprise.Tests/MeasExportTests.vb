Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports MeasExport

''' <summary>
''' 005_MeasExport on a test database. The automatic mode runs bin/MeasExport.exe as 011 starts it
''' (serial start end [flag orderNo]); the window modes run mainForm's default instance (the one the
''' DAOs and SQL reach as mainForm.DB) in-process under Xvfb, with the mode New reads from the command
''' line set in its place (xunit's own arguments stand there), and every message box answered OK.
''' </summary>
Public Class MeasExportTests
    Implements IDisposable

    ''' <summary>
    ''' The seed rows key the terminal's save path and its order readings on this name, and the
    ''' tests expect the program, running on the same machine, to find them under it.
    ''' </summary>
    Private Shared ReadOnly Machine As String = Environment.MachineName
    ''' <summary>
    ''' A fresh GUID folder for each instance keeps one test's files apart from another's. xUnit
    ''' builds a new instance of the class for every test.
    ''' </summary>
    Private ReadOnly _work As String = Path.Combine(Path.GetTempPath(), "MeasExportTests", Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Kept with a trailing separator, because it is stored as the save path and the tests build
    ''' names by plain concatenation, such as the LOG, ERR and RESULT folders and the GDATA names.
    ''' </summary>
    Private ReadOnly _out As String
    ''' <summary>
    ''' Created with the instance, so its timer is already ticking before any form of the test is
    ''' shown.
    ''' </summary>
    Private ReadOnly _answerer As New Answerer

    ''' <summary>
    ''' Runs before every test. The database is created before the inserts, so each test starts from
    ''' these rows alone.
    ''' </summary>
    Public Sub New()
        TestDb.Create()
        _out = Path.Combine(_work, "out") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(_out)
        ' Both values are concatenated into the SQL text. The save path keeps its trailing
        ' separator, so the program's files land directly in _out.
        TestDb.Exec("INSERT INTO INF_KARTE_OPTION (TERM_ID, CSV_SAVE_PATH2) VALUES ('" & Machine & "', '" & _out & "')")
        ' Eight zone starts for P001. Zone 8 starts after midnight, so zone 7 covers 2100 to 0100
        ' across the day boundary; the theory test below traces this.
        TestDb.Exec("INSERT INTO INF_TIMEZONE (PATIENT_ID, ZONE_01, ZONE_02, ZONE_03, ZONE_04, ZONE_05, ZONE_06, ZONE_07, ZONE_08)" &
                    " VALUES ('P001', '0700', '0900', '1100', '1300', '1700', '1900', '2100', '0100')")
        ' Readings of meter SN1 (two unsent on 03/01, one unsent on 03/02, one sent) and of meter SN2.
        TestDb.Exec("INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, SEQ, GLUCOSE, MEAL, MARK, SERIAL_NO, MEAS_TZ, HL_FLG, MEAS_USERID, HOSTSEND_FLG) VALUES" &
                    " ('P001', '20240301', '0730', '0', 120, '', '', 'SN1', '1', '', 'U01', '0')," &
                    " ('P001', '20240301', '1230', '0', 600, '', '', 'SN1', '3', 'H', '---------------', '0')," &
                    " ('P001', '20240302', '0800', '0', 99, '', '', 'SN1', '1', '', 'U01', '0')," &
                    " ('P001', '20240301', '1900', '0', 150, '', '', 'SN1', '6', '', 'U01', '1')," &
                    " ('P001', '20240301', '1800', '0', 140, '', '', 'SN2', '5', '', 'U01', '0')")
    End Sub

    ''' <summary>
    ''' Stops the answerer before any form goes away, so no tick touches a disposed box.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _answerer.Dispose()
        ' Goes through Current rather than the mainForm property, so that tidying up never creates
        ' a new default instance just to disconnect it.
        If Current IsNot Nothing AndAlso Current.DB IsNot Nothing Then Current.DB.Disconnect()
        ' Clearing My.Forms.mainForm makes the next test's Shown get a fresh default instance
        ' instead of this test's, which may be closed or disposed.
        Forms.GetType().GetProperty("mainForm").SetValue(Forms, Nothing)
    End Sub

#Region "Helpers"

    Private Shared ReadOnly Property Forms As Object
        Get
            ' My.MyProject and its Forms property are not public in the program's assembly, so
            ' they are reached by reflection on each access.
            Dim myProject As Type = GetType(mainForm).Assembly.GetType("MeasExport.My.MyProject")
            Return myProject.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        End Get
    End Property

    ''' <summary>The default instance as it stands (closed or not), without making a new one.</summary>
    Private Shared ReadOnly Property Current As mainForm
        Get
            ' The backing field is read directly because the mainForm property getter would build
            ' a new form when the field is Nothing or disposed. This lets the Setting test see
            ' that the form it showed is disposed.
            Return CType(Forms.GetType().GetField("m_mainForm", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Forms), mainForm)
        End Get
    End Property

    ''' <summary>My.Forms.mainForm in the given mode (and patient), shown: its Load runs.</summary>
    Private Shared Function Shown(ByVal mode As mainForm.Mode, Optional ByVal patientId As String = "") As mainForm
        ' Reading the property creates the default instance if needed. It is the same object the
        ' program reaches as mainForm.DB.
        Dim frm As mainForm = CType(Forms.GetType().GetProperty("mainForm").GetValue(Forms), mainForm)
        ' Set before Show because Show runs Load, and Load branches on the mode.
        frm.FormMode = mode
        ' Patientid is private, so it is written by reflection. The empty default stands for modes
        ' started without a patient.
        GetType(mainForm).GetField("Patientid", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, patientId)
        frm.Show()
        Return frm
    End Function

    Private Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
        ' Searches child controls at every depth. Single throws when the name matches no control
        ' or several, so a renamed control fails loudly.
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Import through the Import page, the file picked as the file dialog hands it back.</summary>
    Private Sub Import(ByVal patientId As String, ByVal file As String)
        Dim frm As mainForm = Shown(mainForm.Mode.Import, patientId)
        Find(Of TextBox)(frm, "Txt_Path").Text = file
        ' PerformClick raises Click only on a button that is enabled, so it is switched on here
        ' before the click.
        Find(Of Button)(frm, "BtnReadFile").Enabled = True
        Find(Of Button)(frm, "BtnReadFile").PerformClick()
    End Sub

    Private Function WriteCsv(ByVal ParamArray lines() As String) As String
        Dim file As String = Path.Combine(_work, "import.csv")
        ' Every line, the last included, ends in CRLF. The same name is used on each call, so a
        ' second call in one test overwrites the first file.
        IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf)
        Return file
    End Function

    ''' <summary>bin/MeasExport.exe with these arguments, as 011 starts it; waits for its end.</summary>
    Private Shared Sub RunExe(ByVal args As String)
        ' Runs the exe under mono with its quoted path. The rest of the arguments follow as one
        ' string, split on spaces.
        Dim psi As New ProcessStartInfo("mono", """" & AppDomain.CurrentDomain.BaseDirectory & "MeasExport.exe"" " & args)
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        ' The test bin folder is the working directory. PoctUnsend and MeasExportLog are looked
        ' for under it.
        psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        Using p As Process = Process.Start(psi)
            ' Standard error is drained before waiting. A child that fills the pipe would
            ' otherwise block while the test waits on it.
            Dim err As String = p.StandardError.ReadToEnd()
            Assert.True(p.WaitForExit(60000), "MeasExport.exe did not end")
            ' A non-zero exit fails the test with whatever the program wrote to standard error.
            Assert.True(p.ExitCode = 0, err)
        End Using
    End Sub

    Private Shared Function Flags(ByVal sql As String) As String
        ' Joins the first column of each row with commas. For example, five flag rows give
        ' "1,1,1,0,0", and no rows give an empty string.
        Return String.Join(",", TestDb.Table(sql).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Function

    ''' <summary>Answers each message box OK and keeps its text; hands any other dialog to OnDialog.</summary>
    Private NotInheritable Class Answerer
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Public OnDialog As Action(Of Form)
        Private ReadOnly _answered As New HashSet(Of Form)
        ''' <summary>
        ''' A WinForms timer ticks on the UI thread. A modal message box runs its own message loop,
        ''' so ticks keep coming while the box waits.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 50}

        Public Sub New()
            AddHandler _timer.Tick, AddressOf Answer
            _timer.Start()
        End Sub

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' The set's Add returns False for a box already answered, so a box that is still
                ' closing is neither counted twice nor answered again. msgbox_text is Mono's
                ' private field, and ?. gives Nothing if it is absent.
                If box.GetType().Name = "MessageBoxForm" AndAlso _answered.Add(box) Then
                    Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(box)))
                    ' Setting DialogResult on a modal form closes it and returns that result to
                    ' the caller.
                    box.DialogResult = DialogResult.OK
                ElseIf TypeOf box Is SettingForm AndAlso OnDialog IsNot Nothing AndAlso _answered.Add(box) Then
                    ' Only SettingForm goes to the test's handler, and only once per instance.
                    OnDialog(box)
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

#End Region

    <Fact>
    Public Sub Auto_UnsentReadingsAndOrderReadingsToGdataFiles_MarkedSent()
        ' Order O9 is for patient P009, and it has one unsent SN1 reading for this terminal. The
        ' flag and order number passed below bring it into the run.
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID) VALUES ('O9', '20240301', 'P009')")
        TestDb.Exec("INSERT INTO DATA_ORDER_UNREGIST (TERM_ID, PRODUCT_CD, SERIAL_NO, ORDER_NO, MEAS_USERID, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, HL_FLG, MARK, MEAS_TZ, HOST_SEND_FLG)" &
                    " VALUES ('" & Machine & "', 'PG', 'SN1', 'O9', 'U02', '20240301', '1000', '5', 88, 'L', '', '2', '0')")

        ' The "-" user of the second seeded reading is expected to come out as this initial user.
        TestDb.Exec("UPDATE INF_POCT_MASTER SET INIT_USER_ID = 'INIT01'")
        ' The arguments are serial, period start, period end (yyyyMMddHHmm), flag and order
        ' number.
        RunExe("SN1 202403010000 202403012359 1 O9")

        ' Names carry their creation second, so sorting by name orders the files by time: the
        ' reading file first, then the order file.
        Dim files As String() = Directory.GetFiles(_out).OrderBy(Function(f) f).ToArray()
        ' SN1 has two unsent readings inside 03/01. The 03/02 one is past the end, the 19:00 one
        ' is already sent, and SN2 is another meter. Those two make one file, and the order
        ' reading makes the second.
        Assert.Equal(2, files.Length)
        Assert.All(files, Sub(f) Assert.Matches("GDATA_\d{14}\.csv$", f))
        ' UTF-8 without BOM; the "-" user is the master's initial user; HL: H=2, L=1.
        Assert.Equal(Encoding.ASCII.GetBytes("""2024/03/01"""), IO.File.ReadAllBytes(files(0)).Take(12).ToArray())
        ' The seventh column is HL_FLG coded as empty→0 and H→2 (L→1 in the order file). The
        ' eighth is MEAS_TZ, and the tenth is the user.
        Assert.Equal({"""2024/03/01"",""07:30"",""120"","""",""SN1"",""PG-7320"",""0"",""1"",""P001"",""U01"",""""",
                      """2024/03/01"",""12:30"",""600"","""",""SN1"",""PG-7320"",""2"",""3"",""P001"",""INIT01"","""""},
                     IO.File.ReadAllLines(files(0)))
        Assert.Equal({"""2024/03/01"",""10:00"",""88"","""",""SN1"",""PG-7320"",""1"",""2"",""P009"",""U02"","""""},
                     IO.File.ReadAllLines(files(1)))
        For Each f As String In files
            Assert.True(IO.File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MeasExportLog", Path.GetFileName(f))))
        Next
        ' Sorted by serial, day and time, the rows are SN1 0730, 1230, 1900, 0802 on 03/02, then
        ' SN2. The two exported rows join the already-sent one as 1, and the rest stay 0.
        Assert.Equal("1,1,1,0,0", Flags("SELECT HOSTSEND_FLG FROM DATA_HINKAI ORDER BY SERIAL_NO, MEAS_DAY, MEAS_TIME"))
        Assert.Equal("1", Flags("SELECT HOST_SEND_FLG FROM DATA_ORDER_UNREGIST"))
    End Sub

    <Fact>
    Public Sub Auto_SaveFolderUnusable_FileGoesToPoctUnsendAndRowsStayUnsent()
        Dim blocker As String = Path.Combine(_work, "afile")
        IO.File.WriteAllText(blocker, "")
        ' A regular file stands where the folder path passes through, so "afile/sub/" can never be
        ' created as the save folder.
        TestDb.Exec("UPDATE INF_KARTE_OPTION SET CSV_SAVE_PATH2 = '" & Path.Combine(blocker, "sub") & "/'")
        Dim unsend As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PoctUnsend")
        ' File names carry the second they were made in: an earlier run's file, here or in the log copy, may share the name.
        For Each folder As String In {unsend, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MeasExportLog")}
            ' GDATA files left by earlier runs are removed, so that Single below finds only this
            ' run's file.
            If Directory.Exists(folder) Then Array.ForEach(Directory.GetFiles(folder, "GDATA_*"), AddressOf IO.File.Delete)
        Next

        RunExe("SN1 202403010000 202403012359")

        Dim written As String = Directory.GetFiles(unsend, "GDATA_*").Single()
        ' The same two SN1 readings as in the automatic export, now written to PoctUnsend.
        Assert.Equal(2, IO.File.ReadAllLines(written).Length)
        Assert.Contains("Unable to output:" & Path.GetFileNameWithoutExtension(written), IO.File.ReadAllText(Path.Combine(unsend, "PoctUnsend.log")))
        ' Only the row sent before the run is 1. The two readings written to PoctUnsend stay
        ' unsent.
        Assert.Equal("0,0,1,0,0", Flags("SELECT HOSTSEND_FLG FROM DATA_HINKAI ORDER BY SERIAL_NO, MEAS_DAY, MEAS_TIME"))
        IO.File.Delete(written)
    End Sub

    <Fact>
    Public Sub Auto_CsvNameTakenInSaveFolder_FileGoesToPoctUnsendAndRowsStayUnsent()
        ' Every name of the next 200 seconds is taken, so the one the run picks already exists as a .csv.
        Dim now As DateTime = DateTime.Now
        For i As Integer = 0 To 199
            ' Empty CSVs are named for every second from now onwards. A run that starts within 200
            ' seconds finds its name already taken.
            IO.File.WriteAllText(_out & "GDATA_" & now.AddSeconds(i).ToString("yyyyMMddHHmmss") & ".csv", "")
        Next
        Dim unsend As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PoctUnsend")
        For Each folder As String In {unsend, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MeasExportLog")}
            If Directory.Exists(folder) Then Array.ForEach(Directory.GetFiles(folder, "GDATA_*"), AddressOf IO.File.Delete)
        Next

        RunExe("SN1 202403010000 202403012359")

        ' Every CSV is still empty, so none of the taken names was overwritten.
        Assert.All(Directory.GetFiles(_out, "*.csv"), Sub(f) Assert.Equal(0L, New FileInfo(f).Length))
        Dim written As String = Directory.GetFiles(unsend, "GDATA_*").Single()
        Assert.Equal(2, IO.File.ReadAllLines(written).Length)
        Assert.Equal("0,0,1,0,0", Flags("SELECT HOSTSEND_FLG FROM DATA_HINKAI ORDER BY SERIAL_NO, MEAS_DAY, MEAS_TIME"))
        IO.File.Delete(written)
    End Sub

    <Fact>
    Public Sub Import_RegistersRows_BadDateToErrLog_FileDeleted()
        ' The fields are date, time, glucose, MARK and MEAL. Month 13 makes the second line
        ' invalid.
        Dim csv As String = WriteCsv("2024/04/01,08:30,130,,", "2024/13/45,09:00,140,,", "2024/04/02,00:30,170,M,1")

        Import("P001", csv)

        Assert.Equal({"Unregistered data exists. Check log information. "}, _answerer.Texts)
        Assert.False(IO.File.Exists(csv))
        Dim rows As DataTable = TestDb.Table("SELECT MEAS_DAY, MEAS_TIME, GLUCOSE, MARK, MEAL, SAVE_DAY, SAVE_TZ, INPUT_FLG FROM DATA_HINKAI WHERE INPUT_FLG = '2' ORDER BY MEAS_DAY")
        ' For example, 08:30 on 04/01 falls in zone 1 (0700–0900) on the same day. 00:30 on 04/02
        ' falls in zone 7 and is before the day's first zone, so SAVE_DAY is 04/01. INPUT_FLG 2
        ' marks imported rows.
        Assert.Equal({"20240401|0830|130|||20240401|1|2", "20240402|0030|170|M|1|20240401|7|2"},
                     rows.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
        ' Accepted lines go verbatim to a file under LOG, rejected lines to ERR, and a summary to
        ' RESULT.
        Assert.Equal({"2024/04/01,08:30,130,,", "2024/04/02,00:30,170,M,1"}, IO.File.ReadAllLines(Directory.GetFiles(_out & "LOG").Single()))
        Dim errLog As String = Directory.GetFiles(_out & "ERR").Single()
        Assert.Equal({"2024/13/45,09:00,140,,"}, IO.File.ReadAllLines(errLog))
        Assert.StartsWith("[NG] 1 data is not registered. [Error data file:", IO.File.ReadAllText(Directory.GetFiles(_out & "RESULT").Single()))
    End Sub

    <Fact>
    Public Sub Import_BlankLineBetweenRows_LaterRowsStillRegistered()
        Import("P001", WriteCsv("2024/04/01,08:30,130,,", "", "2024/04/02,00:30,170,M,1"))

        Assert.Equal("2", Flags("SELECT COUNT(*) FROM DATA_HINKAI WHERE INPUT_FLG = '2'"))
        ' The blank line is neither registered nor logged, and it does not stop the line after it.
        Assert.Equal({"2024/04/01,08:30,130,,", "2024/04/02,00:30,170,M,1"}, IO.File.ReadAllLines(Directory.GetFiles(_out & "LOG").Single()))
    End Sub

    <Fact>
    Public Sub Import_RowChecks_ShortBadTimeBadGlucoseAndDuplicateRowsRejected()
        ' The four lines are rejected in turn for having only four fields, an unpadded hour, a
        ' non-numeric glucose, and a day and time already held by P001's first seeded reading.
        Dim bad As String() = {"2024/04/01,08:30,130,", "2024/04/01,9:30,130,,", "2024/04/01,10:30,abc,,", "2024/03/01,07:30,120,,"}
        Import("P001", WriteCsv(bad.Concat({"2024/04/01,11:30,140,,"}).ToArray()))

        Assert.Equal(bad, IO.File.ReadAllLines(Directory.GetFiles(_out & "ERR").Single()))
        Assert.Equal("1", Flags("SELECT COUNT(*) FROM DATA_HINKAI WHERE INPUT_FLG = '2'"))
        ' The duplicate did not add a second row at 03/01 07:30.
        Assert.Equal("1", Flags("SELECT COUNT(*) FROM DATA_HINKAI WHERE MEAS_DAY = '20240301' AND MEAS_TIME = '0730'"))
    End Sub

    <Fact>
    Public Sub Import_PatientWithoutTimeZones_RefusedFileKept()
        Dim csv As String = WriteCsv("2024/04/01,08:30,130,,")

        ' P002 has no INF_TIMEZONE row, so the import is refused before anything is read.
        Import("P002", csv)

        Assert.Equal({" Patient ID:P002 time zone is not registered."}, _answerer.Texts)
        Assert.True(IO.File.Exists(csv))
        Assert.Equal("0", Flags("SELECT COUNT(*) FROM DATA_HINKAI WHERE INPUT_FLG = '2'"))
    End Sub

    <Theory>
    <InlineData("0700", "1", False)>
    <InlineData("1259", "3", False)>
    <InlineData("2330", "7", False)>
    <InlineData("0030", "7", True)>
    <InlineData("0100", "8", True)>
    <InlineData("0659", "8", True)>
    Public Sub TimezoneRule_ZoneRunsFromItsStartToTheNext_BeforeBreakfastStartsTheDay(ByVal time As String, ByVal zone As String, ByVal dayBefore As Boolean)
        ' With zone starts of 0700, 0900, 1100, 1300, 1700, 1900, 2100 and 0100, a time belongs to
        ' the last start at or before it. 1259 is in zone 3 (1100–1300). 0030 and 2330 are both in
        ' zone 7. Times from 0000 to 0659 count to the day before, and 0659 is the last minute of
        ' zone 8.
        Dim mng As New TimezoneMng(TestDb.Table("SELECT * FROM INF_TIMEZONE WHERE PATIENT_ID = 'P001'"))
        Assert.Equal(zone, mng.GetTimeZoneIdx(time))
        Assert.Equal(dayBefore, mng.IsDateOver(time))
    End Sub

    <Fact>
    Public Sub Export_PeriodOfPatientToIdFile_ZeroFilledName()
        ' With a maximum ID length of 8 and zero padding on, P001 becomes 0000P001 in the file
        ' name.
        TestDb.Exec("UPDATE INF_MASTER SET ID_MAX_LENGTH = '8', ID_ZERO_PADDING_FILENAME = '1'")
        Dim frm As mainForm = Shown(mainForm.Mode.Export, "P001")
        Find(Of RadioButton)(frm, "rdoTerm").PerformClick()
        Find(Of DateTimePicker)(frm, "dtStDate").Value = #3/1/2024#
        ' The period runs to 23:00 on 03/01, which takes in the 19:00 reading and leaves out
        ' 03/02.
        Find(Of DateTimePicker)(frm, "dtEdDate").Value = #3/1/2024 11:00:00 PM#

        Find(Of Button)(frm, "btnOutPut").PerformClick()

        Assert.Equal({"CSV file is created."}, _answerer.Texts)
        Dim file As String = Directory.GetFiles(_out).Single()
        Assert.Matches("0000P001_\d{14}\.csv$", file)
        ' All four 03/01 readings appear in time order, whichever the meter and whether or not
        ' sent, with the serial as the last field.
        Assert.Equal({"2024/03/01,07:30,120,,,SN1", "2024/03/01,12:30,600,,,SN1", "2024/03/01,18:00,140,,,SN2", "2024/03/01,19:00,150,,,SN1"},
                     IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub Setting_OnlyExportOptions_SavedAndProgramEnds()
        Dim pages As String() = Nothing
        ' Records the tab texts, turns on zero padding and saves, all while the settings dialog is
        ' open during Load.
        _answerer.OnDialog = Sub(dlg)
                                 pages = Find(Of TabControl)(dlg, "TabControl1").TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
                                 Find(Of CheckBox)(dlg, "ChkIdZeroPadding").Checked = True
                                 Find(Of Button)(dlg, "BtnSave").PerformClick()
                             End Sub
        Dim frm As mainForm = Nothing
        Try
            frm = Shown(mainForm.Mode.Setting)
        Catch ex As ObjectDisposedException
            ' Mono still shows the main form that its Load closed; the program ends quietly there (My.MyApplication).
        End Try

        ' Setting mode shows only the export options tab.
        Assert.Equal({"Export options"}, pages)
        Assert.Equal("1", Flags("SELECT ID_ZERO_PADDING_FILENAME FROM INF_MASTER"))
        ' Current reads the field directly, so the disposed instance is seen rather than replaced.
        Assert.True(Current.IsDisposed)
    End Sub

    <Fact>
    Public Sub Manual_WarnLogSwitchSaved_SettingButtonSavesTheFolder()
        ' My.MySettings is not public, so it is fetched by reflection and used late-bound below.
        Dim settings As Object = GetType(mainForm).Assembly.GetType("MeasExport.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim folder As String = Path.Combine(_work, "other")
        _answerer.OnDialog = Sub(dlg)
                                 Find(Of TextBox)(dlg, "TxtSavePath").Text = folder
                                 Find(Of Button)(dlg, "BtnSave").PerformClick()
                             End Sub
        Dim frm As mainForm = Shown(mainForm.Mode.Manual)
        ' Manual mode shows two tabs.
        Assert.Equal(2, Find(Of TabControl)(frm, "TabControl1").TabPages.Count)

        Find(Of CheckBox)(frm, "chkWarnLog").Checked = True
        ' Reload re-reads the stored values. The assertion therefore shows that the check box
        ' change was saved, and not only changed in memory.
        settings.Reload()
        Assert.Equal("1", settings("WARN_LOG"))
        Find(Of CheckBox)(frm, "chkWarnLog").Checked = False
        settings.Reload()
        Assert.Equal("0", settings("WARN_LOG"))

        ' Opens the settings dialog, which the handler above fills and saves.
        Find(Of Button)(frm, "BtnSetting2").PerformClick()
        ' The folder is stored with a backslash added to its end.
        Assert.Equal(folder & "\", Flags("SELECT CSV_SAVE_PATH2 FROM INF_KARTE_OPTION"))
        frm.Close()
    End Sub

End Class
