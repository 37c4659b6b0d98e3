Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports POCTMng

''' <summary>
''' 013_POCTMng: the jobs below its windows, on meter files made here in the folders SMBG.config poct names
''' and the schema's database. Each test starts as the program does: the DB (My.Application.DB) and its
''' upgrade (POCTDBVersionUp, which makes the terminal's rows). WPF doesn't run here: the windows, the HCP
''' dialogs' views and ConfirmNGData can't load, so the tests drive the view-models; KeyMessage boxes are the
''' WPF stand-in's (stubs/Wpf), which answer their default button.
''' </summary>
Public Class POCTMngTests
    Implements IDisposable

    ''' <summary>
    ''' The terminal id that every TERM_ID-keyed row in these tests uses, so the program's
    ''' per-terminal queries find the seeded rows.
    ''' </summary>
    Private Shared ReadOnly Machine As String = Environment.MachineName
    Private ReadOnly Folder As String

    ''' <summary>
    ''' Each test gets a new database, with the meter folders placed beside the database file.
    ''' </summary>
    Public Sub New()
        TestDb.Create()
        Folder = Path.GetDirectoryName(TestDb.DbPath)
        ' Each of the eight poct keys points to a subfolder named after the key itself.
        ' WriteDat("BGHidPath", …) therefore writes where GetDataFileList looks, and the
        ' log-folder checks can use the same key as a folder name.
        For Each key In {"BGHidPath", "BGHidQCPath", "RFIDPath", "RFIDQcPath", "BGHidLogPath", "BGHidQcLogPath", "RFIDLogPath", "RFIDQcLogPath"}
            TestDb.SetConfig("SMBG.config", "poct", key, Path.Combine(Folder, key))
        Next
        ' The terminal's INF_ENVIRONMENT row comes from the setup program (002).
        TestDb.Exec("INSERT INTO INF_ENVIRONMENT (TERM_ID, PRINTER_NAME) VALUES ('" & Machine & "', 'P')")
        ' As the start: the upgrade (its DAOs take over My.Application.DB for its transaction), then the connection.
        Assert.True(New POCTDBVersionUp().DBVersionUp())
        ' The tests' own connection is opened after the upgrade and put into My.Application.DB by
        ' reflection, because the property is reached only through the Friend My.Application; the
        ' DAOs the tests create then use it.
        Dim db As New POCTMng.Common.DBCommon
        db.Connect()
        MyApp.GetType().GetProperty("DB").SetValue(MyApp, db)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disconnects whatever connection DB holds at the end, which after Job7 is the one that
        ' test put back.
        CType(MyApp.GetType().GetProperty("DB").GetValue(MyApp), POCTMng.Common.DBCommon).Disconnect()
    End Sub

#Region "Helpers"

    ''' <summary>POCTMng's My.Application (Friend): the connection the DAOs use.</summary>
    Private Shared ReadOnly Property MyApp As Object
        Get
            ' My.Application sits on the Friend module POCTMng.My.MyWpfExtension, found through
            ' POCTDataDao's assembly; its non-public Shared Application property is read with no
            ' instance.
            Return GetType(POCTDataDao).Assembly.GetType("POCTMng.My.MyWpfExtension").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The product code, then a 20-character field ending in the serial SN0000001001 that the
    ''' loaded unit reports, then "0100" and "1"; each .DAT written to the HID folders here starts
    ''' with this header.
    ''' </summary>
    Private Const HID_HEADER As String = "GT-1830" & "00000000SN0000001001" & "0100" & "1"

    ''' <summary>One reading of a HID glucose .DAT (the columns BGDatConverter.ConvertDetail reads).</summary>
    Private Shared Function HidLine(ByVal glucose As Integer, ByVal yymmddhhmmss As String, ByVal flgA As String, ByVal flgB As String,
                                    ByVal patientId As String, ByVal seq As Integer, ByVal userId As String, ByVal userAuth As String, ByVal patientAuth As String) As String
        ' The line is fixed-width: a 4-digit glucose, the 12-digit yyMMddHHmmss time, the two
        ' flags, then each id as a 2-digit length plus a field padded to 15. HidLine(123,
        ' "240501083000", …, "P001", 1, …) starts "0123240501083000" and carries "04P001", 11
        ' spaces, then "00001".
        Return glucose.ToString("0000") & yymmddhhmmss & flgA & flgB & "00" & "00" & "00001" &
               patientId.Length.ToString("00") & patientId.PadRight(15) & seq.ToString("00000") &
               userId.Length.ToString("00") & userId.PadRight(15) & "05" & "LOT01".PadRight(7) & "2612" & userAuth & patientAuth
    End Function

    ''' <summary>One reading of an RFID glucose .DAT (CSV, the columns of BGDatConverter.numRfidDetail).</summary>
    Private Shared Function RfidLine(ByVal glucose As Integer, ByVal yymmddhhmmss As String, ByVal control As String, ByVal tz As String,
                                     ByVal patientId As String, ByVal orderNo As String, ByVal seq As Integer, ByVal userId As String) As String
        ' The line has thirty comma-separated fields; the user, patient and order ids each follow
        ' their own length, so an empty patient id is written as "0" followed by an empty field.
        Return String.Join(",", {CStr(glucose), yymmddhhmmss, control, "0", "0", "0", "0", tz, "1", "1", "1", "", "0", "", "", "0", "",
                                 "00001", CStr(userId.Length), userId, CStr(patientId.Length), patientId, CStr(orderNo.Length), orderNo,
                                 "5", "LOT01", "2612", CStr(seq), "OK", "OK"})
    End Function

    ''' <summary>One HID QC reading (BGQCConverter.ConvertDetail); flgA "20" is an NG result.</summary>
    Private Shared Function QcLine(ByVal glucose As Integer, ByVal yymmddhhmmss As String, ByVal flgA As String, ByVal seq As Integer) As String
        ' The leading layout is the same as HidLine's, with the user U01, reagent lot CTL1 and
        ' sensor lot SEN1 fixed; Job3 finds these again in DATA_QC.
        Return glucose.ToString("0000") & yymmddhhmmss & flgA & "00" & "00" & "00001" & "0150" & "080" & seq.ToString("00000") &
               "03" & "U01".PadRight(15) & "04" & "CTL1".PadRight(7) & "04" & "SEN1".PadRight(7) & "2612" & "2701"
    End Function

    ''' <summary>Writes NNNNNN.DAT (Shift-JIS) into the folder of SMBG.config poct/key, as the meter programs do.</summary>
    Private Function WriteDat(ByVal key As String, ByVal ParamArray lines() As String) As String
        Dim dir As String = Path.Combine(Folder, key)
        Directory.CreateDirectory(dir)
        ' The name is the folder's file count plus one, six digits wide: the first file is
        ' 000001.DAT and a second one 000002.DAT.
        Dim file As String = Path.Combine(dir, (Directory.GetFiles(dir).Length + 1).ToString("000000") & ".DAT")
        IO.File.WriteAllLines(file, lines, Text.Encoding.GetEncoding("shift_jis"))
        Return file
    End Function

    ''' <summary>The file the start takes next, loaded as the start loads it.</summary>
    Private Shared Function LoadNext() As POCTDataDao.BGDataUnit
        ' Each test that uses this writes one file, so First is that file; the loaded unit is what
        ' the screens' view-models take as DataUnit.
        Dim file As PoctDataFileMng.DataFile = PoctDataFileMng.GetDataFileList().First()
        Return PoctDataFileMng.LoadPoctData(file).GetData()
    End Function

    Private Shared Function Rows(ByVal sql As String) As String
        ' Rows are joined by ";" and fields by ",", each value through ToString, so a NULL becomes
        ' an empty field and a boolean reads "True" or "False".
        Return String.Join(";", TestDb.Table(sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) v.ToString()))))
    End Function

    Private Sub SeedPatientAndUser()
        ' P001 and U01 are the known patient and measurer; U01's use period of 00000000–99999999
        ' covers any measurement date.
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI, CARD_SERIAL) VALUES ('P001', 'Sato', 'Sato', '0')")
        TestDb.Exec("INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME, USE_START_DATE, USE_END_DATE) VALUES ('U01', 'Nurse A', '00000000', '99999999')")
    End Sub

    ''' <summary>Answers each WinForms message box OK and keeps its text (MSGB's boxes).</summary>
    Private NotInheritable Class Answerer
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>
        ''' A WinForms timer ticks on the thread's message loop, which the modal box keeps running
        ''' while the code that showed it waits, so the handler can close the box.
        ''' </summary>
        Private ReadOnly _timer As New Timer With {.Interval = 50}

        Public Sub New()
            AddHandler _timer.Tick, Sub()
                                        ' The open forms are copied with ToList before the loop,
                                        ' so closing a box cannot change the collection being
                                        ' walked.
                                        For Each box As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                            ' Only boxes still without a result are taken, so a
                                            ' box already answered but not yet gone is not
                                            ' recorded twice.
                                            If box.GetType().Name = "MessageBoxForm" AndAlso box.DialogResult = DialogResult.None Then
                                                ' The text comes from the box form's private
                                                ' msgbox_text field; a form without that field adds
                                                ' Nothing instead of throwing.
                                                Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(box)))
                                                ' Setting DialogResult closes the modal box with OK,
                                                ' which hands control back to the code that showed
                                                ' it.
                                                box.DialogResult = DialogResult.OK
                                            End If
                                        Next
                                    End Sub
            _timer.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the timer stops it, so no box shown after the Using block is answered.
            _timer.Dispose()
        End Sub
    End Class

#End Region

    <Fact>
    Public Sub Job1_HidFile_MatchedAgainstDb_SavedReadingDropsOut()
        SeedPatientAndUser()
        ' This saved row has the serial, sequence 00003, time and glucose of the file's third
        ' reading, so the loader leaves that reading out.
        TestDb.Exec("INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE, MEAS_SEQ, SERIAL_NO) VALUES ('P001', '20240501', '0700', 99, '00003', 'SN0000001001')")
        ' The second reading has an unknown patient P999 and user U77 and patient auth "NG"; the
        ' first and third are P001 measured by U01.
        WriteDat("BGHidPath", HID_HEADER,
                 HidLine(123, "240501083000", "00", "01", "P001", 1, "U01", "OK", "OK"),
                 HidLine(456, "240501120000", "40", "00", "P999", 2, "U77", "OK", "NG"),
                 HidLine(99, "240501070000", "00", "01", "P001", 3, "U01", "OK", "OK"))

        Dim file As PoctDataFileMng.DataFile = PoctDataFileMng.GetDataFileList().Single()
        Assert.Equal(PoctDataFileMng.FileType.HidDat, file.Type)
        Dim unit As POCTDataDao.BGDataUnit = PoctDataFileMng.LoadPoctData(file).GetData()

        Assert.Equal("SN0000001001", unit.SerialNo)
        Assert.Equal(2, unit.DataList.Count)    ' the reading already in DATA_HINKAI is not shown again
        With unit.DataList(0)
            ' The first reading's patient and measurer are found in the seeded tables, so both
            ' names resolve and no edit button is needed.
            Assert.Equal({"Sato", "Nurse A", "BB"}, {.PatientName, .MeasUserName, .TimeZoneName})
            Assert.Equal(Structures.EditBtnType.None, .EditBtnType)
        End With
        With unit.DataList(1)
            ' The unknown patient and user both show SVNG_DATA_MSG and the row gets the NG button;
            ' its reading, given as 456 with flgA "40", is shown as "800" and marked H.
            Assert.Equal({POCTCommon.SVNG_DATA_MSG, POCTCommon.SVNG_DATA_MSG, "None", "H"}, {.PatientName, .MeasUserName, .TimeZoneName, .HiLoDiv})
            Assert.Equal(Structures.EditBtnType.NG, .EditBtnType)
            Assert.Equal("800", .GlucoseValue)
        End With

        ' MoveToLog moves the file into the matching log folder, BGHidLogPath here, after which no
        ' data file is left to list.
        PoctDataFileMng.MoveToLog(file)
        Assert.Empty(PoctDataFileMng.GetDataFileList())
        Assert.Single(Directory.GetFiles(Path.Combine(Folder, "BGHidLogPath")))
    End Sub

    <Fact>
    Public Sub Job1_RfidFile_InOrderMode_TakesTheOrderOfTheNumber()
        SeedPatientAndUser()
        ' BARCORD_ID 1 puts loading into order mode, where a reading's order number is looked up
        ' in DATA_ORDER.
        TestDb.Exec("UPDATE INF_MASTER SET BARCORD_ID = '1'")
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID, ORDER_STATUS, COMPLETE_STATUS) VALUES ('OD1', '20240501', 'P001', '1', '0')")
        WriteDat("RFIDPath", "0100,SNRF00000001,1",
                 RfidLine(150, "2405010930", "0", "3", "", "OD1", 11, "U01"),
                 RfidLine(88, "2405011000", "1", "0", "", "OD9", 12, "U01"))

        Dim unit As POCTDataDao.BGDataUnit = LoadNext()

        Assert.Equal(2, unit.DataList.Count)
        With unit.DataList(0)
            ' The first reading has no patient id in the file; the patient and the order date,
            ' shown as 2024/05/01, come from the open order OD1.
            Assert.Equal({"OD1", "2024/05/01", "P001"}, {.OrderNo, .OrderDate, .PatientId})
            Assert.True(.IsExistsOrderNo)
        End With
        ' OD9 has no order, and the control flag "1" on that reading gives it the Control mark.
        Assert.False(unit.DataList(1).IsExistsOrderNo)
        Assert.Equal(Structures.MarkDiv.Control, unit.DataList(1).Mark)
    End Sub

    <Fact>
    Public Sub Job2_HeldReadings_ReloadFromDataPoctUnregist()
        SeedPatientAndUser()
        TestDb.Exec("INSERT INTO DATA_POCT_UNREGIST (TERM_ID, PRODUCT_CD, SERIAL_NO, PATIENT_ID, MEAS_USERID, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, HL_FLG, MARK, MEAS_TZ, PATIENT_ID_STATUS, MEAS_USERID_STATUS, REGIST_DATETIME, SOFT_VER)" &
                    " VALUES ('" & Machine & "', 'GT-1830', 'SN1', 'P001', 'U01', '20240502', '0800', '7', 140, '', '0', '1', '3', '0', '20240502090000', '0100')")

        Using dao As New POCTMng.Common.DataPoctUnRegistDao
            dao.LoadbyTermId(Machine)
            Dim poct As New POCTDataDao
            ' LoadPoctDBDataList builds the unit from the held rows loaded for this terminal, with
            ' the measurer's name looked up in the seeded table.
            Assert.True(poct.LoadPoctDBDataList(dao.GetAll()))
            With poct.BGDBDataUnit.DataList.Single()
                ' Held with the patient unread: the name stays unread until the row is edited.
                Assert.Equal({POCTCommon.NO_DATA_MSG, "Nurse A", "2024/05/02 09:00:00"}, {.PatientName, .MeasUserName, .RegistDateTime})
                Assert.Equal(Structures.EditBtnType.Unread, .EditBtnType)
            End With
            ' A unit built from the held table is flagged IsUnregist.
            Assert.True(poct.BGDBDataUnit.IsUnregist)
        End Using
    End Sub

    <Fact>
    Public Sub Job3_QcFile_IntoDataQc_PassAndNgCounts()
        ' Two QC readings: 120 with flgA "00" and 40 with flgA "20".
        WriteDat("BGHidQCPath", HID_HEADER, QcLine(120, "240503101500", "00", 1), QcLine(40, "240503102000", "20", 2))

        Dim file As PoctDataFileMng.DataFile = PoctDataFileMng.GetDataFileList().Single()
        Assert.Equal(PoctDataFileMng.FileType.HidQcDat, file.Type)
        ' LoadQcData itself writes the readings into DATA_QC; no save call comes between it and
        ' the query below.
        Dim qc As POCTQCDao = PoctDataFileMng.LoadQcData(file)

        ' The "00" reading is stored with QC_PASS 0 and the "20" reading with QC_PASS 1; the
        ' serial comes from the header, and each timestamp is split into day and time.
        Assert.Equal("SN0000001001,20240503,101500,120,0,U01,CTL1,SEN1;SN0000001001,20240503,102000,40,1,U01,CTL1,SEN1",
                     Rows("SELECT SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_VALUE, QC_PASS, MEAS_USERID, REAGENT_LOTNO, SENSOR_LOTNO FROM DATA_QC ORDER BY MEAS_TIME"))
        Dim vm As New QCDataViewModel
        vm.DataUnit = qc.QCUnit
        ' The view-model counts from the unit: two readings, one passed and one NG.
        Assert.Equal({2, 1, 1}, {vm.TotalCount, vm.PassCount, vm.NGCount})
    End Sub

    <Fact>
    Public Sub Job4_HcpQuickRegister_AndSearch()
        Dim vm As New RegistMeasUserViewModel With {.MeasUserId = "U55", .MeasUserName = "Nurse B"}
        ' A quick registration stores the given id and name with the open-ended use period
        ' 00000000–99999999.
        Assert.True(vm.DataSave())
        Assert.Equal("U55,Nurse B,00000000,99999999", Rows("SELECT USER_ID, USER_NAME, USE_START_DATE, USE_END_DATE FROM INF_MEAS_USER"))

        Dim again As New RegistMeasUserViewModel With {.MeasUserId = "U55", .MeasUserName = "Other"}
        ' Registering the same id again is refused with E007, and an id containing "-" is refused
        ' with E037; ErrKey holds the message key.
        Assert.False(again.DataSave())
        Assert.Equal("E007", again.ErrKey)
        Dim bad As New RegistMeasUserViewModel With {.MeasUserId = "U-5", .MeasUserName = "X"}
        Assert.False(bad.DataSave())
        Assert.Equal("E037", bad.ErrKey)

        ' "U5" finds U55, the only user. Decide puts the chosen id and name into the Shared Ret
        ' properties, which are read back here without an instance.
        Dim search As New MeasUserSearchViewModel With {.SearchUserId = "U5"}
        search.Search()
        search.SelectedUser = search.MeasUserList.Single()
        Assert.True(search.Decide())
        Assert.Equal({"U55", "Nurse B"}, {MeasUserSearchViewModel.RetMeasUserId, MeasUserSearchViewModel.RetMeasUserName})
    End Sub

    <Fact>
    Public Sub Job5_ReadingList_SavesHoldsAndDrops()
        SeedPatientAndUser()
        ' Four readings of P001: 123 fully read, 210 with patient auth "NO", 95 with flgA "01",
        ' and 300 at 20:00.
        WriteDat("BGHidPath", HID_HEADER,
                 HidLine(123, "240501083000", "00", "01", "P001", 1, "U01", "OK", "OK"),
                 HidLine(210, "240501120000", "00", "03", "P001", 2, "U01", "OK", "NO"),
                 HidLine(95, "240501180000", "01", "05", "P001", 3, "U01", "OK", "OK"),
                 HidLine(300, "240501200000", "00", "07", "P001", 4, "U01", "OK", "OK"))
        Dim vm As New POCTDataViewModel
        vm.DataUnit = LoadNext()
        ' The fourth reading, the one at 20:00, is marked deleted before the save.
        vm.CalcDataList(3).IsDelete = True

        Assert.True(vm.DataSave())

        ' Sent (HOSTSEND_FLG 0) / control reading saved but not sent (9); the unread patient held; the deleted dropped.
        Assert.Equal("P001,20240501,0830,123,1,0,U01,0;P001,20240501,1800,95,5,9,U01,1",
                     Rows("SELECT PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE, MEAS_TZ, HOSTSEND_FLG, MEAS_USERID, MARK FROM DATA_HINKAI ORDER BY MEAS_TIME"))
        ' The reading whose patient was not read is held in DATA_POCT_UNREGIST with
        ' PATIENT_ID_STATUS 3 instead of being saved.
        Assert.Equal("1200,210,3", Rows("SELECT MEAS_TIME, GLUCOSE, PATIENT_ID_STATUS FROM DATA_POCT_UNREGIST"))
        Assert.Equal("2", TestDb.Scalar("SELECT COUNT(*) FROM INF_POCT_SEND_TERM WHERE TERM_ID = '" & Machine & "'").ToString())
        ' INF_POCT_SEND_TERM gets two rows for this terminal. The patient's last meter time
        ' becomes 1800, the latest reading saved, because the 20:00 one was deleted and the 12:00
        ' one held.
        Assert.Equal("20240501,1800", Rows("SELECT LAST_METER_DATE, LAST_METER_TIME FROM INF_PATIENT"))
    End Sub

    <Fact>
    Public Sub Job5_HeldList_DateSearch_DeleteAlertsAndSave()
        SeedPatientAndUser()
        ' Three held readings of P001, on 0401, 0402 and 0410, all for this terminal.
        For Each r In {"'20240401', '0800', '1', 100, '0'", "'20240402', '0900', '2', 110, '0'", "'20240410', '1000', '3', 120, '0'"}
            TestDb.Exec("INSERT INTO DATA_POCT_UNREGIST (TERM_ID, PRODUCT_CD, SERIAL_NO, PATIENT_ID, MEAS_USERID, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, MEAS_TZ, MARK, PATIENT_ID_STATUS, MEAS_USERID_STATUS, REGIST_DATETIME, SOFT_VER)" &
                        " VALUES ('" & Machine & "', 'GT-1830', 'SN1', 'P001', 'U01', " & r & ", '0', '0', '0', '20240411000000', '0100')")
        Next
        Dim vm As New POCTReserveDataViewModel
        Using dao As New POCTMng.Common.DataPoctUnRegistDao
            dao.LoadbyTermId(Machine)
            Dim poct As New POCTDataDao
            poct.LoadPoctDBDataList(dao.GetAll())
            vm.DataUnit = poct.BGDBDataUnit
        End Using
        ' The start of the date range is the earliest held day.
        Assert.Equal(New Date(2024, 4, 1), vm.StartDay.Value)
        Assert.Equal(3, vm.CalcDataList.Count)

        ' Ending the range on 2024-04-05 leaves 0401 and 0402; the second of those, 0402, is then
        ' marked deleted.
        vm.EndDay = New Date(2024, 4, 5)
        vm.Search()
        Assert.Equal(2, vm.CalcDataList.Count)
        vm.CalcDataList(1).IsDelete = True
        ' Saving moves 0401 into DATA_HINKAI and drops 0402; 0410, outside the range, stays held.
        Assert.True(vm.DataSave())

        Assert.Equal("0800,100", Rows("SELECT MEAS_TIME, GLUCOSE FROM DATA_HINKAI"))
        Assert.Equal("20240410", Rows("SELECT MEAS_DAY FROM DATA_POCT_UNREGIST"))
        ' The warn log is PoctLog\yyyy\Warn_dd.log under the test's base folder; the line names
        ' the held row taken out because it is now in DATA_HINKAI.
        Dim log As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PoctLog", Now.ToString("yyyy"), "Warn_" & Now.ToString("dd") & ".log"))
        Assert.Contains("Removed DATA_POCT_UNREGIST from DATA_HINKAI in the same data:SERIAL_NO = SN1,MEAS_DAY = 20240401", log)

        ' Clearing the search brings back the remaining held list, and IsAllReserveDelete makes
        ' the next save delete all of it.
        vm.SearchClear()
        vm.IsAllReserveDelete = True
        Assert.True(vm.DataSave())
        Assert.Equal("0", TestDb.Scalar("SELECT COUNT(*) FROM DATA_POCT_UNREGIST").ToString())
    End Sub

    <Fact>
    Public Sub Job6_OrderList_SavesUnderTheOrder_ReplacesEarlierReading_UnknownNumberToOrderUnregist()
        SeedPatientAndUser()
        TestDb.Exec("UPDATE INF_MASTER SET BARCORD_ID = '1'")
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID, ORDER_STATUS, COMPLETE_STATUS) VALUES ('OD1', '20240501', 'P001', '1', '0')")
        ' An earlier reading of OD1, at 06:00, is already saved under the order.
        TestDb.Exec("INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE, ORDER_NO, ORDER_DATE) VALUES ('P001', '20240501', '0600', 77, 'OD1', '20240501')")
        WriteDat("RFIDPath", "0100,SNRF00000001,1",
                 RfidLine(150, "2405010930", "0", "3", "", "OD1", 11, "U01"),
                 RfidLine(160, "2405011000", "0", "3", "", "OD9", 12, "U01"))
        Dim vm As New OrderDataViewModel
        vm.DataUnit = LoadNext()

        Assert.True(vm.DataSave())

        ' The new OD1 reading takes the place of the 06:00 one in DATA_HINKAI, carrying the
        ' order's number and date, and the old reading moves to DATA_HINKAI_LOG.
        Assert.Equal("P001,0930,150,OD1,20240501", Rows("SELECT PATIENT_ID, MEAS_TIME, GLUCOSE, ORDER_NO, ORDER_DATE FROM DATA_HINKAI"))
        Assert.Equal("0600,77", Rows("SELECT MEAS_TIME, GLUCOSE FROM DATA_HINKAI_LOG"))
        ' Saving a reading under OD1 sets that order complete; OD9, which has no order, goes to
        ' DATA_ORDER_UNREGIST.
        Assert.Equal("1", Rows("SELECT COMPLETE_STATUS FROM DATA_ORDER"))
        Assert.Equal("OD9,1000,160", Rows("SELECT ORDER_NO, MEAS_TIME, GLUCOSE FROM DATA_ORDER_UNREGIST"))
    End Sub

    <Fact>
    Public Sub Job7_Upgrade_FromVersion0_To34_Logged()
        ' Emptying the master, the upgrade log and the environment table makes the upgrade start
        ' again from version 0.
        TestDb.Exec("DELETE FROM INF_POCT_MASTER; DELETE FROM DBVersionUpPoctLog; DELETE FROM INF_POCT_ENVIRONMENT")

        ' The upgrade's DAOs replace My.Application.DB, so the test's connection is kept here and
        ' put back after the upgrade.
        Dim db As Object = MyApp.GetType().GetProperty("DB").GetValue(MyApp)
        Assert.True(New POCTDBVersionUp().DBVersionUp())
        MyApp.GetType().GetProperty("DB").SetValue(MyApp, db)

        Assert.Equal("34", TestDb.Scalar("SELECT TRIM(DB_VERSION) FROM INF_POCT_MASTER").ToString())
        ' Going from version 0 to 34 leaves 34 log rows.
        Assert.Equal("34", TestDb.Scalar("SELECT COUNT(*) FROM DBVersionUpPoctLog").ToString())
        ' The environment row for this terminal is made again with its defaults.
        Assert.Equal(Machine & ",0,1,0,111111", Rows("SELECT * FROM INF_POCT_ENVIRONMENT"))
        Assert.Equal("1", TestDb.Scalar("SELECT COUNT(*) FROM INF_AUTO_PRINT WHERE TERM_ID = '" & Machine & "'").ToString())
    End Sub

    <Fact>
    Public Sub Job8_AutoPrint_RowsOfOneGroup_ThenPrintMng()
        SeedPatientAndUser()
        ' AUTO_PRINT_FLG 1 turns auto print on, and the existing report row with GROUP_SEQ 4 makes
        ' this save's group 5.
        TestDb.Exec("UPDATE INF_POCT_ENVIRONMENT SET AUTO_PRINT_FLG = '1'")
        TestDb.Exec("INSERT INTO DATA_POCT_RPT_001 (TERM_ID, GROUP_SEQ, DATA_SEQ) VALUES ('" & Machine & "', 4, 0)")
        WriteDat("BGHidPath", HID_HEADER,
                 HidLine(123, "240501083000", "00", "01", "P001", 1, "U01", "OK", "OK"),
                 HidLine(95, "240501180000", "01", "05", "P001", 3, "U01", "OK", "OK"),
                 HidLine(300, "240501200000", "00", "07", "P001", 4, "U01", "OK", "OK"))
        Dim vm As New POCTDataViewModel
        vm.DataUnit = LoadNext()
        ' The 300 reading at 20:00 is marked deleted, so only two readings go into the report.
        vm.CalcDataList(2).IsDelete = True

        Using answer As New Answerer
            Assert.True(vm.DataSave())
            ' Without PrintMng.exe beside the tests, the save shows a WinForms box naming the
            ' missing file, which Answerer closes; when the file is present, the box text is not
            ' checked.
            If Not File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrintMng.exe")) Then
                Assert.Equal({AppDomain.CurrentDomain.BaseDirectory & "PrintMng.exe does not exist."}, answer.Texts)
            End If
        End Using
        ' Group 5 holds the two saved readings as DATA_SEQ 0 and 1: the sent one is flagged as a
        ' send target, and the control one (HOSTSEND_FLG 9) is not.
        Assert.Equal("5,0,P001,20240501,0830,123,0,True;5,1,P001,20240501,1800,95,9,False",
                     Rows("SELECT GROUP_SEQ, DATA_SEQ, PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE, HOSTSEND_FLG, SEND_TARGET_FLG FROM DATA_POCT_RPT_001 WHERE GROUP_SEQ = 5 ORDER BY DATA_SEQ"))
    End Sub

    <Fact>
    Public Sub Job9_VisitHistory_LocalWarnLog_AndKarteNames()
        SeedPatientAndUser()
        ' The last download is set to a past day, 2024-04-30 at 08:30.
        TestDb.Exec("UPDATE INF_PATIENT SET LAST_DOWNLOAD = '20240430083000'")
        Using visit As New VisitHistMng
            visit.RegistVisit("P001")
        End Using
        ' The previous day's download goes into the history; the patient's last download becomes now.
        Assert.Equal("P001,20240430,0830", Rows("SELECT PATIENT_ID, DOWNLOAD_DATE, DOWNLOAD_TIME FROM INF_DOWNLOAD_LOG"))
        Assert.StartsWith(Now.ToString("yyyyMMdd"), TestDb.Scalar("SELECT LAST_DOWNLOAD FROM INF_PATIENT").ToString())

        ' Logs an order number that has no order; the line goes into the same Warn_dd.log that
        ' Job5 reads.
        POCTCommon.Output_LocalWarnLogMsg_NoOrderNo("OD5", "20240501")
        Dim log As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PoctLog", Now.ToString("yyyy"), "Warn_" & Now.ToString("dd") & ".log"))
        Assert.Contains("Add the request number does not exist for the DATA_ORDER_UNREGIST table:ORDER_NO = OD5", log)

        ' Karte link: names of patients and measurers the hospital records hold.
        TestDb.Exec("UPDATE INF_MASTER SET PATIENT_INFO_LINK = '1'")
        ' The hospital records are an Access file (KNJ_DBTYPE 0) at TestDb.KartePath, with their
        ' patients in KARTE_PATIENT; the two rows below go into that file, not the main database.
        TestDb.Exec("UPDATE INF_KARTE_OPTION SET KNJ_DBPATH = '" & TestDb.KartePath & "', KNJ_TBL_NAME = 'KARTE_PATIENT', KNJ_DBTYPE = '0' WHERE TERM_ID = '" & Machine & "'")
        TestDb.Exec("INSERT INTO KARTE_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANA) VALUES ('K01', 'Karte Taro', 'Taro')", TestDb.KartePath)
        TestDb.Exec("INSERT INTO INF_MEAS_USER (USER_ID, USER_NAME, USE_START_DATE, USE_END_DATE) VALUES ('KU1', 'Karte Nurse', '00000000', '99999999')", TestDb.KartePath)
        Dim com As New POCTCommon
        ' GetKarteUserNameby is private, so it is called through reflection; it finds KU1's name
        ' in the hospital records file.
        Assert.Equal(CObj("Karte Nurse"), GetType(POCTCommon).GetMethod("GetKarteUserNameby", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(com, {"KU1"}))
        ' RegistByUserId copies the measurer from the hospital records into the local
        ' INF_MEAS_USER, and RegistPatientInfo does the same for the patient into INF_PATIENT.
        Assert.True(com.RegistByUserId("KU1", "20240501000000"))
        Assert.Equal("KU1,Karte Nurse", Rows("SELECT USER_ID, USER_NAME FROM INF_MEAS_USER WHERE USER_ID = 'KU1'"))
        Assert.True(com.RegistPatientInfo("K01", "20240501000000"))
        Assert.Equal("K01,Karte Taro,Taro", Rows("SELECT PATIENT_ID, PATIENT_NM, NAME_KANA FROM INF_PATIENT WHERE PATIENT_ID = 'K01'"))
    End Sub

    <Fact>
    Public Sub Job9_KarteAccessConnection_KeepsTheDatabasePassword()
        ' An Access hospital-records file is password-protected: the connection must carry the password part.
        Dim karte As New POCTMng.Common.DBCommonKarte
        ' Connecting with type "0" uses the Access file named by KnjDbPath.
        karte.Connect(New POCTMng.Common.DataInfKarteOptionDao.InfkarteOption With {.KnjDbtype = "0", .KnjDbPath = TestDb.KartePath})
        Try
            ' The connection sits in the private field _con, so its ConnectionString is read
            ' through reflection.
            Dim con As Object = GetType(POCTMng.Common.DBCommonKarte).GetField("_con", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(karte)
            Dim connection As String = CStr(con.GetType().GetProperty("ConnectionString").GetValue(con))
            Assert.Contains("Data Source=" & TestDb.KartePath, connection)
            ' Only the presence of the password part is checked, not its value.
            Assert.Contains("Jet OLEDB:Database Password=", connection)
        Finally
            ' Disconnect runs in Finally, so a failed assertion still closes the file.
            karte.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub Job7_EmptyPoctMaster_NameCheckAndUnregistSettingsDefaultToZero()
        ' With INF_POCT_MASTER empty, load still yields a record 0 whose name-check and unregist
        ' settings are all "0".
        TestDb.Exec("DELETE FROM INF_POCT_MASTER")
        Using dao As New POCTMng.Common.DataInfPOCTMasterDao
            dao.load()
            With dao.GetRecord(0)
                Assert.Equal({"0", "0", "0", "0"}, {.MeasNameCheckKbn, .PatientNameCheckKbn, .NameCheckUseKbn, .UsePoctUnregist})
            End With
        End Using
    End Sub

End Class
