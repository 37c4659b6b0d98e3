Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CALRITIX
Imports Xunit

''' <summary>
''' 011_CALRITIX: each job as MainForm opens it (the list and master screens, the settings and error-log
''' screens, the meter session) on the schema's database, with meter answers fed at the HID boundary.
''' </summary>
Public Class CalritixTests

    Private Const BF As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static
    Private Shared ReadOnly TERM As String = Environment.MachineName

#Region "Helpers"

    ''' <summary>A fresh database with this terminal's ward, settings and EHR link rows.</summary>
    Private Shared Sub NewDb()
        ' The date pattern MainForm_Load sets on the UI thread before any screen opens.
        Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        culture.DateTimeFormat.ShortDatePattern = "yyyy/MM/dd"
        Threading.Thread.CurrentThread.CurrentCulture = culture
        TestDb.Create()
        TestDb.Exec("UPDATE INF_POCT_MASTER SET BYOTO_USE_KBN = '1';" &
                    "INSERT INTO INF_POCT_BYOTO (BYOTO_ID, BYOTO_NAME, KEY_WORD1) VALUES ('001', 'Ward A', 'W1');" &
                    "INSERT INTO INF_POCT_TERM_LOCATION VALUES ('" & TERM & "', '001');" &
                    "INSERT INTO INF_ENVIRONMENT (TERM_ID) VALUES ('" & TERM & "');" &
                    "INSERT INTO INF_POCT_ENVIRONMENT (TERM_ID, APPROVAL_SETTING) VALUES ('" & TERM & "', '11111111');" &
                    "INSERT INTO INF_KARTE_OPTION (TERM_ID, KNJ_DBPATH, KNJ_TBL_NAME, KNJ_DBTYPE, KARTE_OPTION, CSV_OUTPUT_FLG2, CSV_SAVE_PATH2) VALUES ('" & TERM & "', '" & TestDb.KartePath & "', 'PATIENT_INFO', '0', '0', '1', '" & Path.GetDirectoryName(TestDb.DbPath) & "/');" &
                    "UPDATE INF_MASTER SET BARCORD_ID = '1';")
    End Sub

    Private Shared Function Member(ByVal obj As Object, ByVal name As String) As Object
        Dim t As Type = If(TypeOf obj Is Type, CType(obj, Type), obj.GetType)
        Dim target As Object = If(TypeOf obj Is Type, Nothing, obj)
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, BF Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target, Nothing)
            Dim f As FieldInfo = t.GetField(name, BF Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(name)
    End Function

    Private Shared Function CallPrivate(ByVal obj As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim t As Type = If(TypeOf obj Is Type, CType(obj, Type), obj.GetType)
        Dim target As Object = If(TypeOf obj Is Type, Nothing, obj)
        Do While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(BF Or BindingFlags.DeclaredOnly)
                If m.Name = name AndAlso m.GetParameters.Length = args.Length Then
                    Try
                        Return m.Invoke(target, args)
                    Catch ex As TargetInvocationException
                        Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                    End Try
                End If
            Next
            t = t.BaseType
        Loop
        Throw New MissingMethodException(name)
    End Function

    Private Shared Sub Click(ByVal frm As Object, ByVal handler As String)
        CallPrivate(frm, handler, Nothing, EventArgs.Empty)
        Application.DoEvents()
    End Sub

    ''' <summary>Shows a screen as MainForm does (without blocking), lets it load, and closes it after the action.</summary>
    Private Shared Sub WithForm(Of T As Form)(ByVal frm As T, ByVal action As Action(Of T))
        Using frm
            frm.Show()
            Application.DoEvents()
            action(frm)
            frm.Close()
            Application.DoEvents()
        End Using
    End Sub

    Private Shared Function Grid(ByVal frm As Form, ByVal name As String) As DataGridView
        Return CType(Member(frm, name), DataGridView)
    End Function

    ''' <summary>Answers each message box (Yes or OK) and keeps its text.</summary>
    Private NotInheritable Class Answerer
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Public Answer As DialogResult = DialogResult.None
        Private ReadOnly _answered As New HashSet(Of Form)
        Private ReadOnly _timer As New Timer With {.Interval = 50}

        Public Sub New()
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
            For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If box.GetType().Name = "MessageBoxForm" AndAlso _answered.Add(box) Then
                    Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(box)))
                    Dim buttons As List(Of String) = box.Controls.OfType(Of Button)().Select(Function(b) b.Text.Replace("&", "")).ToList()
                    If Answer <> DialogResult.None Then
                        box.DialogResult = Answer
                    ElseIf buttons.Contains("Yes") Then
                        box.DialogResult = DialogResult.Yes
                    Else
                        box.DialogResult = DialogResult.OK
                    End If
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

#End Region

    Private Shared Function StartCalritix(ByVal args As String) As Process
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(bin, "CALRITIX.exe") & """ " & args)
        psi.WorkingDirectory = bin
        psi.UseShellExecute = False
        ' MainForm_Load sets its own date pattern on a copy of the user's culture (not the invariant one).
        psi.EnvironmentVariables("LANG") = "en_US.UTF-8"
        Return Process.Start(psi)
    End Function

    ' Job 1: started with the launcher's port, the program connects to it on 127.0.0.1; BGShow shows the window and UNLOAD
    ' ends the program; "-close" ends without opening the window.
    <Fact>
    Public Sub Start_PortConnects_BGShowAndUnload_CloseArgument()
        NewDb()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        Using p As Process = StartCalritix(CStr(port))
            Try
                Dim limit As Date = Now.AddSeconds(60)
                Do While Not listener.Pending AndAlso Now < limit AndAlso Not p.HasExited
                    Threading.Thread.Sleep(100)
                Loop
                Assert.True(listener.Pending, "CALRITIX did not connect")
                Using client As Net.Sockets.Socket = listener.AcceptSocket()
                    Threading.Thread.Sleep(2000)
                    client.Send(System.Text.Encoding.UTF8.GetBytes(MainForm.SOCKET_CMD_SHOW))
                    Threading.Thread.Sleep(1000)
                    Assert.False(p.HasExited)
                    client.Send(System.Text.Encoding.UTF8.GetBytes(MainForm.SOCKET_CMD_UNLOAD))
                    Assert.True(p.WaitForExit(30000), "UNLOAD did not end CALRITIX")
                    Assert.Equal(0, p.ExitCode)
                End Using
            Finally
                If Not p.HasExited Then p.Kill()
                listener.Stop()
            End Try
        End Using
        ' "-close" skips its own process and ends (under Mono it finds no other: they are named mono-sgen).
        Using p As Process = StartCalritix("-close")
            Assert.True(p.WaitForExit(30000), "-close did not end")
        End Using
    End Sub

    Private Shared ReadOnly TODAY As String = Date.Today.ToString("yyyyMMdd")

    ''' <summary>A patient, an open order for today with its reading, and a reading held unregistered for a second order.</summary>
    Private Shared Sub SeedOrders()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI, NAME_KANA, BYOTO_CODE) VALUES ('P001', 'Taro', 'Taro', 'TARO', 'W1');" &
                    "INSERT INTO INF_CONFIG (PATIENT_ID, NORMAL_MIN1, NORMAL_MAX1) VALUES ('P001', '70', '160');" &
                    "INSERT INTO INF_TIMEZONE (PATIENT_ID, ZONE_01, ZONE_02, ZONE_03, ZONE_04, ZONE_05, ZONE_06, ZONE_07, ZONE_08) VALUES ('P001', '0600', '0800', '1100', '1300', '1700', '1900', '2100', '0000');" &
                    "INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME, USER_KANANAME, USER_TYPE) VALUES ('N001', 'Nurse One', 'NURSE', '2');" &
                    "INSERT INTO DATA_ORDER VALUES ('O001', '" & TODAY & "', 'P001', '1', '1', '0', '" & TODAY & "0800', '1', '');" &
                    "INSERT INTO DATA_ORDER VALUES ('O002', '" & TODAY & "', 'P001', '1', '3', '0', '" & TODAY & "0900', '1', '');" &
                    "INSERT INTO DATA_ORDER_RIREKI VALUES ('O001', '1', '" & TODAY & "', 'P001', '1', '1', '" & TODAY & "0800', '1', '', '0');" &
                    "INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, SEQ, MEAL, SAVE_DAY, GLUCOSE, MARK, SAVE_TZ, MEAS_SEQ, SERIAL_NO, MEAS_TZ, HL_FLG, MEAS_USERID, HOSTSEND_FLG, ORDER_NO, ORDER_DATE, SENSOR_LOTNO, INPUT_FLG) " &
                    "VALUES ('P001', '" & TODAY & "', '0805', '1', '0', '" & TODAY & "', 123, '0', '1', '0000000001', 'GT0001', '1', '', 'N001', '1', 'O001', '" & TODAY & "', 'LOT1', '0');" &
                    "INSERT INTO DATA_HINKAI_LOG SELECT * FROM DATA_HINKAI; UPDATE DATA_HINKAI_LOG SET MEAS_TIME = '0750', GLUCOSE = 150;" &
                    "INSERT INTO DATA_ORDER_UNREGIST (TERM_ID, PRODUCT_CD, SERIAL_NO, ORDER_NO, PATIENT_ID, MEAS_USERID, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, HL_FLG, MARK, MEAS_TZ, CAUSE_FLG, SENSOR_LOTNO, HOST_SEND_FLG, ORDER_DATE) " &
                    "VALUES ('" & TERM & "', 'GT-1820', 'GT0001', 'O002', 'P001', 'N001', '" & TODAY & "', '0905', '0000000002', 98, '', '0', '3', '', 'LOT1', '1', '" & TODAY & "');")
    End Sub

    ''' <summary>Shows a list screen over an owner window (print hides the owner), runs the action, closes both.</summary>
    Private Shared Sub WithListForm(Of T As Form)(ByVal frm As T, ByVal action As Action(Of T))
        Using owner As New Form
            owner.Show()
            frm.Show(owner)
            Application.DoEvents()
            Try
                action(frm)
            Finally
                WaitStartedPrograms()
                frm.Close()
                frm.Dispose()
                Application.DoEvents()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Waits (pumping messages) until the programs a screen started from bin/ (PrintMng.exe, MeasExport.exe)
    ''' have ended, so their Exited handlers run on the screen that is still open, as for the user.
    ''' </summary>
    Private Shared Sub WaitStartedPrograms()
        Dim self As String = CStr(Process.GetCurrentProcess().Id)
        Dim limit As Date = Now.AddSeconds(60)
        Do While Now < limit
            Dim running As Boolean = False
            For Each dir As String In Directory.GetDirectories("/proc")
                Try
                    Dim stat() As String = File.ReadAllText(Path.Combine(dir, "stat")).Split(")"c).Last().Trim().Split(" "c)
                    If stat(1) = self AndAlso stat(0) <> "Z" Then running = True
                Catch ex As Exception
                End Try
            Next
            Application.DoEvents()
            If Not running Then Exit Do
            Threading.Thread.Sleep(100)
        Loop
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
    End Sub

    ' Job 2: the order list finds today's orders and prints them (R011 rows); the detail shows the order and
    ' its reading, the history and measurement log screens list their rows.
    <Fact>
    Public Sub Orders_ListDetailHistoryLogAndPrint()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            WithListForm(New FormSubOrderList, Sub(frm)
                Click(frm, "btnSearch_Click")
                Assert.Equal(2, Grid(frm, "dgOrderList").RowCount)
                Click(frm, "btnPrint_Click")
                Assert.Equal(2L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_ORDER_RPT_001 WHERE TERM_ID = '" & TERM & "'"))
            End Sub)

            Dim db As New CALRITIX.Common.DBCommon
            db.Connect()
            WithForm(New FormSubOrderDetail(db) With {.OrderNo = "O001", .OrderDate = TODAY}, Sub(frm)
                Assert.Equal("P001", CType(Member(frm, "lblPatientId"), Label).Text)
                Assert.Equal("Taro", CType(Member(frm, "lblPatientName"), Label).Text)
                Assert.Equal("123 mg/dL", CType(Member(frm, "lblGlucoseRes"), Label).Text)
                Assert.Equal("Nurse One", CType(Member(frm, "lblUserNameRes"), Label).Text)
            End Sub)
            WithForm(New FormSubDataOrderRireki(db, "O001", TODAY), Sub(frm) Assert.Equal(1, Grid(frm, "dgList").RowCount))
            WithForm(New FormSubDataHinkaiLog(db, "O001", TODAY), Sub(frm) Assert.Equal(1, Grid(frm, "dgList").RowCount))
            db.Disconnect()
        End Using
    End Sub

    ' Job 3: an unregistered reading is listed, printed (R010 rows), resent (flag back to unsent before
    ' MeasExport starts) and registered to its order: the reading moves to DATA_HINKAI and the order completes.
    <Fact>
    Public Sub Unregistered_ListPrintResendRegist()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            WithListForm(New FormSubUnregistList, Sub(frm)
                Dim dg As DataGridView = Grid(frm, "dgUnregistList")
                Click(frm, "btnSearch_Click")
                Assert.Equal(1, dg.RowCount)
                Click(frm, "btnPrint_Click")
                Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_UNREGIST_RPT_001"))

                CallPrivate(frm, "dgUnregistList_CellClick", dg, New DataGridViewCellEventArgs(dg.Columns("BtnResend").Index, 0))
                Assert.Equal("0", TestDb.Scalar("SELECT HOST_SEND_FLG FROM DATA_ORDER_UNREGIST"))

                dg.Item("colSelect", 0).Value = True
                Click(frm, "btnRegist_Click")
                Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_ORDER_UNREGIST"))
                Assert.Equal(98L, TestDb.Scalar("SELECT GLUCOSE FROM DATA_HINKAI WHERE ORDER_NO = 'O002'"))
                Assert.Equal("1", TestDb.Scalar("SELECT COMPLETE_STATUS FROM DATA_ORDER WHERE ORDER_NO = 'O002'"))
            End Sub)
        End Using
    End Sub

    ' Job 4: the results list finds today's reading, writes the CSV and prints it (R001 rows).
    <Fact>
    Public Sub MeasResults_SearchCsvPrint()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            WithListForm(New FormSubMeasResultList, Sub(frm)
                Click(frm, "btnSearch_Click")
                Assert.Equal(1, Grid(frm, "dgMeasUserList").RowCount)
                Dim csvFile As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "results.csv")
                Assert.True(CBool(CallPrivate(frm, "OutputCsv", csvFile)))
                Dim lines() As String = File.ReadAllLines(csvFile)
                Assert.Equal(2, lines.Length)
                Assert.StartsWith("""" & Date.Today.ToString("yyyy/MM/dd") & """,""08:05"",""6.8""", lines(1))
                Click(frm, "btnPrint_Click")
                Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_POCT_RPT_001"))
            End Sub)
        End Using
    End Sub

    ''' <summary>The command line of a program this process has started and is running (from /proc), or Nothing.</summary>
    Private Shared Function StartedProgram(ByVal name As String) As String
        Dim limit As Date = Now.AddSeconds(10)
        Do While Now < limit
            For Each task As String In Directory.GetDirectories("/proc/" & Process.GetCurrentProcess().Id & "/task")
                Try
                    For Each child As String In File.ReadAllText(Path.Combine(task, "children")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim cmd As String = File.ReadAllText("/proc/" & child & "/cmdline").Replace(ChrW(0), " ").Trim()
                        If cmd.Contains(name) Then Return cmd
                    Next
                Catch ex As Exception
                End Try
            Next
        Loop
        Return Nothing
    End Function

    ' Job 4 from MainForm's F1 key: the results list opens over MainForm, and its Print stages the R001 rows and
    ' starts PrintMng.exe with their group (the list hides its owner while PrintMng runs).
    <Fact>
    Public Sub MeasResults_F1Key_PrintStartsPrintMng()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                Dim started As String = Nothing
                OnDialog(Of FormSubMeasResultList)(Sub(dlg)
                    Click(dlg, "btnSearch_Click")
                    CallPrivate(dlg, "btnPrint_Click", Nothing, EventArgs.Empty)
                    started = StartedProgram("PrintMng.exe")
                    WaitStartedPrograms()
                End Sub)
                CallPrivate(frm, "MainForm_KeyUp", frm, New KeyEventArgs(Keys.F1))
                Dim group As Object = TestDb.Scalar("SELECT GROUP_SEQ FROM DATA_POCT_RPT_001 WHERE TERM_ID = '" & TERM & "' AND PATIENT_ID = 'P001'")
                Assert.NotNull(group)
                Assert.EndsWith(AppDomain.CurrentDomain.BaseDirectory & "PrintMng.exe P " & CStr(group) & " R001", started)
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Job 6: the meter list shows the ward's meters and prints them (R005 rows).
    <Fact>
    Public Sub MeterList_ListAndPrint()
        NewDb()
        TestDb.Exec("INSERT INTO INF_POCT_DEVICE (SERIAL_NO, PRODUCT_CD, DEVICE_NAME) VALUES ('GT0001', 'GT-1820', 'Meter A');" &
                    "INSERT INTO INF_POCT_METER_LOCATION VALUES ('GT0001', '001', 'Meter A', '" & TODAY & "0000');")
        Using answers As New Answerer
            WithListForm(New FormSubMeterList, Sub(frm)
                Dim dg As DataGridView = Grid(frm, "dgMeterList")
                Assert.Equal(1, dg.RowCount)
                Assert.Equal("GT0001", dg.Rows(0).Cells(3).Value)
                Click(frm, "btnPrint_Click")
                Assert.Equal("GT0001", TestDb.Scalar("SELECT SERIAL_NO FROM DATA_METER_RPT_001"))
            End Sub)
        End Using
    End Sub

    Private Shared Sub SetMember(ByVal obj As Object, ByVal name As String, ByVal value As Object)
        Dim t As Type = obj.GetType
        Do While t IsNot Nothing
            Dim f As FieldInfo = t.GetField(name, BF Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then f.SetValue(obj, value) : Return
            Dim p As PropertyInfo = t.GetProperty(name, BF Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then p.SetValue(obj, value, Nothing) : Return
            t = t.BaseType
        Loop
        Throw New MissingMemberException(name)
    End Sub

    ''' <summary>MainForm as its Load makes it in a stand-alone start (no tray icon, no launcher socket); the timer is left to the test.</summary>
    Private Shared Function NewMainForm() As MainForm
        Dim frm As New MainForm
        Dim handle As IntPtr = frm.Handle
        SetMember(frm, "blStandAlone", True)
        SetMember(frm, "HIDCommCntr", New ClassHIDForBG("3835", "23", 10, frm))
        SetMember(frm, "DBAccess", Activator.CreateInstance(GetType(MainForm).Assembly.GetType("CALRITIX.ClsThdDBAccess"), BF, Nothing, New Object() {frm}, Nothing))
        frm.MainMode = New MainModeControl
        CallPrivate(frm, "InitForm")
        CType(Member(frm, "Timer1"), Timer).Stop()
        CallPrivate(GetType(MainForm).Assembly.GetType("CALRITIX.DefineMeterSettings"), "InitAllTable")
        CallPrivate(frm, "InitMainTask")
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Meter 1 as the session leaves it once connected: idle, with its serial number, name and version shown.</summary>
    Private Shared Sub ConnectMeter(ByVal frm As MainForm, ByVal serial As String, ByVal version As String)
        SetMember(MeterTask(frm), "intTaskState", 4)
        SetMember(MeterTask(frm), "blMeterWriteEnable", True)
        Dim ctl As Object = CType(Member(frm, "sFormControlTable"), Array).GetValue(1)
        CType(Member(ctl, "lblSerialNo"), Label).Text = serial
        CType(Member(ctl, "lblMachineName"), Label).Text = "Meter A"
        CType(Member(ctl, "lblSoftVer"), Label).Text = version
    End Sub

    Private Shared Function MeterTask(ByVal frm As MainForm) As ClassMainFormTask
        Return CType(CType(Member(frm, "sMainTask"), Array).GetValue(1), ClassMainFormTask)
    End Function

    ''' <summary>A report from meter 1 as the HID thread hands it to MainForm: byte 0 the report ID, the text from byte 1.</summary>
    Private Shared Sub MeterAnswers(ByVal frm As MainForm, ByVal text As String)
        CallPrivate(frm, "HIDCommCntr_HID_receive", Report(text), 1, True)
        Application.DoEvents()
    End Sub

    ''' <summary>Runs the action on the first dialog of type T that opens (while a caller waits in ShowDialog), then closes it.</summary>
    Private Shared Sub OnDialog(Of T As Form)(ByVal action As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dlg As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If dlg Is Nothing Then Return
                                   timer.Stop()
                                   timer.Dispose()
                                   action(dlg)
                                   If Not dlg.IsDisposed AndAlso dlg.Visible Then dlg.Close()
                               End Sub
        timer.Start()
    End Sub

    ' Job 7: Settings opens the meter settings screen (MainForm state Setting); it reads the meter's settings
    ' through MainForm's receive path and shows them by the display table, writes the default settings, opens
    ' the bulk delete of readings, and closing it returns MainForm to its main state.
    <Fact>
    Public Sub MeterSettings_ReadWriteDefaultsDeleteAndClose()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                ConnectMeter(frm, "GT0001", "1.00")
                Click(frm, "lblBtnSetting_Click")
                Assert.Equal(3, Member(frm, "intMainStat"))
                Dim setting As FormSetParam = CType(Member(frm, "sFormSetCtrl"), FormSetParam)

                CallPrivate(setting, "StartRead", 1)
                Dim readTable As IDictionary = CType(Member(GetType(MainForm).Assembly.GetType("CALRITIX.DefineMeterSettings"), "MeterSettingInfoTableA"), IDictionary)
                Assert.Equal(32, readTable.Count)
                Dim keys As List(Of Integer) = CType(Member(setting, "lstReadKey"), List(Of Integer))
                For Each key As Integer In keys
                    Dim length As Integer = CInt(Member(readTable(key), "intRecvLen"))
                    Select Case key
                        Case 1 : MeterAnswers(frm, "18000")                                    ' brightness bits 3-4 of &H18 = 3
                        Case 2 : MeterAnswers(frm, "GT-1820 GT0001      ")                     ' serial number at 9-20
                        Case Else : MeterAnswers(frm, New String("0"c, length))
                    End Select
                Next
                Dim dg As DataGridView = Grid(setting, "dgSetting")
                Dim values As Dictionary(Of String, String) = dg.Rows.Cast(Of DataGridViewRow)().GroupBy(Function(r) CStr(r.Cells(0).Value)).ToDictionary(Function(g) g.Key, Function(g) CStr(g.First().Cells(1).Value))
                Assert.Equal("3", values("cmbbLightLevel"))
                Assert.Equal("GT0001", values("txtSerialNo"))
                Assert.Equal("Settings are read.", CType(Member(setting, "lblStatus"), Label).Text)

                CallPrivate(setting, "StartWrite", New List(Of Integer) From {1})
                Dim writes As Integer = CType(Member(setting, "lstWrite"), IList).Count
                Assert.Equal(CType(CallPrivate(GetType(FormSetParam), "lstGetDefaultCommand", "1.00"), IList).Count, writes)
                For i As Integer = 1 To writes
                    MeterAnswers(frm, ChrW(6))
                Next
                Assert.Equal("Settings are initialized.", CType(Member(setting, "lblStatus"), Label).Text)

                OnDialog(Of MSSubFormAllDeleteMeasData)(Sub(dlg)
                    CType(Member(dlg, "rdoFixedDate"), RadioButton).Checked = True
                    CType(Member(dlg, "dtpFixedDate"), DateTimePicker).Value = Date.Today.AddDays(1)
                    Click(dlg, "btnDelete_Click")
                End Sub)
                Click(setting, "btnDeleteMeasData_Click")
                Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_HINKAI"))

                setting.Close()
                Application.DoEvents()
                Assert.Equal(2, Member(frm, "intMainStat"))
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Job 7, bulk delete of QC data: closing the dialog closes the connection it opened on load.
    <Fact>
    Public Sub MeterSettings_QcDeleteDialogClosed_ClosesItsConnection()
        NewDb()
        Dim db As Object = Nothing
        Using answers As New Answerer
            ' As FormSetParam's QC data button opens it.
            OnDialog(Of MSSubFormAllDeleteQcData)(Sub(dlg) db = Member(dlg, "_db"))
            Using dlg As New MSSubFormAllDeleteQcData
                dlg.ShowDialog()
            End Using
        End Using
        Assert.Equal(ConnectionState.Closed, CType(Member(Member(db, "_con"), "State"), ConnectionState))
    End Sub

    ' Job 8: the error-log button opens the meter error log screen; the meter's log (count, then each entry)
    ' is saved once and listed with the error master's number and explanation.
    <Fact>
    Public Sub MeterErrorLog_ReadSaveAndList()
        NewDb()
        TestDb.Exec("INSERT INTO INF_POCT_METER_LOCATION VALUES ('GT0001', '001', 'Meter A', '');" &
                    "INSERT INTO MST_POCT_ERROR VALUES ('02', 'E-1B', 'Reagent dispensing error', '1'), ('09', 'E-7', 'Temperature variation error', '1');")
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                ConnectMeter(frm, "GT0001", "1.00")
                CallPrivate(frm, "MyBtnGetMeterErrorLog_ButtonClick")
                Application.DoEvents()
                Assert.Equal(5, Member(frm, "intMainStat"))
                Dim errLog As FormGetMeterErrorLog = CType(Member(frm, "sFormGetErrLog"), FormGetMeterErrorLog)
                For pass As Integer = 1 To 2
                    CallPrivate(errLog, "StartGetLog", 1)
                    MeterAnswers(frm, "0002")
                    MeterAnswers(frm, "202612140930" & "01" & "00002")
                    MeterAnswers(frm, "202612141015" & "07" & "00000")
                Next
                Assert.Equal(2L, TestDb.Scalar("SELECT COUNT(*) FROM INF_POCT_ERROR_LOG WHERE SERIAL_NO = 'GT0001'"))
                Dim dg As DataGridView = Grid(errLog, "dgErrorLog")
                Assert.Equal(2, dg.RowCount)
                Assert.Equal("2026/12/14 10:15", dg.Rows(0).Cells(0).Value)
                Assert.Equal("E-7", dg.Rows(0).Cells(1).Value)
                Assert.Equal("E-1B", dg.Rows(1).Cells(1).Value)
                Assert.Equal("Reagent dispensing error", dg.Rows(1).Cells(2).Value)

                errLog.Close()
                Application.DoEvents()
                Assert.Equal(2, Member(frm, "intMainStat"))
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Job 9: the settings screen's search buttons open the patient and HCP search dialogs; their results are listed.
    <Fact>
    Public Sub SearchDialogs_PatientAndUser()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                Click(frm, "lblBtnSetting_Click")
                Dim setting As FormSetParam = CType(Member(frm, "sFormSetCtrl"), FormSetParam)
                Dim dg As DataGridView = Grid(setting, "dgSetting")

                OnDialog(Of FormSubSearchPatient)(Sub(dlg)
                    CType(Member(dlg, "rdoSVDb"), RadioButton).Checked = True
                    CType(Member(dlg, "txtPatientId"), TextBox).Text = "P0"
                    Click(dlg, "btnSearch_Click")
                End Sub)
                Click(setting, "btnSearchPatient_Click")
                Assert.Equal(1, dg.RowCount)
                Assert.Equal("P001", dg.Rows(0).Cells(0).Value)

                OnDialog(Of FormSubSearchUser)(Sub(dlg)
                    CType(Member(dlg, "rdoSVDb"), RadioButton).Checked = True
                    CType(Member(dlg, "txtUserId"), TextBox).Text = "N0"
                    Click(dlg, "btnSearch_Click")
                End Sub)
                Click(setting, "btnSearchUser_Click")
                Assert.Equal(1, dg.RowCount)
                Assert.Equal("Nurse One", dg.Rows(0).Cells(1).Value)
                setting.Close()
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Job 10: the timed list update builds the patient and staff lists the meters take, and stamps the update;
    ' an HCP ID the database lacks is filled from the EHR database in the staff master.
    <Fact>
    Public Sub ListSync_PatientsStaffAndEhrImport()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                Assert.True(frm.blUpdateSyncPInfo(""))
                Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM WORK_POCT_PNAME_SYNC WHERE SYNC_ID = 'P001'"))
                Assert.True(frm.blUpdateSyncNInfoPrecedence(""))
                Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM WORK_POCT_UNAME_SYNC WHERE USER_ID = 'N001'"))
                Assert.True(CBool(CallPrivate(frm, "blUpDateDBIDUpdateInfo", 1)))
                Assert.Equal(14L, TestDb.Scalar("SELECT LENGTH(PATIENT_UP_DATE) FROM POCT_ID_RENEWAL_INF WHERE SERIAL_NO = '--------------------'"))
            Finally
                frm.Close()
                frm.Dispose()
            End Try

            TestDb.Exec("UPDATE INF_MASTER SET PATIENT_INFO_LINK = '1'; UPDATE INF_KARTE_OPTION SET KARTE_OPTION = '1';")
            TestDb.Exec("INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME, USER_KANANAME, USER_TYPE, LAST_ACCESS_DATETIME) VALUES ('N900', 'Ehr Nurse', 'EHR', '3', '20261201080000');", TestDb.KartePath)
            WithForm(New FormSubMeasUserMaster, Sub(master)
                CType(Member(master, "txtMeasUserId"), TextBox).Text = "N900"
                CallPrivate(master, "txtMeasUserId_Leave", Nothing, EventArgs.Empty)
                Assert.Equal("Ehr Nurse", CType(Member(master, "txtMeasUserName"), TextBox).Text)
            End Sub)
        End Using
    End Sub

    ' Job 11: the meter session reads glucose records (first and second half of each) until the meter's NAK,
    ' checks each record's HCP and patient against the meter's lists, and writes the next numbered .DAT file.
    <Fact>
    Public Sub MeterSession_ReadsRecordsIntoNextDatFile()
        NewDb()
        SeedOrders()
        TestDb.Exec("INSERT INTO METER_POCT_UNAME (SERIAL_NO, USER_ID) VALUES ('GT0001', 'N001');" &
                    "INSERT INTO METER_POCT_PNAME (SERIAL_NO, SYNC_ID) VALUES ('GT0001', 'P001');")
        Dim folder As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "BGHid") & "/"
        TestDb.SetConfig("SMBG.config", "poct", "BGHidPath", folder)
        Directory.CreateDirectory(folder)
        File.WriteAllText(folder & "000007.DAT", "")
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                Dim task As ClassMainFormTask = MeterTask(frm)
                ' Product code, then the 20-character serial field (MainForm reads its last 12 characters).
                Dim header As String = "GT-1820" & "GT0001".PadLeft(20) & "0100"
                SetMember(task, "strHeaderInfo", header)
                SetMember(task, "lngMeasLastSeqNo", -1L)
                SetMember(task, "intTaskState", 6)
                ' First half: date/time and value up to position 29, patient ID length and ID, sequence number
                ' at 48-52 (its last digit is the first of the HCP ID length); second half: the HCP ID.
                Dim firstHalf As String = "20261214080501230000000000000" & "04" & "P001           " & "0" & "0001"
                Dim secondHalf As String = "04" & "N001           " & "LOT1         "
                task.EventOnRecv(Report(firstHalf), True)
                task.EventOnRecv(Report(secondHalf), True)
                Assert.Equal(6, Member(task, "intTaskState"))
                task.EventOnRecv(Report(ChrW(21)), True)
                Assert.Equal(14, Member(task, "intTaskState"))
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
        Dim lines() As String = File.ReadAllLines(folder & "000008.DAT")
        Assert.Equal(2, lines.Length)
        Assert.Equal("GT-1820" & "GT0001".PadLeft(20) & "0100", lines(0))
        Assert.Equal("20261214080501230000000000000" & "04P001           00001" & "04N001           LOT1         " & "OKOK", lines(1))
    End Sub

    Private Shared Function Report(ByVal text As String) As Byte()
        Dim buffer(64) As Byte
        Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(text)
        Array.Copy(b, 0, buffer, 1, Math.Min(b.Length, 64))
        Return buffer
    End Function

    ' Job 5: the staff master adds, edits and deletes a staff member, and the CSV export reads back by the import.
    <Fact>
    Public Sub StaffMaster_AddEditDelete_AndCsvRoundTrip()
        NewDb()
        Using answers As New Answerer
            WithForm(New FormSubMeasUserMaster, Sub(frm)
                CType(Member(frm, "txtMeasUserId"), TextBox).Text = "N001"
                CType(Member(frm, "txtMeasUserName"), TextBox).Text = "Nurse One"
                CType(Member(frm, "cmbUserType"), ComboBox).SelectedIndex = 0
                Click(frm, "btnSave_Click")
                Assert.Equal("Nurse One", TestDb.Scalar("SELECT USER_NAME FROM INF_MEAS_USER WHERE USER_ID = 'N001'"))
                Assert.Equal(1, Grid(frm, "dgMeasUserList").RowCount)

                CType(Member(frm, "txtMeasUserName"), TextBox).Text = "Nurse Renamed"
                Click(frm, "btnSave_Click")
                Assert.Equal("Nurse Renamed", TestDb.Scalar("SELECT USER_NAME FROM INF_MEAS_USER WHERE USER_ID = 'N001'"))

                Dim csvFile As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "staff.csv")
                Dim errMsg As String = ""
                Assert.True(CALRITIX.CSV.MeasUserExport(csvFile, CType(Member(frm, "mclsInfMeasUserDao"), CALRITIX.Common.DataInfMeasUserDao), errMsg))

                Click(frm, "btnDelete_Click")
                Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_MEAS_USER"))

                Dim result As CALRITIX.CSV.ImportResult = New CALRITIX.CSV().MeasUserImport(csvFile, CType(Member(frm, "_db"), CALRITIX.Common.DBCommon))
                Assert.True(result.result)
                Assert.Equal(1, result.ReadCnt)
                Assert.Equal("Nurse Renamed", TestDb.Scalar("SELECT USER_NAME FROM INF_MEAS_USER WHERE USER_ID = 'N001'"))
            End Sub)
        End Using
    End Sub

    ' Close after a picked row: the edit is still guarded by a prompt (No keeps it), and with no edit the
    ' list closes at once, with no prompt and no SelectionChanged on the cleared grid.
    <Fact>
    Public Sub StaffMaster_CloseAfterPickedRow()
        NewDb()
        TestDb.Exec("INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME, USER_TYPE) VALUES ('N001', 'Nurse One', '2'), ('N002', 'Nurse Two', '2')")
        Using answers As New Answerer With {.Answer = DialogResult.No}, frm As New FormSubMeasUserMaster
            frm.Show()
            Application.DoEvents()
            Grid(frm, "dgMeasUserList").CurrentCell = Grid(frm, "dgMeasUserList").Item(1, 1)
            Dim name As TextBox = CType(Member(frm, "txtMeasUserName"), TextBox)
            Dim picked As String = name.Text
            Assert.Contains(picked, {"Nurse One", "Nurse Two"})

            name.Text = "Edited"
            Click(frm, "btnClose_Click")
            Assert.Equal(1, answers.Texts.Count)
            Assert.False(frm.IsDisposed)
            Assert.Equal("Edited", name.Text)

            name.Text = picked
            Click(frm, "btnClose_Click")
            Assert.Equal(1, answers.Texts.Count)
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    ' Rule: the meter ID conversion pads a short ID with zeros and keeps the rightmost digits of a long one;
    ' switched off, it leaves the ID as it is.
    <Fact>
    Public Sub IdConversion_PadsOrKeepsRightmostDigits()
        Using answers As New Answerer
            Dim conv As New IDConvertr
            conv.setprm("1", "8", "1", "4", "0", "", "1", "6")
            Assert.Equal("00001234", conv.ConvertWritePatientId("1234"))
            Assert.Equal("34567890", conv.ConvertWritePatientId("1234567890"))
            Assert.Equal("1234", conv.ConvertReadPatientId("00001234"))
            Assert.Equal("0012", conv.ConvertReadPatientId("12"))
            Assert.Equal("N1", conv.ConvertWriteMeasId("N1"))
            Assert.Equal("0000N1", conv.ConvertReadMeasId("N1"))
        End Using
    End Sub

    ' Rule: the staff CSV import skips the export's header row, registers complete rows and counts a row
    ' without a required field or with too few fields as a field error; an unreadable file fails the import.
    <Fact>
    Public Sub StaffCsvImport_ChecksRows()
        NewDb()
        Dim folder As String = Path.GetDirectoryName(TestDb.DbPath)
        Dim csvFile As String = Path.Combine(folder, "import.csv")
        File.WriteAllLines(csvFile, {
            """HCP ID"",""HCP name"",""Staff category"",""Last use date"",""Use start date"",""Expiration date"",""Update date""",
            """N010"",""Nurse Ten"",""2"",""20261201080000"",""20260101"",""20301231"",""20261201""",
            """N011"",""No Start"",""2"","""","""",""20301231"",""20261201""",
            """N012"",""Short"""}, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim db As New CALRITIX.Common.DBCommon
        db.Connect()
        Try
            Dim result As CALRITIX.CSV.ImportResult = New CALRITIX.CSV().MeasUserImport(csvFile, db)
            Assert.True(result.result)
            Assert.Equal(3, result.TargetCnt)
            Assert.Equal(1, result.ReadCnt)
            Assert.Equal(2, result.FildErrCnt)
            Assert.Equal("Nurse Ten", TestDb.Scalar("SELECT USER_NAME FROM INF_MEAS_USER WHERE USER_ID = 'N010'"))
            Assert.False(New CALRITIX.CSV().MeasUserImport(Path.Combine(folder, "missing.csv"), db).result)
        Finally
            db.Disconnect()
        End Try
    End Sub

    ' Error paths of the meter screens: a NAK ends the settings read, a meter that stops answering times out,
    ' and a NAK ends the error-log read with nothing saved.
    <Fact>
    Public Sub MeterScreens_NakAndTimeout()
        NewDb()
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                ConnectMeter(frm, "GT0001", "0.66")
                Click(frm, "lblBtnSetting_Click")
                Dim setting As FormSetParam = CType(Member(frm, "sFormSetCtrl"), FormSetParam)
                Dim status As Label = CType(Member(setting, "lblStatus"), Label)
                CallPrivate(setting, "StartRead", 1)
                MeterAnswers(frm, ChrW(21))
                Assert.Equal("Communication is abnormal.", status.Text)
                Assert.True(CType(Member(setting, "grpMeter"), GroupBox).Enabled)

                CallPrivate(setting, "StartRead", 1)
                For i As Integer = 1 To CInt(Member(GetType(FormSetParam), "RECV_TIMEOUT"))
                    CallPrivate(frm, "TimeOut")
                Next
                Assert.StartsWith("Reading settings", status.Text)
                CallPrivate(frm, "TimeOut")
                Assert.Equal("Communication is abnormal.", status.Text)
                setting.Close()
                Application.DoEvents()

                CallPrivate(frm, "MyBtnGetMeterErrorLog_ButtonClick")
                Dim errLog As FormGetMeterErrorLog = CType(Member(frm, "sFormGetErrLog"), FormGetMeterErrorLog)
                CallPrivate(errLog, "StartGetLog", 1)
                MeterAnswers(frm, ChrW(21))
                Assert.Equal("Communication is abnormal.", CType(Member(errLog, "lblStatus"), Label).Text)
                Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_POCT_ERROR_LOG"))
                errLog.Close()
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Rule: a staff name with double quotes is exported as valid CSV and reads back unchanged.
    <Fact>
    Public Sub StaffCsv_NameWithQuotes_RoundTrips()
        NewDb()
        TestDb.Exec("INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME, USER_TYPE, LAST_ACCESS_DATETIME, USE_START_DATE, USE_END_DATE, UPDATE_DATE) VALUES ('N001', 'Ann ""Nan"" Lee', '2', '20261201080000', '20260101', '20301231', '20261201')")
        Dim csvFile As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "quoted.csv")
        Dim db As New CALRITIX.Common.DBCommon
        db.Connect()
        Try
            Dim dao As New CALRITIX.Common.DataInfMeasUserDao(db)
            dao.Load()
            Dim errMsg As String = ""
            Assert.True(CALRITIX.CSV.MeasUserExport(csvFile, dao, errMsg))
            TestDb.Exec("DELETE FROM INF_MEAS_USER")
            Dim result As CALRITIX.CSV.ImportResult = New CALRITIX.CSV().MeasUserImport(csvFile, db)
            Assert.True(result.result)
            Assert.Equal(1, result.ReadCnt)
            Assert.Equal("Ann ""Nan"" Lee", TestDb.Scalar("SELECT USER_NAME FROM INF_MEAS_USER WHERE USER_ID = 'N001'"))
        Finally
            db.Disconnect()
        End Try
    End Sub

    ' Rule: the results CSV written over an existing file replaces it (one header, one row).
    <Fact>
    Public Sub MeasResults_CsvReplacesExistingFile()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            WithListForm(New FormSubMeasResultList, Sub(frm)
                Click(frm, "btnSearch_Click")
                Dim csvFile As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "results.csv")
                Assert.True(CBool(CallPrivate(frm, "OutputCsv", csvFile)))
                Assert.True(CBool(CallPrivate(frm, "OutputCsv", csvFile)))
                Assert.Equal(2, File.ReadAllLines(csvFile).Length)
            End Sub)
        End Using
    End Sub

    ' Rule: when the resend's exporter (MeasExport2.exe, not in these files) ends with its file in the unsent
    ' folder, the results list takes grid clicks again.
    <Fact>
    Public Sub MeasResults_ResendLeftInUnsentFolder_TakesClicksAgain()
        NewDb()
        SeedOrders()
        Using answers As New Answerer
            WithListForm(New FormSubMeasResultList, Sub(frm)
                Click(frm, "btnSearch_Click")
                Dim unsent As String = Path.Combine(Path.GetDirectoryName(TestDb.DbPath), "PoctUnsend")
                Directory.CreateDirectory(unsent)
                ' As the resend click and CsvExportOmron leave them once the exporter has started.
                SetMember(frm, "p_PoctUnsendDir", unsent)
                SetMember(frm, "p_UnSendFileCount", 0)
                SetMember(frm, "IsCsvExport", True)
                File.WriteAllText(Path.Combine(unsent, "GDATA_1.csv"), "")
                CallPrivate(frm, "p_MeasExportExited", Nothing, EventArgs.Empty)
                Assert.Contains("File is output to unsent folder.", answers.Texts.Last())
                Assert.False(CBool(Member(frm, "IsCsvExport")))
            End Sub)
        End Using
    End Sub

    ' Rule: a reading for an order number whose row on that date is completed, while another date is
    ' still open, is matched to the open order on the other date.
    <Fact>
    Public Sub OrderEntry_CompletedOnDateOpenElsewhere()
        NewDb()
        TestDb.Exec("INSERT INTO DATA_ORDER VALUES ('O009', '20261201', 'P001', '1', '1', '1', '202612010800', '1', '');" &
                    "INSERT INTO DATA_ORDER VALUES ('O009', '20261202', 'P001', '1', '1', '0', '202612020800', '1', '');")
        Dim db As New CALRITIX.Common.DBCommon
        db.Connect()
        Try
            Dim dao As New CALRITIX.Common.DataOrderDao(db)
            Assert.Equal(CALRITIX.Common.DataOrderDao.OrderEntryDiv.OrderNo_Complete_NG_Aru, dao.GetOrderEntryDiv("O009", "20261201"))
            Assert.Equal(CALRITIX.Common.DataOrderDao.OrderEntryDiv.OrderNoDate_Complete_NG, dao.GetOrderEntryDiv("O009", "20261202"))
        Finally
            db.Disconnect()
        End Try
    End Sub

    ' Rule: the meter's normal and administrator password retain times are shown each in its own field.
    <Fact>
    Public Sub MeterSettings_ReadShowsBothPasswordRetainTimes()
        NewDb()
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                ConnectMeter(frm, "GT0001", "1.00")
                Click(frm, "lblBtnSetting_Click")
                Dim setting As FormSetParam = CType(Member(frm, "sFormSetCtrl"), FormSetParam)
                CallPrivate(setting, "StartRead", 1)
                Dim readTable As IDictionary = CType(Member(GetType(MainForm).Assembly.GetType("CALRITIX.DefineMeterSettings"), "MeterSettingInfoTableA"), IDictionary)
                For Each key As Integer In CType(Member(setting, "lstReadKey"), List(Of Integer))
                    Dim length As Integer = CInt(Member(readTable(key), "intRecvLen"))
                    Select Case key
                        Case 20 : MeterAnswers(frm, ("0000000015").PadRight(length, "0"c))   ' normal retain time at 9-10
                        Case 21 : MeterAnswers(frm, ("0000000030").PadRight(length, "0"c))   ' administrator retain time at 9-10
                        Case Else : MeterAnswers(frm, New String("0"c, length))
                    End Select
                Next
                Dim dg As DataGridView = Grid(setting, "dgSetting")
                Dim values As Dictionary(Of String, String) = dg.Rows.Cast(Of DataGridViewRow)().GroupBy(Function(r) CStr(r.Cells(0).Value)).ToDictionary(Function(g) g.Key, Function(g) CStr(g.First().Cells(1).Value))
                Assert.Equal("15", values("nudPassWdNormalKeepingTime"))
                Assert.Equal("30", values("nudPassWdAdminKeepingTime"))
                setting.Close()
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Rule: Register takes the reading of the ticked row also after the list was sorted; a reading without a
    ' time zone is saved under the patient's time zone for its time (12:05 is zone 3, 11:00 to 13:00).
    <Fact>
    Public Sub Unregistered_SortedList_RegistTakesTheTickedReading()
        NewDb()
        SeedOrders()
        TestDb.Exec("INSERT INTO DATA_ORDER VALUES ('O003', '" & TODAY & "', 'P001', '1', '3', '0', '" & TODAY & "1200', '1', '');" &
                    "INSERT INTO DATA_ORDER_UNREGIST (TERM_ID, PRODUCT_CD, SERIAL_NO, ORDER_NO, PATIENT_ID, MEAS_USERID, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, HL_FLG, MARK, MEAS_TZ, CAUSE_FLG, SENSOR_LOTNO, HOST_SEND_FLG, ORDER_DATE) " &
                    "VALUES ('" & TERM & "', 'GT-1820', 'GT0001', 'O003', 'P001', 'N001', '" & TODAY & "', '1205', '0000000003', 77, '', '0', '', '', 'LOT1', '1', '" & TODAY & "');")
        Using answers As New Answerer
            WithListForm(New FormSubUnregistList, Sub(frm)
                Dim dg As DataGridView = Grid(frm, "dgUnregistList")
                Click(frm, "btnSearch_Click")
                Assert.Equal(2, dg.RowCount)
                dg.Sort(dg.Columns("colMeasTime"), System.ComponentModel.ListSortDirection.Descending)
                Assert.Equal("O003", dg.Item("colOrderNo", 0).Value)
                dg.Item("colSelect", 0).Value = True
                Click(frm, "btnRegist_Click")
                Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_HINKAI WHERE ORDER_NO = 'O003' AND GLUCOSE = 77 AND MEAS_TIME = '1205'"))
                Assert.Equal("3", CStr(TestDb.Scalar("SELECT SAVE_TZ FROM DATA_HINKAI WHERE ORDER_NO = 'O003'")))
                Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_HINKAI WHERE ORDER_NO = 'O002'"))
                Assert.Equal("O002", TestDb.Scalar("SELECT ORDER_NO FROM DATA_ORDER_UNREGIST"))
            End Sub)
        End Using
    End Sub

    ' Rule: for an order number with no record the detail opens empty, and its history and log buttons do nothing.
    <Fact>
    Public Sub Orders_DetailWithoutRecord_HistoryButtonsDoNothing()
        NewDb()
        Using answers As New Answerer
            Dim db As New CALRITIX.Common.DBCommon
            db.Connect()
            Try
                WithForm(New FormSubOrderDetail(db) With {.OrderNo = "O999", .OrderDate = TODAY}, Sub(frm)
                    Click(frm, "btnDataOrderRireki_Click")
                    Click(frm, "btnDataHinkaiLog_Click")
                    Assert.Empty(Application.OpenForms.OfType(Of FormSubDataOrderRireki)())
                End Sub)
            Finally
                db.Disconnect()
            End Try
        End Using
    End Sub

    ' Rule: a patient without a limits row goes to the meters' patient list with the default limits (70, 180).
    <Fact>
    Public Sub ListSync_PatientWithoutLimits_TakesTheDefaults()
        NewDb()
        SeedOrders()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI, NAME_KANA, BYOTO_CODE) VALUES ('P002', 'Jiro', 'Jiro', 'JIRO', 'W1');")
        Using answers As New Answerer
            Dim frm As MainForm = NewMainForm()
            Try
                Assert.True(frm.blUpdateSyncPInfo(""))
                Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM WORK_POCT_PNAME_SYNC WHERE SYNC_ID = 'P002' AND BYOTO_ID = '-1' AND TARGET_LOWER_LIMIT = 70 AND TARGET_UPPER_LIMIT = 180"))
            Finally
                frm.Close()
                frm.Dispose()
            End Try
        End Using
    End Sub

    ' Rule: a conversion switched on without a digit count is switched off, so the ID stays as it is; the
    ' directions with a digit count still convert.
    <Fact>
    Public Sub IdConversion_WithoutDigitCount_LeavesTheId()
        Using answers As New Answerer
            Dim conv As New IDConvertr
            conv.setprm("1", "", "1", "4", "0", "", "0", "")
            Assert.Equal("1234", conv.ConvertWritePatientId("1234"))
            Assert.Equal("0012", conv.ConvertReadPatientId("12"))
        End Using
    End Sub

    ' Rule: a setting asked for while a meter is read waits for that read only: no new read is granted
    ' meanwhile, and once the setting ends reads are granted again.
    <Fact>
    Public Sub MainMode_SettingAskedDuringRead_HoldsOffNewReads()
        Dim mode As New MainModeControl
        Assert.True(CBool(CallPrivate(mode, "blReqDataRecv")))
        Assert.False(CBool(CallPrivate(mode, "blReqSetting")))
        Assert.False(CBool(CallPrivate(mode, "blReqDataRecv")))
        CallPrivate(mode, "EndDataRecv")
        Assert.True(CBool(CallPrivate(mode, "blReqSetting")))
        CallPrivate(mode, "EndSetting")
        Assert.True(CBool(CallPrivate(mode, "blReqDataRecv")))
    End Sub

    ' Rule: text is wrapped to the width; a character wider than the width takes a line of its own.
    <Fact>
    Public Sub ImageText_CharacterWiderThanWidth_TakesALine()
        Using bmp As New Drawing.Bitmap(10, 10), g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp), f As New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 20)
            Dim text As String = MyCommon.AdjustImageString("WW", g, f, 1)
            Assert.Equal("W" & vbCrLf & "W", text.TrimEnd())
        End Using
    End Sub

    ' Rule: an order lookup that cannot reach the database is not read as "no order", so the
    ' other-date alert and the registered state are not silently lost.
    <Fact>
    Public Sub OrderLookups_UnreachableDatabase_AreNotReadAsNoOrder()
        Dim unreachable As New CALRITIX.Common.DataOrderDao(New CALRITIX.Common.DBCommon)
        Assert.ThrowsAny(Of Exception)(Function() unreachable.IsExistsAlertOtherMeasDate("O009", "20261202"))
        Assert.ThrowsAny(Of Exception)(Function() unreachable.IsExistsKey("O009", "20261202"))
    End Sub

End Class
