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
                    "INSERT INTO INF_KARTE_OPTION (TERM_ID, KNJ_DBPATH, KNJ_TBL_NAME, KNJ_DBTYPE, KARTE_OPTION, CSV_OUTPUT_FLG2) VALUES ('" & TERM & "', '" & TestDb.KartePath & "', 'PATIENT_INFO', '0', '0', '1');" &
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
                frm.Close()
                frm.Dispose()
                Application.DoEvents()
            End Try
        End Using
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

End Class
