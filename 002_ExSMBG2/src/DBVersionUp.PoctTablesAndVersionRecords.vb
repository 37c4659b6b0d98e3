' Creates the tables and columns that this schema upgrade adds for the POCT, CSV, QC and
' version-log data, and reads and writes the version record that says which schema level a
' database is at. Each table builder joins Jet-style DDL (TEXT(n), LONG, COUNTER) into one string
' and passes it to DB.ExecuteSQL. Some builders then rewrite that string for SQL Server, either by
' asking DB.GetDBType or by taking a flag from the caller. Several column adders first call
' isExistsColumn, so running them again leaves the table unchanged. GetDbVersion and SetDbVersion
' share the DataVersionDao record, and SetDbVersion uses _DbVersion to choose between inserting
' and updating that record.
Option Strict Off

Imports ExSMBG2.DB
Imports ExSMBG2.Common
Imports LogLib
Imports ExSMBG2.Utility


Partial Public Class DBVersionUp
    Implements IDisposable

#Region "DB生成 Ver8"
    ''' <summary>
    ''' Builds a three-column table keyed on SERIAL_NO, so it holds at most one user row per serial
    ''' number; the Jet DDL is sent without any SQL Server rewriting.
    ''' </summary>
    Private Sub MakePoctUname()
        Dim sql As String = ""


        ' Each fragment starts with a space or comma so the pieces join into valid DDL; new
        ' columns must keep that pattern.
        sql += "CREATE TABLE METER_POCT_UNAME ("
        sql += "   SERIAL_NO      TEXT(20) "
        sql += "  ,USER_ID        TEXT(15) "
        sql += "  ,USER_KANANAME  TEXT(100) "

        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO)"
        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' Creates one settings table where every value, numeric or not, is stored as short text; ID is
    ''' the key, so each ID holds exactly one full settings row.
    ''' </summary>
    Private Sub MakeInfPoctSetup()
        Dim sql As String = ""


        sql += "CREATE TABLE INF_POCT_SETUP ("
        sql += "   ID          TEXT(1) "
        sql += "  ,Brightness  TEXT(1) "
        sql += "  ,BuzzerVol   TEXT(1) "
        sql += "  ,BuzzerTone  TEXT(1) "
        sql += "  ,Unit        TEXT(1) "
        sql += "  ,DateFormat  TEXT(1) "
        ' Eight alarm slots repeat the same Enable/Time/PerDay triple with widths 1, 4 and 7, so
        ' another slot would need all three columns.
        sql += "  ,Alarm1Enable  TEXT(1) "
        sql += "  ,Alarm1Time    TEXT(4) "
        sql += "  ,Alarm1PerDay  TEXT(7) "
        sql += "  ,Alarm2Enable  TEXT(1) "
        sql += "  ,Alarm2Time    TEXT(4) "
        sql += "  ,Alarm2PerDay  TEXT(7) "
        sql += "  ,Alarm3Enable  TEXT(1) "
        sql += "  ,Alarm3Time    TEXT(4) "
        sql += "  ,Alarm3PerDay  TEXT(7) "
        sql += "  ,Alarm4Enable  TEXT(1) "
        sql += "  ,Alarm4Time    TEXT(4) "
        sql += "  ,Alarm4PerDay  TEXT(7) "
        sql += "  ,Alarm5Enable  TEXT(1) "
        sql += "  ,Alarm5Time    TEXT(4) "
        sql += "  ,Alarm5PerDay  TEXT(7) "
        sql += "  ,Alarm6Enable  TEXT(1) "
        sql += "  ,Alarm6Time    TEXT(4) "
        sql += "  ,Alarm6PerDay  TEXT(7) "
        sql += "  ,Alarm7Enable  TEXT(1) "
        sql += "  ,Alarm7Time    TEXT(4) "
        sql += "  ,Alarm7PerDay  TEXT(7) "
        sql += "  ,Alarm8Enable  TEXT(1) "
        sql += "  ,Alarm8Time    TEXT(4) "
        sql += "  ,Alarm8PerDay  TEXT(7) "

        sql += "  ,QCLockEnable  TEXT(1) "
        sql += "  ,QCLockUse     TEXT(3) "
        sql += "  ,QCAlarmEnable TEXT(1) "
        sql += "  ,QCAlarmLimitPeriod  TEXT(1) "
        sql += "  ,QCAlarmWarnTerm  TEXT(1) "

        sql += "  ,ColorUse  TEXT(3) "
        sql += "  ,AutoMeasPeriod  TEXT(1) "

        sql += "  ,IDNurseReadEnable  TEXT(1) "
        sql += "  ,IDNurseRetainEnable  TEXT(1) "
        sql += "  ,IDNurseMultiDigits  TEXT(1) "
        sql += "  ,IDNurseDigit  TEXT(2) "
        sql += "  ,IDNurseRetainTime  TEXT(2) "
        sql += "  ,IDPatientReadEnable  TEXT(1) "
        sql += "  ,IDPatientDigit  TEXT(2) "
        sql += "  ,IDOrderReadEnable  TEXT(1) "
        sql += "  ,IDOrderDigit  TEXT(2) "
        sql += "  ,IDSensorReadEnable  TEXT(1) "
        sql += "  ,IDMissReadCode  TEXT(1) "

        sql += "  ,PWNormal  TEXT(7) "
        sql += "  ,PWNormalRetainTime  TEXT(2) "
        sql += "  ,PWAdmin  TEXT(7) "
        sql += "  ,PWAdminRetainTime  TEXT(2) "

        sql += "  ,TempBarcodeEnable  TEXT(1) "
        sql += "  ,TempBarcodeDigit  TEXT(16) "
        sql += "  ,TempBarcode  TEXT(16) "
        sql += "  ,NurseInfoDefault  TEXT(15) "

        sql += "  ,PatientInfoDefName  TEXT(15) "
        sql += "  ,PatientInfoDefNameDisp  TEXT(1) "
        sql += "  ,PatientInfoDefTZBB  TEXT(4) "
        sql += "  ,PatientInfoDefTZAB  TEXT(4) "
        sql += "  ,PatientInfoDefTZBL  TEXT(4) "
        sql += "  ,PatientInfoDefTZAL  TEXT(4) "
        sql += "  ,PatientInfoDefTZBD  TEXT(4) "
        sql += "  ,PatientInfoDefTZAD  TEXT(4) "
        sql += "  ,PatientInfoDefTZBS  TEXT(4) "
        sql += "  ,PatientInfoDefTZMN  TEXT(4) "
        sql += "  ,PatientInfoDefThrLow  TEXT(3) "
        sql += "  ,PatientInfoDefThrHigh  TEXT(3) "

        sql += "  ,OpeChgInfoMeasEnd  TEXT(1) "
        sql += "  ,OpeChgInfoReqUSBConn  TEXT(1) "

        ' The constraint is named PrimaryKey, as in the other tables here that get no SQL Server
        ' rewrite; only MakePoctDevice renames its constraint.
        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (ID)"
        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' Work table keyed on SYNC_ID; TARGET_LOWER_LIMIT and TARGET_UPPER_LIMIT are the only LONG
    ''' columns in the tables built here, and everything else is text.
    ''' </summary>
    Private Sub MakeWorkPoctPnameSync()
        Dim sql As String = ""


        sql += "CREATE TABLE WORK_POCT_PNAME_SYNC ("
        sql += "   SYNC_ID        TEXT(15) "
        sql += "  ,PATIENT_KANA  TEXT(100) "
        sql += "  ,PNAME_DISPLAY  TEXT(1) "
        sql += "  ,ID_TYPE  TEXT(1) "
        sql += "  ,MEAS_TIMEBLOCK1  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK2  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK3  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK4  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK5  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK6  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK7  TEXT(4) "
        sql += "  ,MEAS_TIMEBLOCK8  TEXT(4) "

        sql += "  ,TARGET_LOWER_LIMIT  LONG "
        sql += "  ,TARGET_UPPER_LIMIT  LONG "

        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (SYNC_ID)"
        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' Has the same two user columns as METER_POCT_UNAME but is keyed on USER_ID instead of a
    ''' serial number, so each user appears at most once.
    ''' </summary>
    Private Sub MakeWorkPoctUnameSync()
        Dim sql As String = ""


        sql += "CREATE TABLE WORK_POCT_UNAME_SYNC ("
        sql += "   USER_ID        TEXT(15) "
        sql += "  ,USER_KANANAME  TEXT(100) "

        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (USER_ID)"
        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' Keyed on USER_ID; dates and timestamps are fixed-width text of 8 and 14 characters, so any
    ''' ordering on them is a string ordering.
    ''' </summary>
    Private Sub MakeInfMeasUser()
        Dim sql As String = ""


        sql += "CREATE TABLE INF_MEAS_USER ("
        sql += "   USER_ID        TEXT(15) "
        sql += "  ,USER_KANANAME  TEXT(100) "
        sql += "  ,USER_NAME      TEXT(100) "
        sql += "  ,USER_TYPE      TEXT(1) "
        sql += "  ,LAST_ACCESS_DATETIME    TEXT(14) "
        sql += "  ,USE_START_DATE  TEXT(8) "
        sql += "  ,USE_END_DATE    TEXT(8) "
        sql += "  ,UPDATE_DATE     TEXT(8) "

        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (USER_ID)"
        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' The DDL for this table is in DataQCDataDao.CreateTbl; this method only hands it the shared
    ''' DB object.
    ''' </summary>
    Private Sub MakeQCData()
        Dim expdDao As New Common.DataQCDataDao(DB)

        expdDao.CreateTbl()

    End Sub

    ''' <summary>
    ''' Device table keyed on SERIAL_NO; unlike the tables above, its DDL is adapted for SQL Server
    ''' before it runs.
    ''' </summary>
    Private Sub MakePoctDevice()
        Dim sql As String = ""

        sql += "CREATE TABLE INF_POCT_DEVICE ("
        sql += "   SERIAL_NO        TEXT(20) "
        sql += "  ,PRODUCT_CD       TEXT(20) "
        sql += "  ,DEVICE_NAME      TEXT(100) "
        sql += "  ,DEVICE_RYAKU     TEXT(100) "
        sql += "  ,LAST_MEAS_SEQ    TEXT(10) "
        sql += "  ,LAST_QC_MEAS_SEQ TEXT(10) "
        sql += "  ,LAST_DOWNLOAD    TEXT(14) "
        sql += "  ,CHARGE_STATE     TEXT(1) "
        sql += "  ,USE_END_DATE     TEXT(8) "
        sql += "  ,UPDATE_DATE      TEXT(8) "

        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO )"
        sql += " )"

        ' String.Replace is case-sensitive and replaces every occurrence, so a column name
        ' containing TEXT or PrimaryKey would be rewritten as well. The constraint is renamed
        ' because SQL Server needs constraint names to be unique within a schema, and other tables
        ' here also declare PrimaryKey.
        If DB.GetDBType = "SQLSERVER" Then
            sql = sql.Replace("TEXT", "nvarchar")
            sql = sql.Replace("PrimaryKey", "INF_POCT_DEVICE_PrimaryKey")
        End If

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' CSV output settings keyed on CLINIC_NAME, so there is one settings row per clinic name; the
    ''' DDL is sent without any SQL Server rewriting.
    ''' </summary>
    Private Sub MakeInfCsv()
        Dim sql As String = ""

        sql += "CREATE TABLE INF_CSV ("
        sql += "   CLINIC_NAME TEXT(100) "
        sql += "  ,OTHER_SYSNAME TEXT(10) "
        sql += "  ,OUTPUT_TYPE TEXT(1) "
        sql += "  ,AUTO_OUTPUT TEXT(1) "
        sql += "  ,HEADER_OUTPUT TEXT(1) "
        sql += "  ,FILE_NM_FMT TEXT(15) "
        sql += "  ,FILE_NM_ADD TEXT(1) "
        sql += "  ,FILE_NM_PREFIX TEXT(10) "
        sql += "  ,FILE_NM_SUFFIX TEXT(10) "

        sql += ", CONSTRAINT PrimaryKey PRIMARY KEY (CLINIC_NAME )"
        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' Single-column table with no primary key, so the database does not stop duplicate UPDATE_TIME
    ''' rows.
    ''' </summary>
    Private Sub MakePoctListUpdate()
        Dim sql As String = ""

        sql += "CREATE TABLE POCT_LIST_UPDATE ("

        sql += "   UPDATE_TIME TEXT(6) "

        sql += " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' Neither statement calls isExistsColumn first, so every run issues both statements again.
    ''' </summary>
    Private Sub AddColumnHinkaiForPOCT()
        Dim sql As String = ""

        sql = "ALTER TABLE DATA_HINKAI ADD COLUMN "
        sql += "  SENSOR_LOTNO           TEXT(20) "

        ' T-SQL writes ALTER TABLE ... ADD without the COLUMN keyword, so the keyword is removed
        ' for SQL Server; this Replace would also strip COLUMN out of any column name.
        If DB.GetDBType = "SQLSERVER" Then
            sql = sql.Replace("COLUMN", "")
            sql = sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(sql, False)

        ' Widens or retypes BCRUNIT_SERIAL to text of width 20; COLUMN stays here because both
        ' dialects write ALTER COLUMN.
        sql = "ALTER TABLE DATA_HINKAI ALTER COLUMN "
        sql += " BCRUNIT_SERIAL TEXT(20) "

        If DB.GetDBType = "SQLSERVER" Then
            sql = sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(sql, False)

    End Sub

#End Region

#Region "DBバージョン格納メソッド"
    ''' <summary>
    ''' DBバージョン登録
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RegistDBVersionString(ByVal prmMEjor As String, ByVal prmMinor As String, ByVal prmRevision As String)
        ' DBVersionのDAOのインスタンス生成
        Using dbVerDao As New DBVersionDao(DB)
            ' Adds the major/minor/revision triple through DBVersionDao.Regist; the Using block
            ' disposes the DAO even if Regist throws.
            dbVerDao.Regist(prmMEjor, prmMinor, prmRevision)
        End Using
    End Sub
    ''' <summary>
    ''' DBバージョン更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionString(ByVal prmMEjor As String, ByVal prmMinor As String, ByVal prmRevision As String)
        ' DBVersionのDAOのインスタンス生成
        Using dbVerDao As New DBVersionDao(DB)
            ' Same shape as RegistDBVersionString, but calls Update instead of Regist.
            dbVerDao.Update(prmMEjor, prmMinor, prmRevision)
        End Using
    End Sub

    ''' <summary>
    ''' DBアップログ登録
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUpLog(ByVal prmDBVersion As String, ByVal prmMessage As String)
        ' DBVersionLogのDAOのインスタンス生成
        Using logDao As New DBVersionUpLogDao(DB)
            ' Writes one row that pairs a version string with a message; the DAO is disposed when
            ' the block ends.
            logDao.Regist(prmDBVersion, prmMessage)
        End Using
    End Sub
#End Region

#Region "Mバージョンテーブル格納メソッド"
    ''' <summary>
    ''' DBバージョンの取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetDbVersion() As String

        ' Stays empty unless a record loads, so callers get an empty string both when no version
        ' row exists and when loading fails.
        Dim strDbVer As String = ""
        Dim rec As DataVersionDao.Record

        Try

            ' DBVersionのDAOのインスタンス生成
            Using dbVerDao As New DataVersionDao(DB)
                dbVerDao.Load()

                If Not IsNothing(dbVerDao.GetRrecord) Then
                    ' Each part is padded on the left with zeros to three characters and joined
                    ' with dots: parts 8, 1, 12 and 0 give 008.001.012.000. A part that is already
                    ' longer than three characters is kept whole, so 1234 stays 1234 and the
                    ' string grows longer.
                    rec = dbVerDao.GetRrecord

                    ' DBバージョン
                    strDbVer = rec.DbMajorVersion.PadLeft(3, CType("0", Char)) + "." + _
                                rec.DbMinorVersion.PadLeft(3, CType("0", Char)) + "." + _
                                rec.DbBuildNo.PadLeft(3, CType("0", Char)) + "." + _
                                rec.DbPrivatePartNo.PadLeft(3, CType("0", Char))
                End If

            End Using

            Return strDbVer
        Catch ex As Exception
            ' The error is only logged; the string returned is still empty, because strDbVer is
            ' assigned in a single step after every part is built.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.BUSINESSLOGIC, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return strDbVer
        End Try
    End Function

    ''' <summary>
    ''' DBバージョンの更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDbVersion()
        ' Transaction開始
        DB.BeginTransaction()

        ' BeginTransaction sits outside the Try, so if starting the transaction fails, that
        ' exception reaches the caller and no rollback is attempted.
        Try
            ' アセンブリ情報の取得
            Dim info As System.Diagnostics.FileVersionInfo = _
                        System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                        System.Reflection.Assembly.GetExecutingAssembly().Location)

            ' DBVersionのDAOのインスタンス生成
            Using dbVerDao As New DataVersionDao(DB)
                Dim rec As New DataVersionDao.Record

                ' DBバージョン
                rec.DbMajorVersion = info.FileMajorPart
                rec.DbMinorVersion = info.FileMinorPart
                rec.DbBuildNo = info.FileBuildPart
                ' The fourth part is read from the file version, like the first three.
                rec.DbPrivatePartNo = info.FilePrivatePart

                ' An empty _DbVersion is treated as meaning no version row exists yet, so one is
                ' inserted; any other value updates the existing row.
                If _DbVersion = "" Then
                    dbVerDao.Insert(rec)
                Else
                    dbVerDao.update(rec)
                End If


            End Using

            ' コミット
            DB.CommitTransaction()
        Catch ex As Exception
            ' After logging, the transaction is rolled back and the error is reported through
            ' OutPutErr. The exception is not rethrown, so the caller carries on as if the call
            ' had returned normally.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.BUSINESSLOGIC, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ロールバック
            DB.RollbackTransaction()

            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error", ex)
        End Try
    End Sub
    ''' <summary>
    ''' DBバージョンの更新 SQLのテスト用
    ''' </summary>
    ''' <remarks>テストSQL（バージョンテーブル作成）</remarks>
    Private Sub MakeDBVersion(Optional ByVal prmIsSqlServer As Boolean = False)
        ' Three three-character text parts form a composite key, so each version triple can be
        ' stored only once.
        Dim sql As String = ""
        sql = "CREATE TABLE DBVersion("

        sql += "  DBMajorNo TEXT(3) "
        sql += " ,DBMinorNo TEXT(3) "
        sql += " ,DBRevisionNo TEXT(3) "

        sql += " ,CONSTRAINT PrimaryKey PRIMARY KEY (DBMajorNo, DBMinorNo, DBRevisionNo)"
        sql += " )"

        ' TEXT becomes nvarchar and the widths are kept, so TEXT(3) becomes nvarchar(3).
        If prmIsSqlServer = True Then
            sql = sql.Replace("LONG ", "int ")
            sql = sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(sql, False)

    End Sub
    ''' <summary>
    ''' DBバージョンアップログの更新 SQLのテスト用
    ''' </summary>
    ''' <remarks>テストSQL（バージョンアップログテーブル作成）</remarks>
    Private Sub MakeDBVersionLog(Optional ByVal prmIsSqlServer As Boolean = False)
        Dim sql As String = ""
        ' SEQ is an auto-numbering key: for SQL Server, Jet's COUNTER becomes int IDENTITY and
        ' DATETIME becomes dateTime2. The Replace keys must match the fragments exactly, including
        ' the single space in SEQ COUNTER.
        sql = "CREATE TABLE DBVersionUpLog("
        sql += "  SEQ COUNTER"
        sql += " ,InsertDateTime DATETIME "
        sql += " ,DBVersion TEXT(11) "
        sql += " ,Message TEXT(255) "
        sql += " ,TERM_ID TEXT(30) "
        sql += " ,CONSTRAINT PK_DBVersionUpLog PRIMARY KEY (SEQ)"
        sql += " )"

        If prmIsSqlServer = True Then
            sql = sql.Replace("SEQ COUNTER", "SEQ int IDENTITY")
            sql = sql.Replace("InsertDateTime DATETIME", "InsertDateTime dateTime2")
            sql = sql.Replace("LONG ", "int ")
            sql = sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' DBバージョンアップログ テーブルに項目を追加 TERM_ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddDBVersionLog_TermId(Optional ByVal prmIsSqlServer As Boolean = False)
        ' Returns early when TERM_ID already exists, so the step can be rerun on a database that
        ' already has the column.
        If isExistsColumn("DBVersionUpLog", "TERM_ID", "") = True Then
            Return
        End If

        Dim sql As String = ""

        ' Width 30 matches TERM_ID in MakeDBVersionLog, so newly created and upgraded databases
        ' end up with the same column.
        sql = "ALTER TABLE DBVersionUpLog ADD COLUMN TERM_ID TEXT(30) "

        If prmIsSqlServer = True Then
            sql = sql.Replace("COLUMN", "")
            sql = sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(sql, False)

    End Sub
    ''' <summary>
    ''' DBバージョンアップPOCTログの生成 SQLのテスト用
    ''' </summary>
    ''' <remarks>テストSQL（バージョンアップログテーブル作成）</remarks>
    Private Sub MakeDBVersionUpPoctLog(Optional ByVal prmIsSqlServer As Boolean = False)
        ' Uses the same layout and SQL Server rewrites as DBVersionUpLog, with its own constraint
        ' name so that both tables can exist in one SQL Server schema.
        Dim sql As String = ""
        sql = "CREATE TABLE DBVersionUpPoctLog("
        sql += "  SEQ COUNTER"
        sql += " ,InsertDateTime DATETIME "
        sql += " ,DBVersion TEXT(11) "
        sql += " ,Message TEXT(255) "
        sql += " ,TERM_ID TEXT(30) "
        sql += " ,CONSTRAINT PK_DBVersionUpPoctLog PRIMARY KEY (SEQ)"
        sql += " )"

        If prmIsSqlServer = True Then
            sql = sql.Replace("SEQ COUNTER", "SEQ int IDENTITY")
            sql = sql.Replace("InsertDateTime DATETIME", "InsertDateTime dateTime2")
            sql = sql.Replace("LONG ", "int ")
            sql = sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(sql, False)

    End Sub


    ''' <summary>
    ''' バージョンテーブルの作成 SQLのテスト用
    ''' </summary>
    ''' <remarks>テストSQL（バージョンテーブル作成）  20160728 追加</remarks>
    Private Sub MakeMVersion(Optional ByVal prmIsSqlServer As Boolean = False)
        ' The version-table DDL comes from DataVersionDao.CreateTable, which receives the SQL
        ' Server flag directly.
        Using dao As New DataVersionDao(DB)
            dao.CreateTable(prmIsSqlServer)
        End Using
    End Sub

    ''' <summary>
    ''' バージョンupの作成 SQLのテスト用
    ''' </summary>
    ''' <remarks>RevisionNo9の更新テーブル,項目追加</remarks>
    Private Sub VersionUpCharengSend(Optional ByVal prmIsSqlServer As Boolean = False)
        'C48送信情報の項目が既に存在すれば何もしない
        If isExistsColumn("T_C48_SEND_INFO", "START_TIME", "") = True Then
            'DoNothing
        Else
            'C48送信情報への項目追加
            C48SendInfAddTextColumn("START_TIME", 4, prmIsSqlServer)
        End If

        ' START_TIME and END_TIME are checked separately, so a table that already has one of them
        ' only gets the other, each four characters wide.
        If isExistsColumn("T_C48_SEND_INFO", "END_TIME", "") = True Then
            'DoNothing
        Else
            'C48送信情報への項目追加
            C48SendInfAddTextColumn("END_TIME", 4, prmIsSqlServer)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' The early Return inside the Try leaves without running any SQL when ESMBG_AUTO_SYNK is
    ''' already on INF_MASTER, so the step can be rerun.
    ''' </summary>
    Private Sub VersionUpESMBGLinkAdd(Optional ByVal IsSqlServer As Boolean = False)
        Dim sql As String = ""

        Try
            If isExistsColumn("INF_MASTER", "ESMBG_AUTO_SYNK", "") = True Then
                Return
            End If

            sql = "ALTER TABLE INF_MASTER ADD COLUMN "
            sql += "  ESMBG_AUTO_SYNK TEXT(1) "

            ' For SQL Server the statement becomes ALTER TABLE INF_MASTER ADD, then
            ' ESMBG_AUTO_SYNK nvarchar(1); removing COLUMN only leaves extra spaces between the
            ' words.
            If IsSqlServer = True Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("LONG ", "int ")
                sql = sql.Replace("TEXT", "nvarchar")
            End If

            DB.ExecuteSQL(sql, False)

        Catch ex As Exception
            ' Failures are logged and shown, then rethrown so the caller sees the failure.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.BUSINESSLOGIC, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name + " Error", ex)
            Throw
        End Try
    End Sub

End Class
