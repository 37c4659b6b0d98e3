Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' 015_QC: the QC results screen and the jobs it starts, driven through the program's own forms on rows
''' put in DATA_QC. Dialogs (confirmations, the print order, the detail screen) are answered the way a
''' user would; PrintMng (WPF) is not in bin/, so its staged DATA_QC_RPT_00x rows are the checked result.
''' </summary>
Public Class QCTests
    Implements IDisposable

    Private ReadOnly _culture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    Private ReadOnly _folder As String = Environment.CurrentDirectory
    Private ReadOnly _answerer As New Timer With {.Interval = 100}
    Private ReadOnly _answered As New HashSet(Of Form)
    Private _answer As Action(Of Form)

    Private Shared Function Day(ByVal daysAgo As Integer) As String
        Return Now.AddDays(-daysAgo).ToString("yyyyMMdd")
    End Function

    Public Sub New()
        TestDb.Create()
        ' QC reads SMBG.config from the folder it is started in (bin/); the screen copies the current
        ' culture, which Mono leaves invariant (read-only) without a LANG.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        TestDb.Exec("UPDATE INF_MASTER SET UNIT_FLG = '1';" &
                    "UPDATE INF_POCT_MASTER SET BYOTO_USE_KBN = '1';" &
                    "INSERT INTO INF_POCT_BYOTO (BYOTO_ID, BYOTO_NAME) VALUES ('1', 'Ward A'), ('2', 'Ward B');" &
                    "INSERT INTO INF_POCT_METER_LOCATION (SERIAL_NO, BYOTO_ID, MACHINE_NAME) VALUES ('S1001', '1', 'Meter-1'), ('S1002', '2', 'Meter-2'), ('S1003', '9', 'Meter-3');" &
                    "INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME) VALUES ('U01', 'Nurse One');")
        ' serial, day, time, value, QC pass (0 good, 1 NG), reagent type (1 L, 2 N, 3 H), delete mark
        AddQC("S1001", Day(2), "0910", 45, 0, 1)
        AddQC("S1001", Day(2), "0915", 120, 0, 2)
        AddQC("S1001", Day(2), "0920", 330, 0, 3)
        AddQC("S1001", Day(9), "1010", 51, 0, 1)
        AddQC("S1001", Day(9), "1015", 160, 1, 2)
        AddQC("S1002", Day(1), "1400", 48, 0, 1)
        AddQC("S1002", Day(5), "1405", 90, 0, 2)
        AddQC("S1002", Day(4), "1200", 100, 0, 2, 9)
        AddQC("S1003", Day(3), "0800", 20, 1, 1)
        AddQC("S1003", Day(70), "0800", 44, 0, 1)
        AddHandler _answerer.Tick, AddressOf AnswerDialogs
        _answerer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _answerer.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        MyForms.GetType().GetProperty("FrmQCMain", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(MyForms, Nothing)
        Threading.Thread.CurrentThread.CurrentCulture = _culture
        Environment.CurrentDirectory = _folder
    End Sub

    Private Shared Sub AddQC(serial As String, measDay As String, measTime As String, value As Integer, pass As Integer, reagent As Integer, Optional delMark As Integer = 0)
        TestDb.Exec("INSERT INTO DATA_QC (SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_VALUE, QC_PASS, CONT_MARK, DEL_MARK, TEMP_ERR_MARK, HL_FLG, SENSOR_LOTNO, REAGENT_LOTNO, MEAS_USERID, QC_MEAS_SEQ, REAGENT_TYPE, UPPER_LIMIT, LOWER_LIMIT, REGENT_EXPRY_DATE, SENSOR_EXPRY_DATE)" &
                    " VALUES ('" & serial & "', '" & measDay & "', '" & measTime & "', " & value & ", '" & pass & "', '1', '" & delMark & "', '0', '0', 'SL', 'RL', 'U01', '1', '" & reagent & "', '150', '90', '20271231', '20271130')")
    End Sub

#Region "helpers"

    ''' <summary>QC's My.Forms, which holds the default instances the forms reach each other through.</summary>
    Private Shared ReadOnly Property MyForms As Object
        Get
            Dim myProject As Type = GetType(QC.FrmQCMain).Assembly.GetType("QC.My.MyProject")
            Return myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        End Get
    End Property

    ''' <summary>The main screen as the program starts it (the default instance), loaded.</summary>
    Private Shared Function ShowMain() As QC.FrmQCMain
        Dim main As QC.FrmQCMain = CType(MyForms.GetType().GetProperty("FrmQCMain", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(MyForms), QC.FrmQCMain)
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Private Shared Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    Private Shared Function GetPrivate(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    Private Shared Sub SetPrivate(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Each dialog that opens is answered once, after it is up: _answer first (the test's own step), then
    ''' a message box gets Yes or OK.
    ''' </summary>
    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Not f.Modal OrElse _answered.Contains(f) Then Continue For
            _answered.Add(f)
            Dim dialog As Form = f
            f.BeginInvoke(New Action(Sub()
                                         If _answer IsNot Nothing Then _answer(dialog)
                                         Dim button As Button = dialog.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Yes" OrElse b.Text = "OK")
                                         If button IsNot Nothing Then button.PerformClick()
                                     End Sub))
        Next
    End Sub

    ''' <summary>Releases the mouse over a label button, as a click on it does.</summary>
    Private Shared Sub ClickLabel(form As Form, name As String)
        Dim label As Label = Find(Of Label)(form, name)
        Cursor.Position = label.PointToScreen(New Drawing.Point(label.Width \ 2, label.Height \ 2))
        CallPrivate(form, name & "_MouseUp", label, New MouseEventArgs(MouseButtons.Left, 1, label.Width \ 2, label.Height \ 2, 0))
    End Sub

    ''' <summary>Pumps the message loop until done() or about ten seconds have passed (PrintMng's run).</summary>
    Private Shared Function PumpUntil(done As Func(Of Boolean)) As Boolean
        For i As Integer = 0 To 200
            Application.DoEvents()
            If done() Then Return True
            Threading.Thread.Sleep(50)
        Next
        Return done()
    End Function

    Private Shared Function Cells(grid As DataGridView, column As Integer) As String()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(column).Value)).ToArray()
    End Function

#End Region

    <Fact>
    Public Sub MainGrid_PeriodWardAndMeterFilters_PassNgCounts_NgRowsPink()
        Dim main As QC.FrmQCMain = ShowMain()
        Dim grid As DataGridView = Find(Of DataGridView)(main, "GridQCData")
        Dim ward As ComboBox = Find(Of ComboBox)(main, "CmbByoto")
        Dim period As ComboBox = Find(Of ComboBox)(main, "CmbDispKikan")

        ' The last month, all wards (no ward for this terminal), newest first; the deleted and the
        ' 70-day-old rows stay out.
        Assert.Equal("All", ward.Text)
        Assert.Equal({"S1002", "S1001", "S1001", "S1001", "S1003", "S1002", "S1001", "S1001"}, Cells(grid, 2))
        Assert.Equal("6", Find(Of Label)(main, "TxtPassNum").Text)
        Assert.Equal("2", Find(Of Label)(main, "TxtNGNum").Text)
        Assert.Equal("( " & QC.QCCommon.DateConvert(Now.AddMonths(-1).AddDays(1).ToString("yyyyMMdd")) & " ～ " & QC.QCCommon.DateConvert(Day(0)) & " )",
                     Find(Of Label)(main, "TxtDispKikan").Text)
        Dim ng As DataGridViewRow = grid.Rows(4)
        Assert.Equal("NG", ng.Cells(7).Value)
        Assert.Equal(Drawing.Color.Pink, ng.DefaultCellStyle.BackColor)
        Assert.Equal("Ward is not set", ng.Cells(1).Value)
        Assert.Equal("20", CStr(ng.Cells(6).Value))                        ' mg/dL (UNIT_FLG 1)

        ' 3 months takes in the older row.
        period.SelectedIndex = 1
        Assert.Equal(9, grid.Rows.Count)
        Assert.Equal("7", Find(Of Label)(main, "TxtPassNum").Text)

        ' A ward, the meters of that ward, one meter.
        ward.SelectedItem = "Ward A"
        Assert.Equal({"Show all", "S1001 (Ward A, Meter-1)"}, Find(Of ComboBox)(main, "CmbSerialNo").Items.Cast(Of String).ToArray())
        Assert.Equal(5, grid.Rows.Count)
        ward.SelectedItem = "Ward is not set"
        Assert.Equal({"S1003", "S1003"}, Cells(grid, 2))
        ward.SelectedItem = "All"
        Find(Of ComboBox)(main, "CmbSerialNo").SelectedIndex = 2         ' S1002
        Assert.Equal({"S1002", "S1002"}, Cells(grid, 2))
    End Sub

    <Fact>
    Public Sub MainGrid_UnitNotMgdl_ShowsMmol()
        TestDb.Exec("UPDATE INF_MASTER SET UNIT_FLG = '0'")
        Dim grid As DataGridView = Find(Of DataGridView)(ShowMain(), "GridQCData")
        ' 48 and 90 mg/dL of S1002.
        Assert.Equal({"2.7", "5.0"}, grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(2).Value) = "S1002").Select(Function(r) CStr(r.Cells(6).Value)).ToArray())
    End Sub

    <Fact>
    Public Sub Delete_FromGridAndFromDetailScreen_MarksNineAndReloads()
        Dim main As QC.FrmQCMain = ShowMain()
        Dim grid As DataGridView = Find(Of DataGridView)(main, "GridQCData")

        ' Delete button of the second row (S1001, 09:20), confirmed.
        grid.CurrentCell = grid.Rows(1).Cells(1)
        CallPrivate(main, "GridQCData_CellContentClick", grid, New DataGridViewCellEventArgs(12, 1))
        Assert.Equal("9", TestDb.Scalar("SELECT DEL_MARK FROM DATA_QC WHERE SERIAL_NO = 'S1001' AND MEAS_TIME = '0920'"))
        Assert.Equal(7, grid.Rows.Count)

        ' Double-click the first row (S1002, 14:00): its detail screen; Delete there, confirmed.
        Dim detail As String = Nothing
        _answer = Sub(f As Form)
                      If TypeOf f Is QC.FrmQCInfo Then
                          detail = Find(Of Label)(f, "TxtSerialNo").Text & " " & Find(Of Label)(f, "TxtMeasValue").Text & " " & Find(Of Label)(f, "TxtQCPass").Text
                          ClickLabel(f, "lblBtnDelete")
                      End If
                  End Sub
        grid.CurrentCell = grid.Rows(0).Cells(1)
        CallPrivate(main, "GridQCData_CellDoubleClick", grid, New DataGridViewCellEventArgs(1, 0))
        Assert.Equal("S1002 48 mg/dL G", detail)
        Assert.Equal("9", TestDb.Scalar("SELECT DEL_MARK FROM DATA_QC WHERE SERIAL_NO = 'S1002' AND MEAS_TIME = '1400'"))
        Assert.Equal(6, grid.Rows.Count)
        Assert.Equal(7L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_QC WHERE DEL_MARK = '0'"))
    End Sub

    <Fact>
    Public Sub Csv_WritesHeaderAndTheGridRowsInShiftJis()
        Dim main As QC.FrmQCMain = ShowMain()
        Dim file As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "QCDATA_test.csv")
        Assert.True(CBool(CallPrivate(main, "OutputCsv", file)))
        Assert.True(Find(Of Label)(main, "lblBtnGraph").Enabled)            ' "Show all" with meters: the graph still opens
        Dim lines As String() = IO.File.ReadAllLines(file, Encoding.GetEncoding("shift_jis"))
        Assert.Equal(9, lines.Length)
        Assert.StartsWith("""Ward name"",""Serial number"",""Meter ID"",""Measurement date""", lines(0))
        Assert.Equal("""Ward B"",""S1002"",""Meter-2"",""" & QC.QCCommon.DateConvert(Day(1)) & """,""14:00"",""48"",""0"",""1"",""U01"",""Nurse One"",""1"",""0"",""0"",""0"",""SL"",""RL"",""150"",""90"",""2027/12/31"",""2027/11/30""", lines(1))
    End Sub

    <Fact>
    Public Sub Print_SortDialogOrder_StagesRpt001Rows()
        Dim main As QC.FrmQCMain = ShowMain()
        ' The print order dialog: concentration, then date and time.
        _answer = Sub(f As Form)
                      If TypeOf f Is QC.FrmSubQCPrintSort Then
                          Find(Of RadioButton)(f, "RdoValueDayTime").Checked = True
                          ClickLabel(f, "lblBtnOk")
                      End If
                  End Sub
        Dim size As Drawing.Size = main.Size
        CallPrivate(main, "Printout")
        ' The screen is hidden while PrintMng runs ("P 1 R003") and comes back when it ends.
        Assert.True(PumpUntil(Function() main.Visible))
        Assert.Equal(size, main.Size)

        Dim rows As DataTable = TestDb.Table("SELECT * FROM DATA_QC_RPT_001 ORDER BY DATA_SEQ")
        Assert.Equal(8, rows.Rows.Count)
        Assert.All(rows.Rows.Cast(Of DataRow), Sub(r)
                                                  Assert.Equal(Environment.MachineName, r("TERM_ID"))
                                                  Assert.Equal(1, CInt(r("GROUP_SEQ")))
                                                  Assert.Equal("ALL", r("SET_BYOTO_ID"))
                                                  Assert.Equal("1", r("SET_TERM"))
                                                  Assert.Equal("ALL", r("SET_METER"))
                                              End Sub)
        Assert.Equal({"3", "2", "2", "2", "1", "1", "1", "1"}, rows.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("REAGENT_TYPE"))).ToArray())
        Assert.Equal({"330", "120", "90", "160"}, rows.Rows.Cast(Of DataRow).Take(4).Select(Function(r) CStr(r("MEAS_VALUE"))).ToArray())
        Assert.Equal("20271231", rows.Rows(0)("REGENT_EXPRY_DATE"))

        ' Cancel in the dialog prints nothing.
        _answered.Clear()
        _answer = Sub(f As Form) If TypeOf f Is QC.FrmSubQCPrintSort Then ClickLabel(f, "lblBtnCancel")
        CallPrivate(main, "Printout")
        Assert.Equal(8L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_QC_RPT_001"))

        ' A reading that came in after the grid loaded is printed too, with the rest.
        AddQC("S1002", Day(0), "0700", 60, 0, 1)
        _answered.Clear()
        _answer = Sub(f As Form) If TypeOf f Is QC.FrmSubQCPrintSort Then ClickLabel(f, "lblBtnOk")
        CallPrivate(main, "Printout")
        Assert.True(PumpUntil(Function() main.Visible))
        Assert.Equal(9L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_QC_RPT_001 WHERE GROUP_SEQ = 2"))
    End Sub

    <Fact>
    Public Sub Graph_ChartPerMeter_PngFiles_Enlarge_ExpandedView_PrintStagesRpt002AndDeletesImages()
        ' A reading without a lower limit loses only its tick.
        TestDb.Exec("UPDATE DATA_QC SET LOWER_LIMIT = '' WHERE SERIAL_NO = 'S1002' AND MEAS_TIME = '1400'")
        Dim main As QC.FrmQCMain = ShowMain()
        Dim images As String = AppDomain.CurrentDomain.BaseDirectory & "QCChartImage"
        Dim graph As New QC.FrmQCGraph
        graph.SetGraphData("-2", "All", "", Now.AddMonths(-1).AddDays(1).ToString("yyyyMMdd"), Day(0))
        graph.Show(main)
        Application.DoEvents()

        Assert.Equal("Show all (3)", Find(Of Label)(graph, "TxtSerialNo").Text)
        Assert.Equal({"1_S1001.png", "2_S1002.png", "3_S1003.png"}, Directory.GetFiles(images).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n).ToArray())
        Dim pic As PictureBox = Find(Of PictureBox)(graph, "PicGraph")
        Assert.NotNull(pic.Image)

        ' Double-click the second chart: it fills the view.
        Dim pos As Single(,) = CType(GetPrivate(graph, "_sGraphPosList"), Single(,))
        SetPrivate(graph, "_mouseX", CInt(pos(1, 0) + 10))
        SetPrivate(graph, "_mouseY", CInt(pos(1, 1) + 10))
        CallPrivate(graph, "PicGraph_DoubleClick", pic, EventArgs.Empty)
        Dim full As PictureBox = Find(Of PictureBox)(graph, "PicGraphDisp")
        Assert.True(full.Visible)
        Assert.NotNull(full.Image)
        CallPrivate(graph, "PicGraphDisp_DoubleClick", full, EventArgs.Empty)
        Assert.False(full.Visible)

        ' The expanded view draws the charts again.
        Dim classic As Drawing.Image = pic.Image
        Find(Of CheckBox)(graph, "ChkGraphExp").Checked = True
        Assert.NotSame(classic, pic.Image)
        Assert.Equal(3, Directory.GetFiles(images).Length)
        Dim enlarged As Drawing.Image = full.Image
        CallPrivate(graph, "PicGraph_DoubleClick", pic, EventArgs.Empty)
        Assert.NotSame(enlarged, full.Image)

        ' Print: one staging row for R012; when PrintMng ends the images go.
        CallPrivate(graph, "Printout")
        Dim row As DataRow = TestDb.Table("SELECT * FROM DATA_QC_RPT_002").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"1", "0", "ALL", "ALL", "-2", ""}, {CStr(row("GROUP_SEQ")), CStr(row("DATA_SEQ")), CStr(row("SET_BYOTO_ID")), CStr(row("SET_METER")), CStr(row("BYOTO_ID")), CStr(row("SERIAL_NO"))})
        Assert.True(PumpUntil(Function() main.Visible AndAlso Directory.GetFiles(images).Length = 0))
    End Sub

    <Fact>
    Public Sub Summary_AverageSdCvPerMeterAndLevel_Csv_PrintStagesRpt003()
        Dim main As QC.FrmQCMain = ShowMain()
        Dim summary As New QC.FrmQCAggregateData
        summary.SetGraphData("-2", "All", "", "", "", "0", "1")
        summary.Show(main)
        Application.DoEvents()

        Dim grid As DataGridView = Find(Of DataGridView)(summary, "GridQCAggData")
        Assert.Equal({"S1001", "S1002", "S1003"}, Cells(grid, 2))
        ' S1001: Low 45 and 51, Normal 120 and 160, High 330 (N, average, SD (n - 1), CV %).
        Dim s1001 As String() = Enumerable.Range(4, 12).Select(Function(c) CStr(grid.Rows(0).Cells(c).Value)).ToArray()
        Assert.Equal({"2", "48", "4.2", "8.8", "2", "140", "28.3", "20.2", "1", "330", "0", "0"}, s1001)

        Dim file As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "QC_TOTAL.csv")
        Assert.True(CBool(CallPrivate(summary, "OutputCsv", file)))
        Dim lines As String() = IO.File.ReadAllLines(file, Encoding.GetEncoding("shift_jis"))
        Assert.Equal(4, lines.Length)
        Assert.Equal("""S1001"",""Meter-1"",""2"",""48"",""4.2"",""8.8"",""2"",""140"",""28.3"",""20.2"",""1"",""330"",""0"",""0""", lines(1))

        CallPrivate(summary, "Printout")
        Assert.True(PumpUntil(Function() main.Visible))
        Dim row As DataRow = TestDb.Table("SELECT * FROM DATA_QC_RPT_003").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"1", "ALL", "ALL", "-2", Now.AddMonths(-1).AddDays(1).ToString("yyyyMMdd"), Day(0)},
                     {CStr(row("GROUP_SEQ")), CStr(row("SET_BYOTO_ID")), CStr(row("SET_METER")), CStr(row("BYOTO_ID")), CStr(row("START_DATE")), CStr(row("END_DATE"))})
    End Sub

    ' The summary CSV written over an existing file (the save dialog has asked to replace it) replaces it:
    ' one header and the three meters.
    <Fact>
    Public Sub Summary_CsvReplacesExistingFile()
        Dim main As QC.FrmQCMain = ShowMain()
        Dim summary As New QC.FrmQCAggregateData
        summary.SetGraphData("-2", "All", "", "", "", "0", "1")
        summary.Show(main)
        Application.DoEvents()

        Dim file As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "QC_TOTAL_again.csv")
        Assert.True(CBool(CallPrivate(summary, "OutputCsv", file)))
        Assert.True(CBool(CallPrivate(summary, "OutputCsv", file)))
        Dim lines As String() = IO.File.ReadAllLines(file, Encoding.GetEncoding("shift_jis"))
        Assert.Equal(4, lines.Length)
        Assert.StartsWith("""Serial number"",", lines(0))
    End Sub

    ' Regist picks insert or update from its last Loadbyp, so a staging row registered twice after one load
    ' is inserted twice: the key violation reaches the caller instead of the second values passing as saved.
    <Fact>
    Public Sub Staging_RegistOfARowAlreadyRegisteredSinceTheLoad_FailureReachesTheCaller()
        Dim term As String = Environment.MachineName
        Dim dao1 As New QC.DataQcRpt001Dao, dao2 As New QC.DataQcRpt002Dao, dao3 As New QC.DataQcRpt003Dao
        Try
            dao1.Loadbyp(term, "1", "0") : dao2.Loadbyp(term, "1", "0") : dao3.Loadbyp(term, "1", "0")
            Dim r1 As New QC.DataQcRpt001Dao.DataQcRpt001 With {.TermId = term, .GroupSeq = 1, .DataSeq = 0, .SerialNo = "S1001"}
            Dim r2 As New QC.DataQcRpt002Dao.Record With {.TermId = term, .GroupSeq = 1, .DataSeq = 0, .SerialNo = "S1001"}
            Dim r3 As New QC.DataQcRpt003Dao.Record With {.TermId = term, .GroupSeq = 1, .DataSeq = 0, .SerialNo = "S1001"}
            dao1.Regist(r1) : dao2.Regist(r2) : dao3.Regist(r3)
            r1.SerialNo = "S1002" : r2.SerialNo = "S1002" : r3.SerialNo = "S1002"
            Assert.ThrowsAny(Of Exception)(Sub() dao1.Regist(r1))
            Assert.ThrowsAny(Of Exception)(Sub() dao2.Regist(r2))
            Assert.ThrowsAny(Of Exception)(Sub() dao3.Regist(r3))
            Assert.Equal("S1001", CStr(TestDb.Scalar("SELECT SERIAL_NO FROM DATA_QC_RPT_001")))
        Finally
            dao1.Disconnect() : dao2.Disconnect() : dao3.Disconnect()
        End Try
    End Sub

End Class
