Imports Xunit
Imports Mtr = MeterSetting

''' <summary>
''' 007_MeterSetting: the meter settings editor's view-models and DAOs on the data stand-in; their WPF types
''' (Visibility, MessageBox) are the WPF stand-in's (stubs/Wpf). The windows (MainWindow, MeterSettingView and
''' the keypad TimeInputView) don't run here, so the jobs that end in a window are driven at the DAO calls they make.
''' </summary>
Public Class MeterSettingTests
    Implements IDisposable

    Private ReadOnly _db As Mtr.Common.DBCommon

    Public Sub New()
        TestDb.Create()
        _db = New Mtr.Common.DBCommon
        _db.Connect()
        WpfMessageBox.Take()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>A row as 003's SettingReader.UpdateDataBase writes it (the columns it leaves empty as '').</summary>
    Private Shared Sub AddReadRow(ByVal termId As String, ByVal serialNo As String)
        TestDb.Exec("INSERT INTO WORK_METER_SETUP (TERM_ID, SERIAL_NO, READ_DATETIME, WRITE_DATETIME, STATUS, PRODUCT_CODE, METER_DATE," &
                    " METER_TIME, TIME_DISP, UNIT_DISP, YYMM_DISP, BUZZER_VOLUME, AVERAGE_DISP, ALARM2_1, ALARM2_2, ALARM2_3, ALARM2_4," &
                    " ALARM2_5, GRAPH_DISP, TARGET_VAL_LOWER, NEW_SERIAL_NO) VALUES ('" & termId & "', '" & serialNo & "', '20250115083000'," &
                    " '', '0', 'GT-1820', '20250115', '0830', '1', '', '0', '1', '1', '10730', '00000', '11200', '00000', '02100', '', '1070', '')")
    End Sub

    ' Job 1: the row SettingReader wrote loads into the record the settings screen binds (Load), and its alarm
    ' codes into the alarm view-models.
    <Fact>
    Public Sub Load_ReadsTheReaderRow_AlarmCodesDecode()
        AddReadRow(Environment.MachineName, "S0001")
        Dim dao As New Mtr.Common.DataWorkMeterSetupDao(_db)
        dao.Load()
        Dim rec As Mtr.Common.DataWorkMeterSetupDao.WorkMeterSetup = dao.GetRecord()
        Assert.Equal({Environment.MachineName, "S0001", "20250115", "0830", "1", "0", "1", "1", "1070", "", ""},
                     {rec.TermId, rec.SerialNo, rec.MeterDate, rec.MeterTime, rec.TimeDisp, rec.YYMMDisp, rec.BuzzerVolume,
                      rec.AverageDisp, rec.TargetValLower, rec.GraphDisp, rec.MeterSetting1840_3})
        Assert.True(Mtr.Common.MathCalc.BitCalculate(rec.TimeDisp, "0001"))   ' 24H shown, as SetRecord reads it

        Dim alarm1 As New Mtr.AlarmSetViewModel(rec.Alarm2_1)
        Dim alarm2 As New Mtr.AlarmSetViewModel(rec.Alarm2_2)
        Assert.Equal({True, False}, {alarm1.AlarmSetModel.AlarmOn, alarm2.AlarmSetModel.AlarmOn})
        Assert.Equal("07:30", alarm1.AlarmSetModel.AlarmTime)
        ' Edits come back as the meter's code (DataUpdate); an alarm on without a time is flagged.
        alarm2.AlarmSetModel.AlarmOn = True
        alarm2.AlarmSetModel.AlarmTime = "21:45"
        Assert.Equal("12145", alarm2.AlarmSetModel.GetAlarmData)
        alarm2.AlarmSetModel.AlarmTime = "--:--"
        Assert.Equal("Please Set the alarm time", alarm2.AlarmSetModel.AlarmErrorMessage)
    End Sub

    ' Job 1's input checks: the screen's view-model (two MeterSettingModels reading the row) reports a low limit
    ' outside 10–120 through IDataErrorInfo, and Write stays off until the value passes.
    <Fact>
    Public Sub LowLimitOutOfRange_IsReportedByIDataErrorInfo_WriteOff()
        AddReadRow(Environment.MachineName, "S0001")
        Dim vm As New Mtr.MeterSettingViewModel
        Dim info As ComponentModel.IDataErrorInfo = vm.MeterInfo
        Assert.Equal("70", vm.MeterInfo.LowValue)

        vm.MeterInfo.LowValue = "121"
        Assert.Equal("Please input value 10 ～ 120.", info("LowValue"))
        Assert.False(vm.CmdWrite.CanExecute(Nothing))
        vm.MeterInfo.LowValue = "120"
        Assert.Null(info("LowValue"))
        Assert.True(vm.CmdWrite.CanExecute(Nothing))
        Assert.Empty(WpfMessageBox.Take())
    End Sub

    ' A typing slip (letters) in the low limit is reported like an out-of-range value, not thrown from IDataErrorInfo.
    <Fact>
    Public Sub LowLimitNotANumber_IsReported_WriteOff()
        AddReadRow(Environment.MachineName, "S0001")
        Dim vm As New Mtr.MeterSettingViewModel
        Dim info As ComponentModel.IDataErrorInfo = vm.MeterInfo

        vm.MeterInfo.LowValue = "7o"
        Assert.Equal("Please input value 10 ～ 120.", info("LowValue"))
        Assert.False(vm.CmdWrite.CanExecute(Nothing))
    End Sub

    ' Write stays on while an edit is pending, whichever field or alarm slot was touched last without a change.
    <Fact>
    Public Sub PendingEdit_TouchingAnotherFieldUnchanged_KeepsWriteOn()
        AddReadRow(Environment.MachineName, "S0001")
        Dim vm As New Mtr.MeterSettingViewModel
        Dim readDate As String = vm.MeterInfo.SetDate
        vm.MeterInfo.SetDate = "2025/01/16"
        Assert.True(vm.CmdWrite.CanExecute(Nothing))
        vm.MeterInfo.AlarmSetViewModel2.AlarmSetModel.AlarmOn = vm.MeterInfo.AlarmSetViewModel2.AlarmSetModel.AlarmOn
        Assert.True(vm.CmdWrite.CanExecute(Nothing))

        vm.MeterInfo.SetDate = readDate
        Assert.False(vm.CmdWrite.CanExecute(Nothing))
        vm.MeterInfo.AlarmSetViewModel1.AlarmSetModel.AlarmTime = "08:15"
        vm.MeterInfo.AlarmSetViewModel2.AlarmSetModel.AlarmOn = vm.MeterInfo.AlarmSetViewModel2.AlarmSetModel.AlarmOn
        Assert.True(vm.CmdWrite.CanExecute(Nothing))
        vm.MeterInfo.SetTime = vm.MeterInfo.SetTime
        Assert.True(vm.CmdWrite.CanExecute(Nothing))
        Assert.Empty(WpfMessageBox.Take())
    End Sub

    ' A row whose average code matches no option: Write's DataUpdate keeps the code, and picking an option is an edit.
    <Fact>
    Public Sub UnknownAverageCode_WriteKeepsIt_PickingOneIsAnEdit()
        AddReadRow(Environment.MachineName, "S0001")
        TestDb.Exec("UPDATE WORK_METER_SETUP SET AVERAGE_DISP = ''")
        Dim vm As New Mtr.MeterSettingViewModel
        Assert.Null(vm.MeterInfo.SelectedAvg)

        vm.MeterInfo.DataUpdate()
        Assert.Equal("", vm.MeterInfo.Record.AverageDisp)
        vm.MeterInfo.SelectedAvg = vm.MeterInfo.AvgList(0)
        Assert.True(vm.CmdWrite.CanExecute(Nothing))
        Assert.Empty(WpfMessageBox.Take())
    End Sub

    ' Job 2: Write stores the edited record (STATUS 1, as DataUpdate sets it) on its terminal and serial only.
    <Fact>
    Public Sub Write_UpdatesTheRowWithStatus1()
        AddReadRow(Environment.MachineName, "S0001")
        AddReadRow("OTHER-PC", "S0001")
        Dim dao As New Mtr.Common.DataWorkMeterSetupDao(_db)
        Dim rec As New Mtr.Common.DataWorkMeterSetupDao.WorkMeterSetup With {
            .TermId = Environment.MachineName, .SerialNo = "S0001", .Status = "1", .WriteDateTime = "20250201091500",
            .MeterDate = "20250201", .MeterTime = "0915", .TimeDisp = "0", .BuzzerVolume = "3", .AverageDisp = "4",
            .TargetValLower = "0080", .Alarm2_1 = "12145", .NewSerialNo = "S0002", .MeterSetting1840_3 = "01"}
        _db.BeginTransaction()
        dao.Update(rec)
        _db.CommitTransaction()

        Dim row As DataRow = TestDb.Table("SELECT * FROM WORK_METER_SETUP WHERE TERM_ID = '" & Environment.MachineName & "'").Rows(0)
        Assert.Equal(New Object() {"1", "20250201", "0915", "0", "3", "4", "0080", "12145", "S0002", "01", "S0001"},
                     New Object() {row("STATUS"), row("METER_DATE"), row("METER_TIME"), row("TIME_DISP"), row("BUZZER_VOLUME"),
                                   row("AVERAGE_DISP"), row("TARGET_VAL_LOWER"), row("ALARM2_1"), row("NEW_SERIAL_NO"),
                                   row("METER_SETTING_1840_3"), row("SERIAL_NO")})
        Assert.Equal("0", TestDb.Scalar("SELECT STATUS FROM WORK_METER_SETUP WHERE TERM_ID = 'OTHER-PC'"))
    End Sub

    ' Job 3: Close deletes this machine's rows (every serial), no other terminal's.
    <Fact>
    Public Sub Close_DeletesThisMachinesRows()
        AddReadRow(Environment.MachineName, "S0001")
        AddReadRow(Environment.MachineName, "S0002")
        AddReadRow("OTHER-PC", "S0001")
        Dim dao As New Mtr.Common.DataWorkMeterSetupDao(_db)
        dao.Delete(Environment.MachineName)
        Assert.Equal({"OTHER-PC"}, TestDb.Table("SELECT TERM_ID FROM WORK_METER_SETUP").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
    End Sub

    ' The table the DAO makes itself holds the 1840 column Load and Update use.
    <Fact>
    Public Sub CreateTable_HoldsTheColumnsUpdateWrites()
        TestDb.Exec("DROP TABLE WORK_METER_SETUP")
        Dim dao As New Mtr.Common.DataWorkMeterSetupDao(_db)
        dao.CreateTable()
        AddReadRow(Environment.MachineName, "S0001")
        dao.Update(New Mtr.Common.DataWorkMeterSetupDao.WorkMeterSetup With {.TermId = Environment.MachineName, .SerialNo = "S0001", .MeterSetting1840_3 = "02"})
        Assert.Equal("02", TestDb.Scalar("SELECT METER_SETTING_1840_3 FROM WORK_METER_SETUP"))
    End Sub

    ' Two new saved settings registered in the same second both get stored, each under its own SET_ID.
    <Fact>
    Public Sub MstMeterSetting_TwoNewRecordsAtOnce_BothSaved()
        Dim model As New Mtr.MstMeterSettingModel
        Dim a As Mtr.Common.DataMstMeterSetupDao.MeterSetup = model.GetInitData
        a.SetName = "Ward A"
        Dim b As Mtr.Common.DataMstMeterSetupDao.MeterSetup = model.GetInitData
        b.SetName = "Ward B"
        model.Regist(a)
        model.Regist(b)

        Assert.Empty(WpfMessageBox.Take())
        Assert.Equal("Ward A,Ward B", TestDb.Scalar("SELECT GROUP_CONCAT(SET_NAME) FROM (SELECT SET_NAME FROM MST_METER_SETUP ORDER BY SET_ID)"))
        Assert.NotEqual(a.SetId, b.SetId)
    End Sub

    ' Saved meter settings (MST_METER_SETUP): a new record has no SET_ID (Regist inserts it), then update and delete by SET_ID.
    <Fact>
    Public Sub MstMeterSetup_InsertLoadUpdateDelete()
        Dim dao As New Mtr.Common.DataMstMeterSetupDao(_db)
        Dim rec As Mtr.Common.DataMstMeterSetupDao.MeterSetup = dao.GetNewData
        Assert.Equal("", rec.SetId)
        rec.SetId = "20250115083000" : rec.SetName = "Ward A" : rec.BuzzerVolume = "2" : rec.RegistDate = ""
        dao.insert(rec)
        dao.insert(New Mtr.Common.DataMstMeterSetupDao.MeterSetup With {.SetId = "20250116000000", .SetName = "Ward B"})
        rec.SetName = "Ward C" : rec.TargetValLower = "1070"
        dao.Update(rec)
        dao.Load()
        Assert.Equal(2, dao.GetRecordCount)
        Assert.Equal({"Ward C", "2", "1070"}, {dao.GetRecord(0).SetName, dao.GetRecord(0).BuzzerVolume, dao.GetRecord(0).TargetValLower})
        Assert.Matches("^\d{14}$", dao.GetRecord(0).RegistDate)
        dao.DeleteByKey("20250115083000")
        dao.Load()
        Assert.Equal("Ward B", Assert.Single(Enumerable.Range(0, dao.GetRecordCount).Select(Function(i) dao.GetRecord(i).SetName)))
    End Sub

    ' A 48-hour challenge send row (T_C48_SEND_INFO) read and written back keeps its first check's time of 1.5.
    <Fact>
    Public Sub CharengeSendInfo_LoadThenRegist_KeepsTheFractionOfTheTime()
        Dim dao As New Mtr.Common.DataCharengeSendInfoDao(_db)
        dao.CreateTbl()
        TestDb.Exec("INSERT INTO T_C48_SEND_INFO (TERM_ID, ID, PATIENT_ID, CHECK_01_1, CHECK_01_1_TIME, CHECK_01_2_TIME, STATUS)" &
                    " VALUES ('T1', '20250115083000', 'P1', 1, 1.5, 2.5, 1)")
        dao.Load()
        Dim rec As Mtr.Common.DataCharengeSendInfoDao.DataCharengeSendInfo = Assert.Single(dao.GetAll())
        dao.Delete(dao.GetAll())
        dao.Regist(rec)
        Assert.Equal(1.5, CDbl(TestDb.Scalar("SELECT CHECK_01_1_TIME FROM T_C48_SEND_INFO")))
        dao.Load()
        Assert.Equal(1.5, Assert.Single(dao.GetAll()).Check01_1Time)
    End Sub

End Class
