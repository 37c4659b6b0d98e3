Imports Xunit
Imports Pm = PrintMng

''' <summary>
''' 014_PrintMng (PrintMng.exe P|D groupSeq ReportId): each report's data path under Mono (WPF doesn't run
''' here). Rows are staged the way the report's caller writes them, the report's own loader reads them, the
''' names and values its rows show come from the DAOs and helpers the rows call, and the close path
''' (MainWindow_Closed) deletes exactly that group.
''' </summary>
Public Class PrintMngTests
    Implements IDisposable

    ''' <summary>
    ''' One connection serves the whole test. Every DAO gets it through Dao(Of T), so the loaders
    ''' read exactly the rows staged through TestDb.
    ''' </summary>
    Private ReadOnly Db As Pm.Common.DBCommon
    ''' <summary>
    ''' Rows are staged under this machine's name because the loaders, the environment lookup and
    ''' the deletes all select by terminal ID.
    ''' </summary>
    Private ReadOnly Term As String = Environment.MachineName

    Public Sub New()
        TestDb.Create()
        Db = New Pm.Common.DBCommon
        Db.Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
    End Sub

    ''' <summary>A DAO on the test connection (PrintMng's own DAOs otherwise take My.Application.DB).</summary>
    Private Function Dao(Of T As {Pm.Common.BaseDao, New})() As T
        ' The New constraint lets this build any BaseDao subclass. Setting DB afterwards points
        ' the DAO at the test connection.
        Dim d As New T
        d.DB = Db
        Return d
    End Function

    ''' <summary>The close path: the group's rows go, another group's and another terminal's stay.</summary>
    Private Sub AssertClosedGroup(ByVal table As String, ByVal delete As Action(Of String, String))
        ' Deletes group 5 of this terminal through the report's own delete, then checks that none
        ' of those rows remain. Exactly two rows must be left: the group-6 copy and the other
        ' terminal's copy written by Stage.
        delete(Term, "5")
        Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM " & table & " WHERE TERM_ID = '" & Term & "' AND GROUP_SEQ = 5"))
        Assert.Equal(2L, TestDb.Scalar("SELECT COUNT(*) FROM " & table))
    End Sub

    ''' <summary>Group 5 of this terminal gets the rows; group 6 and another terminal's group 5 get one each.</summary>
    Private Sub Stage(ByVal table As String, ByVal columns As String, ByVal ParamArray group5Rows As String())
        ' DATA_SEQ counts up from 0 in the order the rows are given, so a loader that returns a
        ' different order is sorting on other columns.
        Dim seq As Integer = 0
        For Each values As String In group5Rows
            TestDb.Exec("INSERT INTO " & table & " (TERM_ID, GROUP_SEQ, DATA_SEQ, " & columns & ") VALUES ('" & Term & "', 5, " & seq & ", " & values & ")")
            seq += 1
        Next
        ' The decoy rows copy the first group-5 row's values. A loader or delete that ignored
        ' GROUP_SEQ or TERM_ID would pick them up and change the counts.
        TestDb.Exec("INSERT INTO " & table & " (TERM_ID, GROUP_SEQ, DATA_SEQ, " & columns & ") VALUES ('" & Term & "', 6, 0, " & group5Rows(0) & ")")
        TestDb.Exec("INSERT INTO " & table & " (TERM_ID, GROUP_SEQ, DATA_SEQ, " & columns & ") VALUES ('OTHER-PC', 5, 0, " & group5Rows(0) & ")")
    End Sub

    <Fact>
    Public Sub Start_ReadsThisTerminalsPrinterAndTheMaster()
        ' MainWindow.New: the first INF_MASTER row and this machine's INF_ENVIRONMENT row (printer, copies).
        TestDb.Exec("INSERT INTO INF_ENVIRONMENT (TERM_ID, PRINTER_NAME, PRINT_COUNT) VALUES ('OTHER-PC', 'Other printer', '3');" &
                    "INSERT INTO INF_ENVIRONMENT (TERM_ID, PRINTER_NAME) VALUES ('" & Term & "', 'Ward printer')")
        Dim env As Pm.Common.DataEnvironmentDao = Dao(Of Pm.Common.DataEnvironmentDao)()
        ' Only this terminal's row is loaded, even though another terminal's row with its own
        ' printer and copy count was inserted first.
        env.LoadByTermId(Term)
        Assert.Equal("Ward printer", env.GetRecord(0).PrintName)
        ' No PRINT_COUNT was inserted for this terminal, yet the record reads "1".
        Assert.Equal("1", env.GetRecord(0).PrintCount)

        Using master As New Pm.Common.DataMasterDao(Db)
            ' DataMasterDao takes the connection in its constructor rather than through DB. After
            ' Load, only the presence of a first master row is checked.
            master.Load()
            Assert.NotNull(master.DataMasters(0))
        End Using

    End Sub

    <Fact>
    Public Sub R001_MeasurementResults_RowsByMeter_NamesMmolAndClose()
        ' 011 FormSubMeasResultList.Printout: one row per listed reading, SEND_TARGET_FLG empty.
        Const cols As String = "SERIAL_NO, MEAS_SEQ, PATIENT_ID, MEAS_DAY, MEAS_TIME, SAVE_TZ, GLUCOSE, HOSTSEND_FLG, HL_FLG, MARK, CAUSE_FLG, MEAS_USERID, SENSOR_LOTNO, SEND_TARGET_FLG"
        ' M2's reading is staged first and so gets DATA_SEQ 0; M1's gets 1.
        Stage("DATA_POCT_RPT_001", cols,
              "'M2', '7', '1234', '20240105', '0830', '1', '180', '0', 'H', '0', '1', 'U1', 'LOT1', ''",
              "'M1', '3', '1234', '20240106', '1200', '0', '90', '1', 'L', '2', '', 'U1', 'LOT2', ''")
        TestDb.Exec("UPDATE INF_MASTER SET ID_MAX_LENGTH = '8', ID_ZERO_PADDING_ENTRY = '1';" &
                    "INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, BYOTO_CODE) VALUES ('00001234', 'Hanako Sato', 'W1');" &
                    "INSERT INTO INF_POCT_BYOTO (BYOTO_ID, BYOTO_NAME, KEY_WORD1) VALUES ('001', 'Ward A', 'W1');" &
                    "INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME) VALUES ('U1', 'Nurse One');" &
                    "INSERT INTO INF_CAUSE (SERIAL_NO, HL_DIV, CAUSE_ID, CAUSE_NAME) VALUES ('0000', 'H', '1', 'After meal')")

        Dim rpt As Pm.Common.DataPoctRpt001Dao = Dao(Of Pm.Common.DataPoctRpt001Dao)()
        rpt.Loadbyp(Term, "5")
        ' Loadbyp returns M1 before M2, the reverse of DATA_SEQ order.
        Assert.Equal({"M1", "M2"}, rpt.DataPoctRpt001s.Select(Function(r) r.SerialNo))
        ' Index 1 is therefore M2's reading, for stored patient ID '1234'.
        Dim row As Pm.Common.DataPoctRpt001Dao.DataPoctRpt001 = rpt.DataPoctRpt001s(1)

        ' What R001Row shows for it.
        Dim master As New Pm.Common.DataMasterDao(Db)
        master.Load()
        ' The stored '1234' is padded to the master's ID length of 8, which is how it finds the
        ' patient stored as 00001234.
        Dim patientId As String = Pm.Common.Text.GetZeroEntryPatientId(row.PatientId, master.DataMasters(0))
        Assert.Equal("Hanako Sato", Dao(Of Pm.Common.DataPatientDao)().GetPatientName(patientId))
        ' The eight-digit day gets slashes and the four-digit time a colon.
        Assert.Equal("2024/01/05 08:30", Pm.Common.Text.GetDateByDigit8(row.MeasDay) & " " & Pm.Common.Text.GetFormatTime(row.MeasTime))
        Assert.Equal("Before breakfast", Pm.Common.DataTimeZoneDao.GetTimezoneNameByID(CInt(row.SaveTz)))
        ' The unit flag is not 1, so the value is shown converted: 180 shows as 10.0, a factor of
        ' 18 that holds for every conversion in these tests.
        Assert.NotEqual("1", master.DataMasters(0).UnitFlg)
        Assert.Equal("10.0", Pm.Common.MathCalc.GetTransValuemmolDisp(row.Glucose))
        Dim cause As Pm.Common.DataInfCauseDao = Dao(Of Pm.Common.DataInfCauseDao)()
        cause.Load()
        ' The cause is found from the meter's serial, the glucose value and the cause flag. The
        ' matching INF_CAUSE row is keyed by serial '0000' with H_DIV 'H' and ID '1', not by M2.
        Assert.Equal("After meal", cause.GetCauseName(row.SerialNo, row.Glucose, row.CauseFlg))
        ' The ward is reached through the patient: the patient's BYOTO_CODE 'W1' matches the
        ' ward's KEY_WORD1, not its BYOTO_ID '001'.
        Assert.Equal("Ward A", Dao(Of Pm.Common.InfPoctByotoDao)().GetByotoName(patientId))
        Assert.Equal("Nurse One", Dao(Of Pm.Common.DataMeasUserDao)().GetMeasUserName(row.MeasUserid))

        ' deletebyp takes the terminal and group, which is the shape AssertClosedGroup calls.
        AssertClosedGroup("DATA_POCT_RPT_001", AddressOf rpt.deletebyp)
    End Sub

    <Fact>
    Public Sub R002_MeasurementList_RowsByPatientThenTime()
        ' 013 POCTCommon.AutoPrint: HOSTSEND_FLG 0 for rows to send, 9 for the others.
        Const cols As String = "SERIAL_NO, MEAS_SEQ, PATIENT_ID, MEAS_DAY, MEAS_TIME, SAVE_TZ, GLUCOSE, HOSTSEND_FLG, HL_FLG, MARK, CAUSE_FLG, MEAS_USERID, SENSOR_LOTNO, SEND_TARGET_FLG"
        ' Three readings for two patients, staged with patient and time out of order. HOSTSEND_FLG
        ' is 0 or 9 as the caller writes it.
        Stage("DATA_POCT_RPT_001", cols,
              "'M1', '1', 'P2', '20240105', '0800', '1', '100', '0', '', '0', '', 'U1', 'L1', 'True'",
              "'M1', '2', 'P1', '20240105', '0900', '2', '110', '9', '', '0', '', 'U1', 'L1', 'False'",
              "'M2', '1', 'P1', '20240105', '0700', '1', '120', '0', '', '0', '', 'U1', 'L1', 'True'")
        Dim rpt As Pm.Common.DataPoctRpt001Dao = Dao(Of Pm.Common.DataPoctRpt001Dao)()
        rpt.LoadR002byp(Term, "5")
        ' LoadR002byp sorts by patient, then time: P1's earlier reading on M2 comes before its
        ' later one on M1, and P2 comes last.
        Assert.Equal({"P1 0700", "P1 0900", "P2 0800"}, rpt.DataPoctRpt001s.Select(Function(r) r.PatientId & " " & r.MeasTime))
        ' HostsendFlg is read back unchanged for each row, in the sorted order.
        Assert.Equal({"0", "9", "0"}, rpt.DataPoctRpt001s.Select(Function(r) r.HostsendFlg))
    End Sub

    <Fact>
    Public Sub R003_QcResults_NamesLimitsInMmolAndClose()
        ' 015 FrmQCMain.Printout: the QC rows of the list, the period as months (99: user-set).
        Const cols As String = "SET_BYOTO_ID, SET_TERM, START_DATE, END_DATE, SET_METER, BYOTO_ID, SERIAL_NO, MEAS_USERID, MEAS_DAY, MEAS_TIME, MEAS_VALUE, QC_PASS, CONT_MARK, TEMP_ERR_MARK, HL_FLG, SENSOR_LOTNO, REAGENT_LOTNO, QC_MEAS_SEQ, REAGENT_TYPE, UPPER_LIMIT, LOWER_LIMIT, REGENT_EXPRY_DATE, SENSOR_EXPRY_DATE"
        ' The first row's MEAS_TIME has six digits, hours, minutes and seconds. The two rows
        ' differ in every mark and reagent code, so each name mapping is checked.
        Stage("DATA_QC_RPT_001", cols,
              "'ALL', '1', '20240101', '20240131', 'ALL', '001', 'M1', 'U1', '20240110', '093015', 90, '0', '0', '1', '1', 'SLOT1234567', 'RLOT1', '5', '2', '126', '72', '20250101', '20250201'",
              "'ALL', '1', '20240101', '20240131', 'ALL', '001', 'M1', 'U1', '20240111', '101500', 150, '1', '1', '0', '0', 'SLOT1', 'RLOT1', '6', '3', '180', '144', '20250101', '20250201'")
        Dim rpt As Pm.Common.DataQcRpt001Dao = Dao(Of Pm.Common.DataQcRpt001Dao)()
        rpt.Loadbyp(Term, "5")
        Assert.Equal(2, rpt.ReCordCount())
        ' GetFormatTime6To4 in the next check drops the seconds, so the first row's 093015 shows
        ' as 09:30.
        Dim row As Pm.Common.DataQcRpt001Dao.DataQcRpt001 = rpt.DataQcRpt001s(0)

        ' R003Row's columns.
        Assert.Equal("2024/01/10 09:30", Pm.Common.Text.GetDateByDigit8(row.MeasDay) & " " & Pm.Common.Text.GetFormatTime6To4(row.MeasTime))
        ' The first row's codes: pass '0' reads G, control '0' reads R, temperature '1' reads ○,
        ' H/L '1' reads Hi and reagent '2' reads Normal.
        Assert.Equal({"G", "R", "○", "Hi", "Normal"},
                     {Pm.Common.DataQcRpt001Dao.GetQCPassName(row.QcPass), Pm.Common.DataQcRpt001Dao.GetContMarkName(row.ContMark),
                      Pm.Common.DataQcRpt001Dao.GetTempErrMarkName(row.TempErrMark), Pm.Common.DataQcRpt001Dao.GetHiLoFlgName(row.HlFlg),
                      Pm.Common.DataQcRpt001Dao.GetReagentTypeName(row.ReagentType)})
        ' The second row's codes: pass '1' reads NG, reagent '3' reads High, and control '1' and
        ' H/L '0' both read as empty.
        Assert.Equal({"NG", "", "", "High"},
                     {Pm.Common.DataQcRpt001Dao.GetQCPassName(rpt.DataQcRpt001s(1).QcPass), Pm.Common.DataQcRpt001Dao.GetContMarkName(rpt.DataQcRpt001s(1).ContMark),
                      Pm.Common.DataQcRpt001Dao.GetHiLoFlgName(rpt.DataQcRpt001s(1).HlFlg), Pm.Common.DataQcRpt001Dao.GetReagentTypeName(rpt.DataQcRpt001s(1).ReagentType)})
        ' A value of 90 and limits of 126 and 72 convert to 5.0, 7.0 and 4.0 mmol/L.
        Assert.Equal({"5.0", "7.0", "4.0"},
                     {Pm.Common.MathCalc.GetTransValuemmolDisp(row.MeasValue), Pm.Common.MathCalc.GetTransValuemmolDisp(row.UpperLimit),
                      Pm.Common.MathCalc.GetTransValuemmolDisp(row.LowerLimit)})

        AssertClosedGroup("DATA_QC_RPT_001", AddressOf rpt.deletebyp)
    End Sub

    <Fact>
    Public Sub R004_MeterErrors_LoadAndClose()
        Const cols As String = "SET_BYOTO_ID, SERIAL_NO, ERROR_ID, ERROR_INFO, ERROR_DATE"
        ' ERROR_DATE is staged as twelve digits, two-digit year through seconds.
        Stage("DATA_METER_RPT_002", cols, "'ALL', 'M1', 'E1', '00012', '240315093012'", "'ALL', 'M1', 'E2', '00001', '240316101500'")
        Dim rpt As Pm.Common.DataMeterRpt002Dao = Dao(Of Pm.Common.DataMeterRpt002Dao)()
        rpt.Loadbyp(Term, "5")
        ' Errors come back as E1 then E2, the same as DATA_SEQ order.
        Assert.Equal({"E1", "E2"}, rpt.DataMeterRpt002s.Select(Function(r) r.ErrorId))

        ' R004Row: number and text of an error from the master, also past a master row without a number.
        TestDb.Exec("INSERT INTO MST_POCT_ERROR (ERROR_ID, ERROR_EXPLANATION) VALUES ('01', 'No number');" &
                    "INSERT INTO MST_POCT_ERROR (ERROR_ID, ERROR_NO, ERROR_EXPLANATION) VALUES ('26', 'E-26', 'Sensor error')")
        Dim errs As Pm.Common.MstPoctErrorDao = Dao(Of Pm.Common.MstPoctErrorDao)()
        errs.Load()
        ' The lookups are reached by name with both public and non-public flags. GetTable is
        ' invoked after Load and before the two lookups.
        Dim bf As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        errs.GetType.GetMethod("GetTable", bf).Invoke(errs, Nothing)
        ' The three-digit '026' finds the master row stored as '26', even with the '01' row, which
        ' has no ERROR_NO, also present.
        Assert.Equal("E-26", errs.GetType.GetMethod("strGetErrorNo2", bf).Invoke(errs, {"026", "0"}))
        Assert.Equal("Sensor error", errs.GetType.GetMethod("strGetErrorExplanation2", bf).Invoke(errs, {"026", "0"}))

        AssertClosedGroup("DATA_METER_RPT_002", AddressOf rpt.deletebyp)
    End Sub

    <Fact>
    Public Sub R005_MeterUsage_PastMonthAndMonthlyCounts_AndClose()
        ' 011 FormSubMeterList.PrintOut: one row per listed meter, the ward and meter choice repeated.
        Stage("DATA_METER_RPT_001", "SET_BYOTO_ID, SET_TERM, BYOTO_ID, SERIAL_NO", "'ALL', '', '001', 'M1'", "'ALL', '', '002', 'M2'")
        ' Two meters are in group 5, and SET_TERM is empty.
        Dim rpt As Pm.Common.DataMeterRpt001Dao = Dao(Of Pm.Common.DataMeterRpt001Dao)()
        rpt.Loadbyp(Term, "5")
        Assert.Equal({"M1", "M2"}, rpt.DataMeterRpt001s.Select(Function(r) r.SerialNo))

        ' Readings of M1 (MEAS_DAY + MEAS_TIME is yyyyMMddHHmm): today, and on the first day of 2, 4 and
        ' 5 months back; one of another meter today. Errors: today and 2 months back.
        Dim firstOfMonth As Date = New Date(Now.Year, Now.Month, 1)
        ' Writes one reading for the given meter and day at 0000. Each call uses its own patient
        ' so the rows stay distinct.
        Dim reading = Sub(serial As String, day As Date, patient As String)
                          TestDb.Exec("INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE, BCRUNIT_SERIAL) VALUES ('" &
                                      patient & "', '" & day.ToString("yyyyMMdd") & "', '0000', 100, '" & serial & "')")
                      End Sub
        reading("M1", Today, "P1")
        ' Months back are counted from the first of the current month, so AddMonths always lands
        ' on a day that exists in the target month.
        reading("M1", firstOfMonth.AddMonths(-2), "P2")
        reading("M1", firstOfMonth.AddMonths(-4), "P3")
        reading("M1", firstOfMonth.AddMonths(-5), "P4")
        ' This reading is on another meter and must not count toward M1.
        reading("M2", Today, "P5")
        TestDb.Exec("INSERT INTO INF_POCT_ERROR_LOG (SERIAL_NO, ERROR_ID, ERROR_INFO, ERROR_DATE) VALUES ('M1', 'E1', '1', '" & Today.ToString("yyyyMMdd") & "0000');" &
                    "INSERT INTO INF_POCT_ERROR_LOG (SERIAL_NO, ERROR_ID, ERROR_INFO, ERROR_DATE) VALUES ('M1', 'E1', '1', '" & firstOfMonth.AddMonths(-2).ToString("yyyyMMdd") & "0000')")

        Dim a, b, c, d, e, f, errors As Integer
        ' GetDataCount fills six counters by reference from M1's readings only. The expected
        ' pattern follows from one reading today and one each at two, four and five months back.
        Pm.Common.MeterUseCount.GetDataCount(Dao(Of Pm.Common.DataHinkaiDao)(), "M1", a, b, c, d, e, f)
        Assert.Equal({1, 1, 0, 1, 0, 1}, {a, b, c, d, e, f})
        ' Of M1's two logged errors, one today and one two months back, the count comes out as 1.
        Pm.Common.MeterUseCount.GetErrorDataCount(Dao(Of Pm.Common.InfPoctErrorLogDao)(), "M1", errors)
        Assert.Equal(1, errors)

        AssertClosedGroup("DATA_METER_RPT_001", AddressOf rpt.deletebyp)
    End Sub

    <Fact>
    Public Sub R010_UnregisteredData_OrderStatusAndOtherDateAlert_AndClose()
        ' 011 FormSubUnregistList: the unregistered readings, ward as code, glucose as a number.
        Const cols As String = "SERIAL_NO, MEAS_SEQ, BYOTO_ID, ORDER_NO, ORDER_DATE, PATIENT_ID, USER_ID, MEAS_DAY, MEAS_TIME, SENSOR_LOTNO, MEAS_TZ, GLUCOSE, HOSTSEND_FLG, HL_FLG, MARK, CAUSE_FLG"
        ' Two unregistered readings: the first has order O1, and the second has no order date and
        ' an order missing from DATA_ORDER.
        Stage("DATA_UNREGIST_RPT_001", cols,
              "'M2', '4', 'ALL', 'O1', '20240105', 'P1', 'U1', '20240105', '0800', 'L1', '3', 216, '0', 'H', '0', ''",
              "'M1', '9', 'ALL', 'O2', '', 'P2', 'U1', '20240105', '0900', 'L1', '0', 72, '0', 'L', '2', ''")
        ' DATA_ORDER holds O1 under a different day from the reading's MEAS_DAY, which the alert
        ' check below depends on.
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID) VALUES ('O1', '20240104', 'P1')")
        Dim rpt As Pm.Common.DataUnregistRpt001Dao = Dao(Of Pm.Common.DataUnregistRpt001Dao)()
        rpt.Loadbyp(Term, "5")
        Assert.Equal({"M1", "M2"}, rpt.DataUnregistRpt001s.Select(Function(r) r.SerialNo))
        Dim row As Pm.Common.DataUnregistRpt001Dao.DataUnregistRpt001 = rpt.DataUnregistRpt001s(1)
        ' Glucose is numeric in this table, so CObj sends it through the object overload; 216
        ' shows as 12.0.
        Assert.Equal("12.0", Pm.Common.MathCalc.GetTransValuemmolDisp(CObj(row.Glucose)))
        ' MEAS_TZ 3 names the "Before lunch" zone, just as SAVE_TZ 1 named "Before breakfast" in
        ' R001.
        Assert.Equal("Before lunch", Pm.Common.DataTimeZoneDao.GetTimezoneNameByID(CInt(row.MeasTz)))

        ' R010Row: order status from a fresh lookup, pink when the order stands under another date.
        Dim orders As Pm.Common.DataOrderDao = Dao(Of Pm.Common.DataOrderDao)()
        ' Existence is checked against DATA_ORDER itself: O1 is there, while O2 appears only in
        ' the report table.
        Assert.True(orders.IsExistsOrderId(row.OrderNo))
        Assert.False(orders.IsExistsOrderId("O2"))
        Assert.Equal("Registered", Pm.Common.Text.GetOrderRegistName(Pm.Structures.OrderRegistDiv.Regist))
        ' The alert is raised for the reading's day because the order stands under another date;
        ' asked with the order's own date, it is not.
        Assert.True(orders.IsExistsAlertOtherMeasDate(row.OrderNo, row.MeasDay))
        Assert.False(orders.IsExistsAlertOtherMeasDate(row.OrderNo, "20240104"))
        ' A lookup that cannot reach the database does not read as "no order".
        Dim unreachable As New Pm.Common.DataOrderDao With {.DB = New Pm.Common.DBCommon}
        ' A DBCommon that was never connected makes both lookups throw rather than return False.
        Assert.ThrowsAny(Of Exception)(Function() unreachable.IsExistsOrderId(row.OrderNo))
        Assert.ThrowsAny(Of Exception)(Function() unreachable.IsExistsAlertOtherMeasDate(row.OrderNo, row.MeasDay))

        AssertClosedGroup("DATA_UNREGIST_RPT_001", AddressOf rpt.deletebyp)
    End Sub

    <Fact>
    Public Sub R011_ReceivedOrders_ByOrderNo_StatusNamesAndClose()
        ' 011 FormSubOrderList: the listed orders as stored.
        Const cols As String = "ORDER_NO, ORDER_DATE, PATIENT_ID, ORDER_STATUS, ORDER_TZ, REGIST_KBN, LAST_ACCESS_DATETIME, COMPLETE_STATUS, COMPLETE_DATETIME"
        Stage("DATA_ORDER_RPT_001", cols,
              "'O2', '20240105', 'P1', '3', '1', '1', '20240105083000', '1', '20240105090000'",
              "'O1', '20240106', 'P2', '1', '0', '0', '20240106070000', '0', ''")
        Dim rpt As Pm.Common.DataOrderRpt001Dao = Dao(Of Pm.Common.DataOrderRpt001Dao)()
        rpt.Loadbyp(Term, "5")
        Assert.Equal({"O1", "O2"}, rpt.Records.Select(Function(r) r.OrderNo))
        Dim row As Pm.Common.DataOrderRpt001Dao.Record = rpt.Records(1)
        ' R011Row's columns (status 3 is greyed as deleted).
        Assert.Equal({"Deleted", "Manual", "Complete", "2024/01/05 08:30:00"},
                     {Pm.Common.Text.GetOrderFlgName(CInt(row.OrderStatus)), Pm.Common.Text.GetOrderEntryTypeName(CInt(row.RegistKbn)),
                      Pm.Common.Text.GetOrderCompleteStatusName(CInt(row.CompleteStatus)), Pm.Common.Text.GetDateTimeByDigit14(row.LastAccessDatetime)})

        AssertClosedGroup("DATA_ORDER_RPT_001", AddressOf rpt.deletebyp)
    End Sub

    ''' <summary>QC results of three meters: M1 and M2 placed in wards, M3 in none; one deleted result.</summary>
    Private Sub StageQcResults()
        ' Writes one QC result with control mark '1', limits 130 and 70 and the given meter, day,
        ' value, reagent and deletion mark.
        Dim qc = Sub(serial As String, day As String, time As String, value As Integer, reagent As String, delMark As String)
                     TestDb.Exec("INSERT INTO DATA_QC (SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_VALUE, QC_PASS, CONT_MARK, DEL_MARK, TEMP_ERR_MARK, HL_FLG, MEAS_USERID, QC_MEAS_SEQ, REAGENT_TYPE, UPPER_LIMIT, LOWER_LIMIT, REGENT_EXPRY_DATE, SENSOR_EXPRY_DATE) VALUES ('" &
                                 serial & "', '" & day & "', '" & time & "', " & value & ", '0', '1', '" & delMark & "', '0', '0', 'U1', '1', '" & reagent & "', '130', '70', '20250101', '20250201')")
                 End Sub
        ' For M1: three undeleted reagent-1 results inside the period, one deleted, one with
        ' reagent 3, and one after the period.
        qc("M1", "20240110", "0900", 90, "1", "0")
        qc("M1", "20240111", "0900", 100, "1", "0")
        qc("M1", "20240112", "0900", 110, "1", "0")
        qc("M1", "20240113", "0900", 300, "1", "1")
        qc("M1", "20240114", "0900", 200, "3", "0")
        ' This result falls after the period that R013 staged, so the period filter must exclude
        ' it.
        qc("M1", "20240301", "0900", 500, "1", "0")
        qc("M2", "20240110", "0900", 54, "2", "0")
        qc("M3", "20240110", "0900", 99, "2", "0")
        ' M3 has no location row, and ward 002 has no ward row; these gaps produce the "not set"
        ' texts in R012.
        TestDb.Exec("INSERT INTO INF_POCT_METER_LOCATION (SERIAL_NO, BYOTO_ID, MACHINE_NAME) VALUES ('M1', '001', 'Meter 1');" &
                    "INSERT INTO INF_POCT_METER_LOCATION (SERIAL_NO, BYOTO_ID, MACHINE_NAME) VALUES ('M2', '002', 'Meter 2');" &
                    "INSERT INTO INF_POCT_BYOTO (BYOTO_ID, BYOTO_NAME) VALUES ('001', 'Ward A')")
    End Sub

    <Fact>
    Public Sub R012_QcList_MetersOfTheWardChoice_AndClose()
        ' 015 FrmQCGraph.Printout: one row, the ward and meter choice; the charts are image files.
        Stage("DATA_QC_RPT_002", "SET_BYOTO_ID, START_DATE, END_DATE, SET_METER, BYOTO_ID, SERIAL_NO", "'ALL', '20240101', '20240131', 'ALL', -2, ''")
        ' The report row carries the ward choice -2 as a number in BYOTO_ID, with SERIAL_NO empty.
        Dim rpt As Pm.Common.DataQcRpt002Dao = Dao(Of Pm.Common.DataQcRpt002Dao)()
        rpt.Loadbyp(Term, "5")
        Dim row As Pm.Common.DataQcRpt002Dao.Record = Assert.Single(rpt.Records)
        Assert.Equal(-2, row.ByotoId)

        StageQcResults()
        Dim qc As Pm.Common.DataQcDao = Dao(Of Pm.Common.DataQcDao)()
        ' "ALL": the meter count of the ward choice (-2 all wards: placed meters only).
        Dim serials As New ArrayList
        ' For ward -2, only meters with a location row are listed, so M3 is left out even though
        ' it has a QC result.
        Assert.Equal(CInt(Pm.Common.DataQcDao.ReturnCode.Success), qc.GetSerialNoOnlyList(CStr(row.ByotoId), serials))
        Assert.Equal({"M1", "M2"}, serials.Cast(Of String)())
        ' A single meter: its header text from the list of ward -9 (wards off: every meter).
        Dim texts As New ArrayList
        ' Ward -9 lists every meter with QC data, each with its ward and machine name, or a "not
        ' set" text when the location or ward row is missing.
        qc.GetSerialNoList("-9", texts)
        Assert.Equal({"M1 (Ward A, Meter 1)", "M2 (Ward not set, Meter 2)", "M3 (Ward not set, Meter not set)"}, texts.Cast(Of String)())
        ' An unknown ward returns NoRecord rather than Success with an empty list.
        Assert.Equal(CInt(Pm.Common.DataQcDao.ReturnCode.NoRecord), qc.GetSerialNoOnlyList("999", New ArrayList))

        AssertClosedGroup("DATA_QC_RPT_002", AddressOf rpt.deletebyp)
    End Sub

    <Fact>
    Public Sub R013_QcStatistics_AverageSdCvPerReagent_AndClose()
        ' 015 FrmQCAggregateData.Printout: one row, the period and the ward and meter choice.
        Stage("DATA_QC_RPT_003", "SET_BYOTO_ID, START_DATE, END_DATE, SET_METER, BYOTO_ID, SERIAL_NO", "'ALL', '20240101', '20240131', 'ALL', -2, ''")
        Dim rpt As Pm.Common.DataQcRpt003Dao = Dao(Of Pm.Common.DataQcRpt003Dao)()
        rpt.Loadbyp(Term, "5")
        Dim choice As Pm.Common.DataQcRpt003Dao.Record = Assert.Single(rpt.Records)

        ' UpdateReportData: the period's undeleted results (wards off: ward -9), sorted by meter and reagent.
        StageQcResults()
        Dim qc As Pm.Common.DataQcDao = Dao(Of Pm.Common.DataQcDao)()
        Dim ds As DataSet = Nothing
        ' The period comes from the report row and the ward is -9. On success, ds is filled with
        ' the matching QC rows.
        Assert.Equal(Pm.Common.DataQcDao.DB_RET_OK, qc.GetQCDataList("", "-9", choice.StartDate, choice.EndDate, ds, 5))
        Dim recs As New List(Of Pm.Common.DataQcDao.Record)
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim rec As New Pm.Common.DataQcDao.Record
            ' SetRecord copies a DataRow into a Record and derives its display fields, checked two
            ' lines down.
            qc.SetRecord(dr, rec)
            recs.Add(rec)
        Next
        ' The deleted 300 and the 500 from after the period are missing. Rows are ordered by
        ' meter, then reagent, then value as staged.
        Assert.Equal({"M1 1 90", "M1 1 100", "M1 1 110", "M1 3 200", "M2 2 54", "M3 2 99"},
                     recs.Select(Function(r) r.SerialNo & " " & r.ReagentType & " " & r.MeasValue))
        ' The first record's day and time are formatted with separators, reagent 1 reads "Low",
        ' and the expiry date is shown with slashes.
        Assert.Equal({"2024/01/10", "09:00", "Low", "2025/01/01"}, {recs(0).MeasDayConv, recs(0).MeasTimeConv, recs(0).ReagentTypeName, recs(0).ReagentExpiryDate})

        ' The Low reagent of M1: average, sample SD and CV, in mg/dL (one decimal) and in mmol/L.
        Dim low As List(Of Double) = recs.Where(Function(r) r.SerialNo = "M1" AndAlso r.ReagentType = Pm.Common.DataQcDao.ReagentType.LOW).Select(Function(r) CDbl(r.MeasValue)).ToList()
        ' The Low values of M1 are 90, 100 and 110, so the average is 100.
        Dim avg As Double = Pm.Common.MathCalc.GetAvgValue(low)
        Dim sd As Double = Pm.Common.MathCalc.GetSDValue(low.Count, low)
        ' Sample SD: squared deviations 100, 0 and 100 sum to 200, divided by n-1=2 gives 100,
        ' whose root is 10. CV is SD/average×100 = 10, and both are rounded to one decimal.
        Assert.Equal({100.0, 10.0, 10.0}, {avg, Pm.Common.MathCalc.ToHalfAdjust(sd, 1), Pm.Common.MathCalc.ToHalfAdjust(Pm.Common.MathCalc.GetCVValue(sd, avg), 1)})
        ' 100 mg/dL converts to 5.555…, kept as 5.6 with one decimal.
        Assert.Equal(5.6, Pm.Common.MathCalc.GetTransValuemmol(avg))

        ' The QC statistics report's group is removed on close just like the others.
        AssertClosedGroup("DATA_QC_RPT_003", AddressOf rpt.deletebyp)
    End Sub

End Class
