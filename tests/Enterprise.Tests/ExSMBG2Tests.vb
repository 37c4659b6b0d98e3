Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ExSMBG2
Imports ExSMBG2.Common

''' <summary>
''' 002_ExSMBG2: the jobs its start (MainWindow) sets going, on the schema's database through DBCommonVer2 (ADODB over
''' the data stand-in). WPF doesn't run here: the start window and the settings dialog only compile, and
''' InitDataSet.DataSetting can't load (it reads report 6's title from Application.Current's resources).
''' </summary>
Public Class ExSMBG2Tests

    ''' <summary>
    ''' Same setup as the other suites' helper, but callers end with Disconnect instead of a Using
    ''' block.
    ''' </summary>
    Private Shared Function Connected() As DBCommonVer2
        TestDb.Create()
        Dim db As New DBCommonVer2
        db.Connect()
        Return db
    End Function

    ''' <summary>
    ''' One line per sqlite_master object: type, name and CREATE text, sorted by name. Two snapshots
    ''' are equal only if no table, index or column definition changed. IFNULL covers automatic
    ''' indexes, whose sql is NULL.
    ''' </summary>
    Private Shared Function Schema() As String
        Return String.Join(vbLf, TestDb.Table("SELECT type || ' ' || name || ' ' || IFNULL(sql, '') FROM sqlite_master ORDER BY name").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
    End Function

    Private Shared Function Columns(ByVal table As String) As DataRow()
        Return TestDb.Table("PRAGMA table_info(" & table & ")").Rows.Cast(Of DataRow).ToArray()
    End Function

    ''' <summary>The first column of a query's rows, as text.</summary>
    Private Shared Function Column(ByVal sql As String) As String()
        Dim values As New List(Of String)
        ' A separate SQLite connection reads the file directly, so it only sees what the
        ' connection under test has already written.
        Using con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & TestDb.DbPath)
            con.Open()
            Using reader = New Mono.Data.Sqlite.SqliteCommand(sql, con).ExecuteReader()
                While reader.Read()
                    ' NULL becomes an empty string, so every result compares as plain text and one
                    ' entry stands for each row.
                    values.Add(If(reader.IsDBNull(0), "", Convert.ToString(reader.GetValue(0))))
                End While
            End Using
        End Using
        Return values.ToArray()
    End Function

    <Fact>
    Public Sub VersionUp_FromSchema_ReachesNewestVersion_AndSecondRunChangesNothing()
        Dim db As DBCommonVer2 = Connected()
        ' The Using block disposes the version-up object once its run is done.
        Using verUp As New DBVersionUp(db)
            verUp.VersionUp()
        End Using
        ' Steps 0.0.13 ... 0.0.63, one log row each (SEQ numbered by the COUNTER column).
        Assert.Equal("0|0|63", String.Join("|", TestDb.Table("SELECT * FROM DBVersion").Rows(0).ItemArray))
        ' Concatenating '' turns the numbers into text so the UNION ALL parts share one type.
        ' Steps 13 through 63 make 63 − 13 + 1 = 51 rows, so the last SEQ is 51 and holds 0.0.63.
        Assert.Equal({"1", "0.0.13", "51", "0.0.63"}, Column("SELECT MIN(SEQ) || '' FROM DBVersionUpLog UNION ALL SELECT MIN(DBVersion) FROM DBVersionUpLog" &
                                                          " UNION ALL SELECT MAX(SEQ) || '' FROM DBVersionUpLog UNION ALL SELECT DBVersion FROM DBVersionUpLog WHERE SEQ = 51"))
        ' 0.0.27 ALTER COLUMN ... FLOAT, 0.0.41 ALTER COLUMN NOT NULL and the primary key replaced, 0.0.21 DROP/ADD COLUMN.
        Assert.Equal({"FLOAT", "FLOAT"}, Columns("WORK_ESMBG_BOLUS").Where(Function(c) c("name").ToString().EndsWith("_VALUE")).Select(Function(c) c("type").ToString()))
        Assert.Equal({"PATIENT_ID|0", "DEVICE_ID|1", "SYNC_KEY_DATETIME|1"},
                     Columns("T_TEMP").Where(Function(c) CLng(c("pk")) > 0).OrderBy(Function(c) CLng(c("pk"))).Select(Function(c) c("name").ToString() & "|" & c("notnull").ToString()))
        Assert.Equal({"TEXT(30)", "TEXT(30)"}, Columns("INF_PATIENT").Where(Function(c) {"BYOTO_CODE", "ROOM_NO"}.Contains(c("name").ToString())).Select(Function(c) c("type").ToString()))
        ' Tables and columns of the later steps.
        Assert.Equal({"INF_PATIENT_AUTO_PRINT", "INF_TG_CONFIG", "T_WEIGHT"}, Column("SELECT name FROM sqlite_master WHERE name IN ('INF_PATIENT_AUTO_PRINT', 'INF_TG_CONFIG', 'T_WEIGHT') ORDER BY name"))
        Assert.Contains("QUERY_WAIT_SEC", Columns("INF_KARTE_OPTION").Select(Function(c) c("name").ToString()))

        ' The second run must leave the schema and the log unchanged, which shows that steps
        ' already recorded are not run again.
        Dim after As String = Schema()
        Using verUp As New DBVersionUp(db)
            verUp.VersionUp()
        End Using
        Assert.Equal(after, Schema())
        Assert.Equal(51L, TestDb.Scalar("SELECT COUNT(*) FROM DBVersionUpLog"))
        db.Disconnect()
    End Sub

    <Fact>
    Public Sub VersionUp_ESMBGLinkStepStoppedAfterItsFirstTable_NextStartAddsTheRest()
        Dim db As DBCommonVer2 = Connected()
        ' A 2.0.1.39 database (its DB version steps done) whose last start stopped in the eSMBG link step after
        ' WORK_ESMBG_GLUCOSE: the synced tables are still without their sync columns, INF_PATIENT without CONFIRM_DATETIME.
        Dim synced As String() = {"T_EVENT", "T_MEMO", "T_INSULIN", "SMT_ESMBG_WALK_INPUT", "SMT_ESMBG_WALK", "T_BASAL", "T_BASAL_INFO",
                                  "T_BASAL_TEMP", "T_POMP_STOP", "T_FOOD_PICTURE", "T_C48_INFO", "T_BOLUS"}
        ' Setting the private part number to 39 and the revision to 63 makes the DB version steps
        ' count as done. WORK_ESMBG_GLUCOSE already exists, CONFIRM_DATETIME is dropped, and each
        ' synced table is created with only PATIENT_ID.
        TestDb.Exec("UPDATE M_VERSION SET DB_PRIVATE_PART_NO = '39'; UPDATE DBVersion SET DBRevisionNo = '63';" &
                    "CREATE TABLE WORK_ESMBG_GLUCOSE (ESMBG_ID TEXT(15)); ALTER TABLE INF_PATIENT DROP COLUMN CONFIRM_DATETIME;" &
                    String.Concat(synced.Select(Function(t) "CREATE TABLE " & t & " (PATIENT_ID TEXT(15));")))

        Using verUp As New DBVersionUp(db)
            verUp.VersionUp()
        End Using

        ' The existing WORK_ESMBG_GLUCOSE does not stop the link step: every synced table still
        ' gets its sync column.
        Assert.All(synced, Sub(t) Assert.Contains("SYNC_KEY_DATETIME", Columns(t).Select(Function(c) c("name").ToString())))
        Assert.Contains("CONFIRM_DATETIME", Columns("INF_PATIENT").Select(Function(c) c("name").ToString()))
        ' The tables the link step creates after the first one are there too.
        Assert.Equal({"DATA_ESMBG_COMMENT", "M_INSULIN", "T_GLUCOSE_R", "WORK_ESMBG_INSULIN"},
                     Column("SELECT name FROM sqlite_master WHERE name IN ('DATA_ESMBG_COMMENT', 'M_INSULIN', 'T_GLUCOSE_R', 'WORK_ESMBG_INSULIN') ORDER BY name"))
        db.Disconnect()
    End Sub

    <Fact>
    Public Sub InitData_SeedsEmptyTables_ResetsFixedTexts_AndCopiesTheKarteOptions()
        Dim db As DBCommonVer2 = Connected()
        ' The version-up runs first so that every table the seeding touches exists.
        Using verUp As New DBVersionUp(db)
            verUp.VersionUp()
        End Using
        Dim term As String = Environment.MachineName
        ' Prepared state: karte flags and an HL7 path in the master, this terminal's environment
        ' paths, one renamed cause row, a comm-setting row, three meters and one POCT error text
        ' to be replaced.
        TestDb.Exec("UPDATE INF_MASTER SET KARTE_OPTION = '1', CSV_OUTPUT_FLG = '1', HL7_SAVE_PATH = 'hl7\';" &
                    "INSERT INTO INF_ENVIRONMENT (TERM_ID, CSV_SAVE_PATH, HL7_SAVE_PATH) VALUES ('" & term & "', 'csv\', 'envhl7\');" &
                    "INSERT INTO INF_CAUSE VALUES ('0000', 'L', '1', 'renamed');" &
                    "INSERT INTO INF_COMM_SETTING (TERM_ID) VALUES ('" & term & "');" &
                    "INSERT INTO M_METER VALUES ('16', 'a'); INSERT INTO M_METER VALUES ('17', 'b'); INSERT INTO M_METER VALUES ('18', 'c');" &
                    "INSERT INTO MST_POCT_ERROR VALUES ('01', 'E-1A', 'old', '1')")

        ' DataSetting's seeding in its order, but for report 6 (its title is a WPF resource).
        Dim doc As New DataInfDocComment(db) : doc.Load() : If doc.GetRecordCount = 0 Then doc.InitRegist()
        ' Each DAO seeds only when Load finds its table empty; the cause table already has a row,
        ' so it is not seeded.
        Dim timing As New DataInfCharengeTiming(db) : timing.Load() : If timing.GetRecordCount = 0 Then timing.InitRegist()
        Call New DataSmtVersionDao(db).VersionUpdate(2)
        Dim cause As New DataInfCauseDao(db) : cause.Load() : If cause.GetRecordCount = 0 Then cause.InitRegist()
        Dim ev As New DataMEventDao(db) : ev.Load() : If ev.GetRecordCount = 0 Then ev.InitRegist()
        ' Loading again lets the check see any rows InitRegist has just added; AreRegist runs only
        ' if event kind 10 is still missing.
        ev.Load() : If Not ev.IsExistEventKbn(10) Then ev.AreRegist()
        Dim poct As New DataPoctListUpdateDao(db) : poct.Load() : If poct.GetRecordcount = 0 Then poct.InitRegist()
        Dim csv As New DataInfCsvDao(db) : csv.Load() : If csv.GetRecordcount = 0 Then csv.initInsert("001")
        Dim hl7 As New DataInfHL7Dao(db) : hl7.Load() : If hl7.GetRecordcount = 0 Then hl7.initInsert()
        ' The karte-option copy is a non-public instance method, so it is called by reflection on
        ' a new InitDataSet.
        GetType(InitDataSet).GetMethod("addInitDataInfKarteOptionDao", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New InitDataSet(db), Nothing)
        Dim print As New DataAutoPrintDao(db) : If Not print.IsExistsByTermId Then print.initInsert()
        ' The NFC default is set only when the version-up has given INF_COMM_SETTING its SMBG_NFC
        ' column.
        If db.isExistsColumn("INF_COMM_SETTING", "SMBG_NFC") Then Call New DataInfCommSettingDao(db).RegSMBGNfcInit()
        Call New DataEnvironmentDao(db).SetInitContents()
        Dim report As New DataInfReportMstDao(db)
        report.UpdateReportName(0, "Time-series line chart") : report.UpdateReportName(5, "Summary by time zone")
        cause.ResetCauseName()
        ' Meters 16 and 18 are deleted, which leaves only 17.
        Dim meter As New DataMeterDao(db) : meter.Delteby("16") : meter.Delteby("18")
        If db.IsExistsTable("MST_POCT_ERROR") Then Call New MstPoctErrorDao(db).UpdateErrorExplanation("01", "Used sensor error")

        ' Expected values in order: 5 comments, 3 timings, SMT version 2, highest event kind 10,
        ' the POCT update time, the CSV system name passed to initInsert, and the HL7 sending
        ' application.
        Assert.Equal({"5", "3", "2", "10", "050000", "001", "SMBG"},
                     Column("SELECT COUNT(*) || '' FROM INF_DOC_COMMENT UNION ALL SELECT COUNT(*) || '' FROM INF_CHARENGE_TIMING UNION ALL SELECT VERSION_NO || '' FROM T_SMT_VERSION" &
                            " UNION ALL SELECT MAX(EVENT_KBN) || '' FROM M_EVENT UNION ALL SELECT UPDATE_TIME FROM POCT_LIST_UPDATE UNION ALL SELECT OTHER_SYSNAME FROM INF_CSV" &
                            " UNION ALL SELECT SENDING_APPLICATION FROM INF_HL7"))
        ' The cause names were there (one row): not seeded again, but the fixed name is back.
        Assert.Equal({"0000|L|1|Hypoglycemia treated"}, Column("SELECT SERIAL_NO || '|' || HL_DIV || '|' || CAUSE_ID || '|' || CAUSE_NAME FROM INF_CAUSE"))
        ' This terminal's karte options: the master's flags, the environment's paths (its HL7 path over the master's).
        Assert.Equal({"1|1|csv\|envhl7\|0"}, Column("SELECT KARTE_OPTION || '|' || CSV_OUTPUT_FLG || '|' || CSV_SAVE_PATH || '|' || HL7_SAVE_PATH || '|' || KNJ_DBTYPE" &
                                                  " FROM INF_KARTE_OPTION WHERE TERM_ID = '" & term & "'"))
        ' Auto print and NFC both start at "0", only meter 17 is left, and the POCT error text is
        ' replaced.
        Assert.Equal({"0", "0", "17", "Used sensor error"},
                     Column("SELECT AUTO_PRINT_FLG FROM INF_AUTO_PRINT WHERE TERM_ID = '" & term & "' UNION ALL SELECT SMBG_NFC FROM INF_COMM_SETTING" &
                            " UNION ALL SELECT METER_CODE FROM M_METER UNION ALL SELECT ERROR_EXPLANATION FROM MST_POCT_ERROR"))
        ' Report IDs 0 to 5 give six rows; 1 to 4 read as empty because Column turns NULL into "",
        ' so NULL and empty text look the same here.
        Assert.Equal({"Time-series line chart", "", "", "", "", "Summary by time zone"}, Column("SELECT REPORT_NAME FROM INF_REPORT_MASTER ORDER BY REPORT_ID"))
        db.Disconnect()
    End Sub

    <Fact>
    Public Sub ConfigVersionUp_OldConfig_AddsTheNewSectionsAndKeys_RemovesTheOldOnes_KeepsValues()
        Dim smbg As String = AppDomain.CurrentDomain.BaseDirectory & "SMBG.config"
        ' The real SMBG.config is saved as text and written back in Finally, so other tests read
        ' the same file whether this one passes or fails.
        Dim saved As String = File.ReadAllText(smbg)
        Try
            ' An old-layout config: a logbook section, the old GT port key, and Smbg under
            ' exeName, all of which the upgrade removes.
            File.WriteAllText(smbg, "<?xml version=""1.0"" encoding=""utf-8""?><configuration>" &
                "<dataSources><add Key=""DBKind"" Value=""ACCESS"" /></dataSources>" &
                "<meter><add Key=""GTCommTCPPortNum"" Value=""9000"" /><add Key=""HidFilePath"" Value=""Meas/"" /></meter>" &
                "<exeName><add Key=""Smbg"" Value=""ExSMBG"" /><add Key=""Ble"" Value=""BleComm"" /></exeName>" &
                "<application><add Key=""edition"" Value=""Lite"" /></application>" &
                "<logbook><add Key=""Rows"" Value=""10"" /></logbook></configuration>")
            Using cfg As New ConfigVersionUp
                cfg.VersionUp()
            End Using

            Assert.False(XML.IsExistSection("logbook"))
            Assert.False(XML.IsExistKey("meter", "GTCommTCPPortNum"))
            Assert.False(XML.IsExistKey("exeName", "Smbg"))
            Assert.True(XML.IsExistKey("meter", "ReciveFolderPath"))
            ' Values already present stay as they were (Meas/, Lite); keys the old file lacked
            ' read with the values shown after the upgrade.
            Assert.Equal({"Meas/", "Lite", "0", "BgmMng", "PGRfid", "3", "5", "SJIS", "6", ""},
                         {XML.GetValueBySettingConfig("meter", "HidFilePath"), XML.GetValueBySettingConfig("application", "edition"),
                          XML.GetValueBySettingConfig("application", "Splash"), XML.GetValueBySettingConfig("bgmExeName", "commMng"),
                          XML.GetValueBySettingConfig("exeName", "BGRfid"), XML.GetValueBySettingConfig("dataSources", "connectTimeout"),
                          XML.GetValueBySettingConfig("dataSources", "commandTimeout"), XML.GetValueBySettingConfig("CSV", "SmbgEncoding"),
                          XML.GetValueBySettingConfig("application", "LogRotate"), XML.GetValueBySettingConfig("exeName", "Ble")})
            ' The commMng key added under exeName gets its value there.
            Assert.Equal("commMng", XML.GetValueBySettingConfig("exeName", "commMng"))

            ' A second run finds everything in place and leaves the file as it is.
            Dim once As String = File.ReadAllText(smbg)
            Using cfg As New ConfigVersionUp
                cfg.VersionUp()
            End Using
            ' Byte-for-byte equality after a second run shows the upgrade writes nothing when
            ' every section and key is already in place.
            Assert.Equal(once, File.ReadAllText(smbg))
        Finally
            File.WriteAllText(smbg, saved)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsSave_WritesTheConfigTheConnectionReads_AndTheServerStringParsesBack()
        Dim dbPath As String = TestDb.Create()
        ' Clearing dbPath first means the value read back below can only have come from the save.
        TestDb.SetConfig("SMBG.config", "dataSources", "dbPath", "")
        ' The dialog's Access save (DBSettingView.SaveDBInfo): kind, connection string, database path.
        Assert.True(XML.SetValueBySettingConfig("dataSources", "DBKind", "Access"))
        Assert.True(XML.SetValueBySettingConfig("dataSources", "connectionString", DBCommonVer2.GetMdbConnectionString()))
        Assert.True(XML.SetValueBySettingConfig("dataSources", "dbPath", dbPath))
        Assert.Equal(dbPath, XML.GetValueBySettingConfig("dataSources", "dbPath"))

        Dim db As New DBCommonVer2
        db.Connect()
        ' The kind is saved as "Access" but GetDBType returns it in upper case.
        Assert.Equal("ACCESS", db.GetDBType())
        Assert.Equal(1, db.GetDataTable("SELECT COUNT(*) FROM INF_MASTER").Rows(0)(0))

        ' The SQL Server string it saves is the one SetDBSettingInput takes apart again.
        Dim conStr As String = db.GetSQlServerConnectionString("127.0.0.1\SQLEXPRESS", "SMBG", "sa", "p;w")
        Assert.Equal({"127.0.0.1\SQLEXPRESS", "SMBG", "sa", "p;w"}, {db.GetServerName(conStr), db.GetDbName(conStr), db.GetUserName(conStr), db.GetPassword(conStr)})
        db.Disconnect()
    End Sub

    <Fact>
    Public Sub ExecuteSQL_FailingAfterACommittedTransaction_ThrowsItsOwnError()
        Dim db As DBCommonVer2 = Connected()
        ' The first insert is committed, so the row stays whatever happens next.
        db.BeginTransaction()
        db.ExecuteSQL("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('P1', 'A')")
        db.CommitTransaction()

        ' The same key again, outside any transaction: the insert's error, not a rollback of the finished one.
        Dim ex As Exception = Record.Exception(Sub() db.ExecuteSQL("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('P1', 'B')"))
        Assert.NotNull(ex)
        Assert.Contains("UNIQUE", ex.Message)
        ' Only 'A' remains, so the failure neither inserted B nor undid the committed row.
        Assert.Equal({"A"}, Column("SELECT PATIENT_NM FROM INF_PATIENT"))
        db.Disconnect()
    End Sub

    <Fact>
    Public Sub AlterClinicColumn_KeepsTheSavedRowsValues_UnderTheClinicName()
        Dim db As DBCommonVer2 = Connected()
        ' An old INF_MVALUE without CLINIC_NAME, holding one row with every field filled.
        TestDb.Exec("CREATE TABLE INF_MVALUE (FORMULA TEXT(50), FORMULA_ADD TEXT(1), CAL_METHOD TEXT(1), VAL_STD TEXT(3), VAL_ABNORMAL TEXT(3)," &
                    " VAL_NORMAL TEXT(3), DISP_TZ TEXT(8), CAL_METHOD_TRAIAL TEXT(1));" &
                    "INSERT INTO INF_MVALUE VALUES ('F1', '1', '2', '100', '180', '140', '10000000', '1')")

        ' AlterClinicColumn adds the clinic column and fills it with the given name for the
        ' existing row.
        Call New DataInfMvalueDao(db).AlterClinicColumn("Clinic A")

        ' The saved row keeps its other values after the change; IFNULL would show 'NULL' if
        ' CAL_METHOD_TRAIAL had lost its value.
        Assert.Equal({"Clinic A|F1|2|140|10000000|1"},
                     Column("SELECT CLINIC_NAME || '|' || FORMULA || '|' || CAL_METHOD || '|' || VAL_NORMAL || '|' || DISP_TZ || '|' || IFNULL(CAL_METHOD_TRAIAL, 'NULL') FROM INF_MVALUE"))
        db.Disconnect()
    End Sub

    <Fact>
    Public Sub GetDataTable_AdodbPath_ReadsTheRowAnotherPartsDBCommonWrote()
        Dim db As DBCommonVer2 = Connected()
        Using other As New Enterprise.Tests.Common.DBCommon
            other.Connect()
            ' The other connection binds its values as parameters: a name with an apostrophe and
            ' an integer.
            other.ExecuteSQL("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NORMAL_MAX) VALUES (?, ?, ?)", New Object() {"P1", "O'Hara", 180})
        End Using
        ' The ADODB read path must return the apostrophe as it was stored.
        Dim dt As DataTable = db.GetDataTable("SELECT PATIENT_NM, NORMAL_MAX FROM INF_PATIENT WHERE PATIENT_ID = 'P1'")
        Assert.Equal("O'Hara", dt.Rows(0)("PATIENT_NM"))
        ' CInt is used because the numeric type the ADODB path returns is not fixed; the test
        ' compares only the value.
        Assert.Equal(180, CInt(dt.Rows(0)("NORMAL_MAX")))
        db.Disconnect()
    End Sub

End Class
