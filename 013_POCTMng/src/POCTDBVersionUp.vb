' Brings the POCT tables of the configured database, Access or SQL Server, up to the current
' schema level. DBVersionUp reads the stored level from INF_POCT_MASTER and makes sure the
' DBVersionUpPoctLog table exists. It then hands the level to DBVersionUpAccess or
' DBVersionUpSQLServer, which run the base tables and steps 2 to 34 in order inside one
' transaction. Each step gets the stored level and a running counter by reference, applies its DDL
' only when the stored level is below its own number, advances the counter and logs the new level.
' The shared IsSqlServer field picks TEXT/LONG or nvarchar/int and the ALTER syntax.
Imports LogLib

''' <summary>
''' DBバージョンアップ
''' </summary>
''' <remarks></remarks>
Public Class POCTDBVersionUp
    ''' <summary>
    ''' Passed as the source name to every LogWriter.WriteActionLog call in this class, so entries
    ''' from all of its methods share one label.
    ''' </summary>
    Private Const CLASS_NAME As String = "POCTDBVersionUp"
    ''' <summary>
    ''' Detail text of the most recent failure. GetDBVersion and the two upgrade drivers set it, and
    ''' DBVersionUp appends it to the text of the error message box.
    ''' </summary>
    Private mMessage As String = ""

    ''' <summary>
    ''' Database kind read from the dataSources/DBKind setting. Only the text "access", in any
    ''' letter case, selects the Access path; every other value selects the SQL Server path.
    ''' </summary>
    Private DBKind As String
    ''' <summary>
    ''' Stored schema level as read by GetDBVersion. It has already been checked as numeric and not
    ''' negative before DBVersionUp converts it with CInt.
    ''' </summary>
    Private DBVersion As String
    ''' <summary>
    ''' Dialect switch read by every DDL helper and step. False produces Access TEXT(n), LONG and
    ''' ADD COLUMN; True produces nvarchar(n), int and plain ADD. DBVersionUp assigns it before
    ''' MakeDBVersionUpPoctLog and the driver run. A caller that uses a public helper such as
    ''' AddTextColumn without first running DBVersionUp gets the Access form, because the field
    ''' starts as False.
    ''' </summary>
    Private IsSqlServer As Boolean
    ''' <summary>
    ''' Leading part of the level string written to DBVersionUpPoctLog. DBVersionUp resets it to "0"
    ''' on each run, and the log calls take both leading parts from it, so the entry for level 5
    ''' reads "0.0.5".
    ''' </summary>
    Private MEjor As String = "0"
    Private Minor As String = "0"

    
    ''' <summary>
    ''' DBバージョンアップ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBVersionUp() As Boolean
        ' Public entry point. It reads the configured kind, gets the stored level, creates the log
        ' table if it is missing, and runs the matching driver. It returns True only when every
        ' stage succeeded. Failures from GetDBVersion and the drivers reach the user through an
        ' error box that shows mMessage, while an unexpected exception is logged and returns False
        ' without a box. Example: kind "Access" with stored level "12" leads to
        ' DBVersionUpAccess(12), which applies steps 13 to 34 and stores 34.
        Try
            Dim bRet As Boolean = False

            '------------------------------------------------------------
            ' DBの種類を設定ファイルから読み込む
            '------------------------------------------------------------
            DBKind = Common.XML.GetValueBySettingConfig("dataSources", "DBKind") & ""

            '------------------------------------------------------------
            ' 暫定
            '------------------------------------------------------------
            MEjor = "0"
            ' Both parts are reset on every call, so the log strings written during this run never
            ' carry values left from an earlier run on the same instance.
            Minor = "0"

            Dim strDBVersion As String = ""
            ' GetDBVersion reports failure for a level it could not read, or one that is not
            ' numeric or is negative. The upgrade stops here before any table is touched, and
            ' mMessage carries the reason into the box.
            If False = GetDBVersion(strDBVersion) Then
                Common.MSGB.ShowErrorMSGBox("DB Upgrade failed." & vbCrLf & "Detail:" + mMessage + "")
                Return bRet
            End If
            ' Kept as a string. The CInt conversions in both branches rely on GetDBVersion having
            ' already accepted the text as numeric and not negative.
            DBVersion = strDBVersion

            ' LCase makes the comparison case-insensitive, so "Access" and "ACCESS" both take this
            ' branch.
            If LCase(DBKind).Equals("access") Then
                '---------------------------------------------------------
                ' accessの場合
                '---------------------------------------------------------
                IsSqlServer = False
                ' The log table is checked for and created on separate short-lived connections,
                ' outside the upgrade transaction, so that it exists before the first step tries
                ' to write an entry. A failure while creating it is only logged, and the run
                ' continues.
                If False = isExistsTable("DBVersionUpPoctLog") Then
                    MakeDBVersionUpPoctLog()
                End If
                ' The driver opens its own connection and transaction. A False return means it has
                ' rolled back and left the reason in mMessage.
                If False = DBVersionUpAccess(CInt(DBVersion)) Then
                    Common.MSGB.ShowErrorMSGBox("DB Upgrade failed." & vbCrLf & "Detail:" + mMessage + "")
                    Return bRet
                End If
            Else
                '---------------------------------------------------------
                ' sqlserverの場合
                '---------------------------------------------------------
                IsSqlServer = True
                If False = isExistsTable("DBVersionUpPoctLog") Then
                    MakeDBVersionUpPoctLog()
                End If
                If False = DBVersionUpSQLServer(CInt(DBVersion)) Then
                    Common.MSGB.ShowErrorMSGBox("DB Upgrade failed." & vbCrLf & "Detail:" + mMessage + "")
                    Return bRet

                End If
            End If

            ' Reached only when the level check and the driver have both succeeded.
            bRet = True
            Return bRet

        Catch ex As Exception
            ' An exception escaping the steps above, for example from reading the settings or from
            ' CInt, is written to both logs and turned into False. Unlike the other failure paths,
            ' no message box is shown.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the schema level from the first row of INF_POCT_MASTER on its own connection and
    ''' passes it back through strDBVersion. No rows, or an empty DB_VERSION, both count as level
    ''' "0", which makes the driver build the base tables. The value must be numeric and at least
    ''' zero; otherwise the method sets mMessage and returns False. Example: a DB_VERSION of "7"
    ''' returns True with "7", while "x1" returns False with a message naming "x1".
    ''' </summary>
    Private Function GetDBVersion(ByRef strDBVersion As String) As Boolean

        Dim dba As New Common.DBCommon

        Try
            dba.Connect()

            Dim sql As String
            '---------------------------------------------------------
            'DB VERSION INF_POCT_MASTER
            '--------------------------------------------------------
            sql = "SELECT * FROM INF_POCT_MASTER"
            ' Only row 0 is consulted. The level-0 setup creates INF_POCT_MASTER with a single
            ' row, and any further rows are ignored here.
            Dim dtb As DataTable = dba.GetDataTableVerup(sql)
            If dtb.Rows.Count = 0 Then
                strDBVersion = "0"
            Else
                ' Appending an empty string turns a DBNull DB_VERSION into an empty string, so the
                ' check below handles a null value the same way as an empty one.
                strDBVersion = dtb.Rows(0).Item("DB_VERSION") & ""
                If strDBVersion.Equals("") Then
                    strDBVersion = "0"
                End If
            End If

            ' IsNumeric also accepts decimal text such as "1.5", which CInt later rounds to a
            ' whole number. Only text that is not numeric at all is rejected here.
            If Not IsNumeric(strDBVersion) Then
                mMessage = "DB version is not valid. db_version:" & strDBVersion
                Return False
            End If
            ' A negative level has no matching step. Rejecting it means the drivers' "<= 0" branch
            ' is reached only for level zero.
            If CInt(strDBVersion) < 0 Then
                mMessage = "DB version is not valid. db_version:" & strDBVersion
                Return False
            End If

            dba.Disconnect()

            Return True

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            dba.Disconnect()
            strDBVersion = "0"
            dba.Disconnect()

            ' The exception text, for example from a failed connection or query, becomes the
            ' detail that DBVersionUp shows in its error box.
            mMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the whole Access upgrade on one connection inside one transaction. The order is: the
    ''' base tables when oldVersion is 0, then steps 2 to 34, then the level write to
    ''' INF_POCT_MASTER, then the initial-data pass. Any exception rolls the transaction back,
    ''' closes the connection, puts the message in mMessage and returns False.
    ''' </summary>
    Private Function DBVersionUpAccess(ByVal oldVersion As Integer) As Boolean

        ' Running counter shared by reference with every step. It ends at 34 whatever oldVersion
        ' is, because the level-0 block and each of the 33 steps add exactly one to it in both of
        ' their branches.
        Dim newVersion As Integer = 0

        Dim dba As New Common.DBCommon

        Dim sql As String = ""

        Try
            dba.Connect()
            ' Everything from here to the commit runs on this dba, including the helper calls and
            ' the SetDBVersionUpPoctLog entries. SetDBInitData, however, constructs three of its
            ' DAOs without it.
            dba.BeginTransaction()

            ' Level 0 means there is no POCT schema yet. Each base table is dropped if present and
            ' created fresh, so any rows it held are lost. Only level 0 arrives here, because
            ' GetDBVersion rejects negative levels.
            If (oldVersion <= 0) Then
                '----------------------------------
                ' 初期テーブル作成
                '----------------------------------
                If dba.IsExistsTable("INF_POCT_MASTER") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_MASTER")
                End If
                ' INF_POCT_MASTER holds one row of settings plus DB_VERSION. DB_VERSION is
                ' TEXT(5), so the level is kept as text and is read back through IsNumeric and
                ' CInt.
                sql = "CREATE TABLE INF_POCT_MASTER (" _
                    & "  DB_VERSION TEXT(5)" _
                    & ",  BYOTO_USE_KBN TEXT(1)" _
                    & ",  MEAS_USER_AUTH_KBN TEXT(1)" _
                    & ",  MEAS_USER_ALL_AUTH_KBN TEXT(1)" _
                    & ",  NAME_CHECK_USE_KBN TEXT(1)" _
                    & ",  MEAS_NAME_CHECK_KBN TEXT(1)" _
                    & ",  PATIENT_NAME_CHECK_KBN TEXT(1)" _
                    & ")"
                dba.ExecuteSQL(sql)
                ' Seeds the single settings row with level '1' and every flag '0'. UpdateVersion
                ' later overwrites DB_VERSION on all rows, because its UPDATE has no WHERE clause.
                sql = "INSERT INTO INF_POCT_MASTER (" _
                    & "  DB_VERSION" _
                    & ",  BYOTO_USE_KBN" _
                    & ",  MEAS_USER_AUTH_KBN" _
                    & ",  MEAS_USER_ALL_AUTH_KBN" _
                    & ",  NAME_CHECK_USE_KBN" _
                    & ",  MEAS_NAME_CHECK_KBN" _
                    & ",  PATIENT_NAME_CHECK_KBN" _
                    & "  ) VALUES (" _
                    & "  '1'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ")"
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("INF_POCT_BYOTO") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_BYOTO")
                End If
                ' BYOTO_ID is the key here, as TEXT(3). The same width is used for BYOTO_ID in the
                ' location and sync tables below, so values can be copied between them without
                ' truncation.
                sql = "CREATE TABLE INF_POCT_BYOTO (" _
                    & "  BYOTO_ID TEXT(3)" _
                    & ",  BYOTO_NAME TEXT(30)" _
                    & ",  KEY_WORD1 TEXT(30)" _
                    & ",  KEY_WORD2 TEXT(30)" _
                    & ",  KEY_WORD3 TEXT(30)" _
                    & ",  CONSTRAINT PK_INF_POCT_BYOTO PRIMARY KEY (BYOTO_ID)" _
                    & ") "
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("INF_POCT_TERM_LOCATION") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_TERM_LOCATION")
                End If
                sql = "CREATE TABLE INF_POCT_TERM_LOCATION (" _
                    & "  TERM_ID TEXT(30)" _
                    & ",  BYOTO_ID TEXT(3)" _
                    & ",  CONSTRAINT PK_INF_POCT_TERM_L PRIMARY KEY (TERM_ID)" _
                    & ") "
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("INF_POCT_METER_LOCATION") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_METER_LOCATION")
                End If
                ' ENTRY_DATE is kept as 14 characters of text rather than as a date type. The
                ' other date and timestamp columns in these tables follow the same text
                ' convention.
                sql = "CREATE TABLE INF_POCT_METER_LOCATION (" _
                    & "  SERIAL_NO TEXT(20)" _
                    & ",  BYOTO_ID TEXT(3)" _
                    & ",  MACHINE_NAME TEXT(30)" _
                    & ",  ENTRY_DATE TEXT(14)" _
                    & ",  CONSTRAINT PK_INF_POCT_METER_L PRIMARY KEY (SERIAL_NO)" _
                    & ") "
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("METER_POCT_PNAME") Then
                    dba.ExecuteSQL("DROP TABLE METER_POCT_PNAME")
                End If
                ' The composite key (SERIAL_NO, SYNC_ID) lets the same SYNC_ID appear once per
                ' SERIAL_NO. WORK_POCT_PNAME_SYNC below has the same column list but is keyed on
                ' BYOTO_ID instead.
                sql = "CREATE TABLE METER_POCT_PNAME (" _
                    & "  SERIAL_NO TEXT(20)" _
                    & ",  SYNC_ID TEXT(15)" _
                    & ",  PATIENT_KANA TEXT(100)" _
                    & ",  PNAME_DISPLAY TEXT(1)" _
                    & ",  ID_TYPE TEXT(1)" _
                    & ",  MEAS_TIMEBLOCK1 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK2 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK3 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK4 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK5 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK6 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK7 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK8 TEXT(4)" _
                    & ",  TARGET_LOWER_LIMIT LONG" _
                    & ",  TARGET_UPPER_LIMIT LONG" _
                    & ",  CONSTRAINT PK_METER_POCT_PNAME PRIMARY KEY (SERIAL_NO, SYNC_ID)" _
                    & ") "
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("METER_POCT_UNAME") Then
                    dba.ExecuteSQL("DROP TABLE METER_POCT_UNAME")
                End If
                sql = "CREATE TABLE METER_POCT_UNAME (" _
                    & "  SERIAL_NO TEXT(20)" _
                    & ",  USER_ID TEXT(15)" _
                    & ",  USER_KANANAME TEXT(100)" _
                    & ",  CONSTRAINT PK_METER_POCT_UNAME PRIMARY KEY (SERIAL_NO, USER_ID)" _
                    & ") "
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("POCT_LIST_UPDATE") Then
                    dba.ExecuteSQL("DROP TABLE POCT_LIST_UPDATE")
                End If
                ' POCT_LIST_UPDATE is seeded with one row. Step 7 later widens its two TERM_ID
                ' columns to 50 characters, and step 10 adds UPDATE_TIME2 to UPDATE_TIME8.
                sql = "CREATE TABLE POCT_LIST_UPDATE (" _
                    & "  UPDATE_TIME TEXT(6)" _
                    & ",  UPDATE_TERM_ID TEXT(30)" _
                    & ",  UPDATE_TIMESTAMP TEXT(14)" _
                    & ",  UPDATE_TERM_ID_USER TEXT(30)" _
                    & ",  UPDATE_TIMESTAMP_USER TEXT(14)" _
                    & ") "
                dba.ExecuteSQL(sql)
                ' Fills only UPDATE_TIME; the other four columns stay null until something writes
                ' them. The six-character literal fills the TEXT(6) column exactly.
                sql = "INSERT INTO POCT_LIST_UPDATE (" _
                    & "  UPDATE_TIME" _
                    & "  ) VALUES (" _
                    & "  '050000'" _
                    & ")"
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("WORK_POCT_PNAME_SYNC") Then
                    dba.ExecuteSQL("DROP TABLE WORK_POCT_PNAME_SYNC")
                End If
                sql = "CREATE TABLE WORK_POCT_PNAME_SYNC (" _
                    & "  BYOTO_ID TEXT(3)" _
                    & ",  SYNC_ID TEXT(15)" _
                    & ",  PATIENT_KANA TEXT(100)" _
                    & ",  PNAME_DISPLAY TEXT(1)" _
                    & ",  ID_TYPE TEXT(1)" _
                    & ",  MEAS_TIMEBLOCK1 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK2 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK3 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK4 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK5 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK6 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK7 TEXT(4)" _
                    & ",  MEAS_TIMEBLOCK8 TEXT(4)" _
                    & ",  TARGET_LOWER_LIMIT LONG" _
                    & ",  TARGET_UPPER_LIMIT LONG" _
                    & ",  CONSTRAINT PK_WORK_POCT_PNAME_SYNC PRIMARY KEY (BYOTO_ID, SYNC_ID)" _
                    & ") "
                dba.ExecuteSQL(sql)

                '更新後のバージョンをDBVersionUpPoctLogに記録
                newVersion += 1
                ' Logs level 1 on the same connection. With "0" passed for both leading parts, the
                ' entry reads "0.0.1".
                SetDBVersionUpPoctLog(MEjor, _
                                      MEjor, _
                                      newVersion, _
                                      dba)
            Else
                ' An existing database skips the base tables but still advances the counter to 1.
                ' Each later step can then compare oldVersion with the level just below its own
                ' number.
                newVersion += 1
            End If

            ' A step runs when oldVersion is below its number, so with oldVersion 5 steps 2 to 5
            ' only bump the counter and steps 6 to 34 apply. The order matters: step 11, for
            ' instance, only changes INF_POCT_ENVIRONMENT once step 8 has created that table,
            ' because it skips a missing table.
            SetDBVersionUp2(oldVersion, newVersion, dba)
            SetDBVersionUp3(oldVersion, newVersion, dba)
            SetDBVersionUp4(oldVersion, newVersion, dba)
            SetDBVersionUp5(oldVersion, newVersion, dba)
            SetDBVersionUp6(oldVersion, newVersion, dba)
            SetDBVersionUp7(oldVersion, newVersion, dba)
            SetDBVersionUp8(oldVersion, newVersion, dba)
            SetDBVersionUp9(oldVersion, newVersion, dba)
            SetDBVersionUp10(oldVersion, newVersion, dba)
            ' Steps 11 to 34 are grouped in a separate method. newVersion is passed by reference,
            ' so the counter keeps advancing through them.
            SetDBVersionUpAfter11(oldVersion, newVersion, dba)


            'バージョンNo更新
            Call UpdateVersion(newVersion, dba)

            '初期データ作成
            Call SetDBInitData(dba)

            ' The commit follows UpdateVersion and SetDBInitData. An exception in either of them,
            ' like one in a step, therefore reaches the rollback below instead of being committed.
            dba.CommitTransaction()
            dba.Disconnect()

            Return True

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            ' The rollback is issued before Disconnect, since the transaction was opened on this
            ' connection. mMessage then carries the exception text to DBVersionUp's error box.
            dba.RollbackTransaction()
            dba.Disconnect()
            mMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Applies steps 11 to 34 in ascending order with the same oldVersion and counter. Each step
    ''' adds one, so the counter arrives here at 10 and leaves at 34. Both drivers call this method,
    ''' so a new step appended after step 34 here runs for both back ends. Its number must be 35, so
    ''' that the counter keeps matching the step numbers.
    ''' </summary>
    Private Sub SetDBVersionUpAfter11(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        SetDBVersionUp11(oldVersion, newVersion, dba)
        SetDBVersionUp12(oldVersion, newVersion, dba)
        SetDBVersionUp13(oldVersion, newVersion, dba)
        SetDBVersionUp14(oldVersion, newVersion, dba)
        SetDBVersionUp15(oldVersion, newVersion, dba)
        SetDBVersionUp16(oldVersion, newVersion, dba)
        SetDBVersionUp17(oldVersion, newVersion, dba)
        SetDBVersionUp18(oldVersion, newVersion, dba)
        SetDBVersionUp19(oldVersion, newVersion, dba)
        SetDBVersionUp20(oldVersion, newVersion, dba)
        SetDBVersionUp21(oldVersion, newVersion, dba)
        SetDBVersionUp22(oldVersion, newVersion, dba)
        SetDBVersionUp23(oldVersion, newVersion, dba)
        SetDBVersionUp24(oldVersion, newVersion, dba)
        SetDBVersionUp25(oldVersion, newVersion, dba)
        SetDBVersionUp26(oldVersion, newVersion, dba)
        SetDBVersionUp27(oldVersion, newVersion, dba)
        SetDBVersionUp28(oldVersion, newVersion, dba)
        SetDBVersionUp29(oldVersion, newVersion, dba)
        SetDBVersionUp30(oldVersion, newVersion, dba)
        SetDBVersionUp31(oldVersion, newVersion, dba)
        SetDBVersionUp32(oldVersion, newVersion, dba)
        SetDBVersionUp33(oldVersion, newVersion, dba)
        SetDBVersionUp34(oldVersion, newVersion, dba)
    End Sub

    ''' <summary>
    ''' SQL Server counterpart of DBVersionUpAccess with the same flow: base tables at level 0,
    ''' steps 2 to 34 through the same step methods, the level write, the initial data and a single
    ''' commit. Only the base-table DDL differs, using nvarchar for text and int for the two limit
    ''' columns. The shared steps take their types from IsSqlServer, which DBVersionUp sets to True
    ''' before this call.
    ''' </summary>
    Private Function DBVersionUpSQLServer(ByVal oldVersion As Integer) As Boolean
        Dim newVersion As Integer = 0
        Dim dba As New Common.DBCommon
        Dim sql As String = ""

        Try
            dba.Connect()
            dba.BeginTransaction()

            ' As in the Access driver, only level 0 arrives here, and existing base tables are
            ' dropped before they are recreated.
            If (oldVersion <= 0) Then
                '----------------------------------
                ' 初期テーブル作成
                '----------------------------------
                If dba.IsExistsTable("INF_POCT_MASTER") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_MASTER")
                End If

                ' Column widths mirror the Access TEXT(n) definitions one for one, so both back
                ' ends hold the same maximum lengths.
                sql = "CREATE TABLE INF_POCT_MASTER (" _
                    & "  DB_VERSION nvarchar(5)" _
                    & ",  BYOTO_USE_KBN nvarchar(1)" _
                    & ",  MEAS_USER_AUTH_KBN nvarchar(1)" _
                    & ",  MEAS_USER_ALL_AUTH_KBN nvarchar(1)" _
                    & ",  NAME_CHECK_USE_KBN nvarchar(1)" _
                    & ",  MEAS_NAME_CHECK_KBN nvarchar(1)" _
                    & ",  PATIENT_NAME_CHECK_KBN nvarchar(1)" _
                    & ")"
                dba.ExecuteSQL(sql)

                sql = "INSERT INTO INF_POCT_MASTER (" _
                    & "  DB_VERSION" _
                    & ",  BYOTO_USE_KBN" _
                    & ",  MEAS_USER_AUTH_KBN" _
                    & ",  MEAS_USER_ALL_AUTH_KBN" _
                    & ",  NAME_CHECK_USE_KBN" _
                    & ",  MEAS_NAME_CHECK_KBN" _
                    & ",  PATIENT_NAME_CHECK_KBN" _
                    & "  ) VALUES (" _
                    & "  '1'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ",  '0'" _
                    & ")"
                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("INF_POCT_BYOTO") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_BYOTO")
                End If

                sql = "CREATE TABLE INF_POCT_BYOTO (" _
                    & "  BYOTO_ID nvarchar(3)" _
                    & ",  BYOTO_NAME nvarchar(30)" _
                    & ",  KEY_WORD1 nvarchar(30)" _
                    & ",  KEY_WORD2 nvarchar(30)" _
                    & ",  KEY_WORD3 nvarchar(30)" _
                    & ",  CONSTRAINT PK_INF_POCT_BYOTO PRIMARY KEY (BYOTO_ID)" _
                    & ") "

                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("INF_POCT_TERM_LOCATION") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_TERM_LOCATION")
                End If

                sql = "CREATE TABLE INF_POCT_TERM_LOCATION (" _
                    & "  TERM_ID nvarchar(30)" _
                    & ",  BYOTO_ID nvarchar(3)" _
                    & ",  CONSTRAINT PK_INF_POCT_TERM_L PRIMARY KEY (TERM_ID)" _
                    & ") "

                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("INF_POCT_METER_LOCATION") Then
                    dba.ExecuteSQL("DROP TABLE INF_POCT_METER_LOCATION")
                End If

                sql = "CREATE TABLE INF_POCT_METER_LOCATION (" _
                    & "  SERIAL_NO nvarchar(20)" _
                    & ",  BYOTO_ID nvarchar(3)" _
                    & ",  MACHINE_NAME nvarchar(30)" _
                    & ",  ENTRY_DATE nvarchar(14)" _
                    & ",  CONSTRAINT PK_INF_POCT_METER_L PRIMARY KEY (SERIAL_NO)" _
                    & ") "

                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("METER_POCT_PNAME") Then
                    dba.ExecuteSQL("DROP TABLE METER_POCT_PNAME")
                End If

                ' TARGET_LOWER_LIMIT and TARGET_UPPER_LIMIT are int here, where the Access version
                ' uses LONG. Both are 32-bit integers, so the range of values matches.
                sql = "CREATE TABLE METER_POCT_PNAME (" _
                    & "  SERIAL_NO nvarchar(20)" _
                    & ",  SYNC_ID nvarchar(15)" _
                    & ",  PATIENT_KANA nvarchar(100)" _
                    & ",  PNAME_DISPLAY nvarchar(1)" _
                    & ",  ID_TYPE nvarchar(1)" _
                    & ",  MEAS_TIMEBLOCK1 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK2 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK3 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK4 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK5 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK6 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK7 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK8 nvarchar(4)" _
                    & ",  TARGET_LOWER_LIMIT int" _
                    & ",  TARGET_UPPER_LIMIT int" _
                    & ",  CONSTRAINT PK_METER_POCT_PNAME PRIMARY KEY (SERIAL_NO, SYNC_ID)" _
                    & ") "

                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("METER_POCT_UNAME") Then
                    dba.ExecuteSQL("DROP TABLE METER_POCT_UNAME")
                End If

                sql = "CREATE TABLE METER_POCT_UNAME (" _
                    & "  SERIAL_NO nvarchar(20)" _
                    & ",  USER_ID nvarchar(15)" _
                    & ",  USER_KANANAME nvarchar(100)" _
                    & ",  CONSTRAINT PK_METER_POCT_UNAME PRIMARY KEY (SERIAL_NO, USER_ID)" _
                    & ") "

                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("POCT_LIST_UPDATE") Then
                    dba.ExecuteSQL("DROP TABLE POCT_LIST_UPDATE")
                End If

                sql = "CREATE TABLE POCT_LIST_UPDATE (" _
                    & "  UPDATE_TIME nvarchar(6)" _
                    & ",  UPDATE_TERM_ID nvarchar(30)" _
                    & ",  UPDATE_TIMESTAMP nvarchar(14)" _
                    & ",  UPDATE_TERM_ID_USER nvarchar(30)" _
                    & ",  UPDATE_TIMESTAMP_USER nvarchar(14)" _
                    & ") "

                dba.ExecuteSQL(sql)

                sql = "INSERT INTO POCT_LIST_UPDATE (" _
                    & "  UPDATE_TIME" _
                    & "  ) VALUES (" _
                    & "  '050000'" _
                    & ")"

                dba.ExecuteSQL(sql)

                If dba.IsExistsTable("WORK_POCT_PNAME_SYNC") Then
                    dba.ExecuteSQL("DROP TABLE WORK_POCT_PNAME_SYNC")
                End If

                sql = "CREATE TABLE WORK_POCT_PNAME_SYNC (" _
                    & "  BYOTO_ID nvarchar(3)" _
                    & ",  SYNC_ID nvarchar(15)" _
                    & ",  PATIENT_KANA nvarchar(100)" _
                    & ",  PNAME_DISPLAY nvarchar(1)" _
                    & ",  ID_TYPE nvarchar(1)" _
                    & ",  MEAS_TIMEBLOCK1 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK2 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK3 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK4 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK5 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK6 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK7 nvarchar(4)" _
                    & ",  MEAS_TIMEBLOCK8 nvarchar(4)" _
                    & ",  TARGET_LOWER_LIMIT int" _
                    & ",  TARGET_UPPER_LIMIT int" _
                    & ",  CONSTRAINT PK_WORK_POCT_PNAME_SYNC PRIMARY KEY (BYOTO_ID, SYNC_ID)" _
                    & ") "

                dba.ExecuteSQL(sql)

                ' From here on the counter logic is the same as in the Access driver: 1 after the
                ' base tables and 34 after the last step.
                newVersion += 1

                SetDBVersionUpPoctLog(MEjor, _
                                      MEjor, _
                                      newVersion, _
                                      dba)

            Else
                newVersion += 1
            End If

            SetDBVersionUp2(oldVersion, newVersion, dba)
            SetDBVersionUp3(oldVersion, newVersion, dba)
            SetDBVersionUp4(oldVersion, newVersion, dba)
            SetDBVersionUp5(oldVersion, newVersion, dba)
            SetDBVersionUp6(oldVersion, newVersion, dba)
            SetDBVersionUp7(oldVersion, newVersion, dba)
            SetDBVersionUp8(oldVersion, newVersion, dba)
            SetDBVersionUp9(oldVersion, newVersion, dba)
            SetDBVersionUp10(oldVersion, newVersion, dba)
            ' Steps 11 to 34 run through the same grouped method that the Access driver uses.
            SetDBVersionUpAfter11(oldVersion, newVersion, dba)

            'バージョンNo更新
            Call UpdateVersion(newVersion, dba)

            '初期データ作成
            Call SetDBInitData(dba)

            ' Committed only after the level write and the initial data have succeeded. Any
            ' exception before this point skips to the rollback.
            dba.CommitTransaction()
            dba.Disconnect()

            Return True

        Catch ex As Exception

            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            ' Same cleanup order as the Access driver: roll back on this connection, close it,
            ' then hand the text to mMessage.
            dba.RollbackTransaction()
            dba.Disconnect()
            mMessage = ex.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Checks whether a table has a column by fetching at most one row with SELECT TOP 1 * and
    ''' scanning the returned DataTable's column names. It relies on that DataTable carrying its
    ''' columns even when the table has no rows. Any exception, for example from a missing table, is
    ''' logged and reported as False. Example: ("INF_POCT_MASTER", "FUTURE_MINUTE") returns True
    ''' once step 31 has added that column.
    ''' </summary>
    Private Function isExistsColumn(ByVal strTableName As String, ByVal strColumnName As String, ByRef dba As Common.DBCommon) As Boolean

        '-----------------------------------------------------
        ' スキーマ テーブルからカラムが存在するか確認する
        '-----------------------------------------------------
        Dim sql As String = "SELECT TOP 1 * FROM " & strTableName

        Try
            ' Uses the caller's connection rather than opening a new one, so the check runs
            ' against the same dba that the surrounding step is altering.
            Dim dtb As DataTable = dba.GetDataTable(sql)
            Dim loopCol As Integer
            ' Starts as False, so a table with no matching column falls through the loop and
            ' returns False.
            isExistsColumn = False
            For loopCol = 0 To dtb.Columns.Count - 1

                ' Exit Function leaves at the first match, with the return value already set to
                ' True.
                If dtb.Columns(loopCol).ColumnName = strColumnName Then
                    isExistsColumn = True
                    Exit Function
                End If
            Next loopCol

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            ' A failed query yields False. A caller that has not checked for the table first then
            ' issues an ALTER TABLE, and the exception from that statement propagates to the
            ' driver's rollback.
            isExistsColumn = False

        End Try

    End Function
    ''' <summary>
    ''' テキストで列追加する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddTextColumn(ByVal prmTableName As String, _
                             ByVal prmColumnName As String, _
                             ByVal prmColumnLength As Integer, _
                             ByRef dba As Common.DBCommon)

        ' Adds a text column of the given length without checking whether it already exists, so
        ' callers guard it with isExistsColumn. The statement form follows IsSqlServer. Example:
        ' ("INF_POCT_MASTER", "UNSAVE_DATA_CHK", 1) gives ALTER TABLE INF_POCT_MASTER ADD COLUMN
        ' UNSAVE_DATA_CHK TEXT(1) on Access and ALTER TABLE INF_POCT_MASTER ADD UNSAVE_DATA_CHK
        ' nvarchar(1) on SQL Server. No DEFAULT is given, so existing rows hold null in the new
        ' column.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        Dim tableType As String = "COLUMN"

        ' SQL Server's ALTER TABLE ... ADD takes no COLUMN keyword, so tableType is blanked. Only
        ' an extra space is left in its place, which the parser ignores.
        If IsSqlServer Then
            cmdType = "nvarchar"
            tableType = ""
        End If

        sql = "ALTER TABLE " & prmTableName & " ADD " & tableType & " " & prmColumnName & " " & cmdType & _
            "(" & prmColumnLength & ")"

        ' Runs on the caller's dba, and any error propagates to the caller and from there to the
        ' driver's rollback.
        dba.ExecuteSQL(sql)

    End Sub

    'バージョンNo更新
    Private Sub UpdateVersion(ByVal version As Integer, ByRef dba As Common.DBCommon)
        ' Writes the final counter value into DB_VERSION of INF_POCT_MASTER. Both drivers pass the
        ' counter after step 34, so a successful run stores 34 whatever level it started from.
        Dim sql As String = ""

        sql = "UPDATE INF_POCT_MASTER SET "
        sql += " DB_VERSION = ' " & version & "'"
        dba.ExecuteSQL(sql)

    End Sub

    ''' <summary>
    ''' DBバージョンアップ2
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp2(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 2 recreates the error log table and the error master, seeds the master, and adds
        ' USE_POCT_UNREGIST to INF_POCT_MASTER. Like every step, it applies its changes when
        ' oldVersion <= newVersion, where newVersion arrives holding the previous step's number;
        ' for step 2 that means oldVersion 0 or 1. Both branches add one to newVersion, so it
        ' leaves as 2 either way.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If

        If oldVersion <= newVersion Then
            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            If dba.IsExistsTable("INF_POCT_ERROR_LOG") Then
                ' Dropping the table first lets the CREATE below succeed on any database, but it
                ' discards any rows already logged in INF_POCT_ERROR_LOG.
                dba.ExecuteSQL("DROP TABLE INF_POCT_ERROR_LOG")
            End If
            ' These widths match the step 16 report table DATA_METER_RPT_002, which has SERIAL_NO,
            ' ERROR_ID, ERROR_INFO and ERROR_DATE with the same lengths.
            sql = "CREATE TABLE INF_POCT_ERROR_LOG (" _
                & "  SERIAL_NO " & cmdType & "(20)" _
                & ",  ERROR_ID " & cmdType & "(2)" _
                & ",  ERROR_INFO " & cmdType & "(5)" _
                & ",  ERROR_DATE " & cmdType & "(12)" _
                & ") "
            dba.ExecuteSQL(sql)

            If dba.IsExistsTable("MST_POCT_ERROR") Then
                dba.ExecuteSQL("DROP TABLE MST_POCT_ERROR")
            End If

            ' ERROR_ID is the primary key, so each seed row below needs a distinct id. A duplicate
            ' would throw and roll the whole upgrade back.
            sql = "CREATE TABLE MST_POCT_ERROR (" _
                & "  ERROR_ID " & cmdType & "(2)" _
                & ",  ERROR_NO " & cmdType & "(10)" _
                & ",  ERROR_EXPLANATION " & cmdType & "(255)" _
                & ",  ERROR_DISP_ENABLE " & cmdType & "(1)" _
                & ",  CONSTRAINT PK_MST_POCT_ERROR PRIMARY KEY (ERROR_ID)" _
                & ") "
            dba.ExecuteSQL(sql)

            ' Twenty-two rows are seeded: the "*" row with display flag "0", then ids 01 to 21,
            ' all with display flag "1". Each id must fit ERROR_ID's two characters, and each text
            ' must fit ERROR_EXPLANATION's 255.
            InsertMsgPoctError("*", "E-??", "Undefined error", "0", dba)
            InsertMsgPoctError("01", "E-1A", "Used sensor error", "1", dba)
            InsertMsgPoctError("02", "E-1B", "Reagent dispensing error", "1", dba)
            InsertMsgPoctError("03", "E-1C", "F-4 insertion error", "1", dba)
            InsertMsgPoctError("04", "E-1D", "Sensor pattern error", "1", dba)
            InsertMsgPoctError("05", "E-1E", "Reagent detection error", "1", dba)
            InsertMsgPoctError("06", "E-1F", "Hematocrit data error", "1", dba)
            InsertMsgPoctError("07", "E-4", "Battery voltage error", "1", dba)
            InsertMsgPoctError("08", "E-6", "External temperature error", "1", dba)
            InsertMsgPoctError("09", "E-7", "Temperature variation error", "1", dba)
            InsertMsgPoctError("10", "E-8", "Temperature increase error", "1", dba)
            InsertMsgPoctError("11", "E-11", "Memory checksum error", "1", dba)
            InsertMsgPoctError("12", "E-13A", "Double dose detection error", "1", dba)
            InsertMsgPoctError("13", "E-13B", "USB cable detection during measurement", "1", dba)
            InsertMsgPoctError("14", "E-13C", "Insufficient sample error", "1", dba)
            InsertMsgPoctError("15", "E-14", "Hematocrit measurement range error", "1", dba)
            InsertMsgPoctError("16", "E-21A", "Glu self check error", "1", dba)
            InsertMsgPoctError("17", "E-21B", "Hct self check error", "1", dba)
            InsertMsgPoctError("18", "E-23", "Thermometer failure error", "1", dba)
            InsertMsgPoctError("19", "E-26", "Measurement target (Cont detection)", "1", dba)
            InsertMsgPoctError("20", "E-27", "Measurement target (Glu detection) ", "1", dba)
            InsertMsgPoctError("21", "E-28", "F-Code not matched", "1", dba)

            ' The column check lets this addition succeed on a database that already has the
            ' column, since INF_POCT_MASTER itself is not rebuilt in this step.
            If isExistsColumn("INF_POCT_MASTER", "USE_POCT_UNREGIST", dba) = False Then
                AddTextColumn("INF_POCT_MASTER", "USE_POCT_UNREGIST", 1, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            ' Logged only in the applying branch, so a skipped step writes no log entry.
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' Inserts one MST_POCT_ERROR row on the caller's connection by building the INSERT text with
    ''' each value placed between single quotes. ErrorId must be at most 2 characters, ErrorNo at
    ''' most 10 and ErrorDispEnable 1, to fit the columns created in step 2.
    ''' </summary>
    Private Sub InsertMsgPoctError(ByVal ErrorId As String, ByVal ErrorNo As String, ByVal ErrorEx As String, ByVal ErrorDispEnable As String, ByRef dba As Common.DBCommon)
        Dim sql As String = ""

        sql = "INSERT INTO MST_POCT_ERROR ( "
        sql += " ERROR_ID, "
        sql += " ERROR_NO, "
        sql += " ERROR_EXPLANATION, "
        sql += " ERROR_DISP_ENABLE"
        sql += " ) VALUES ( "
        sql += " '" & ErrorId & "', "
        sql += " '" & ErrorNo & "', "
        sql += " '" & ErrorEx & "', "
        sql += " '" & ErrorDispEnable & "')"
        dba.ExecuteSQL(sql)

    End Sub

#Region "DBVersionUP3以降"

    ''' <summary>
    ''' DBバージョンアップ3
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp3(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 3 applies when oldVersion is 2 or lower. It adds the one-character
        ' ALERT_SAME_MEAS_DATETIME column to INF_POCT_MASTER if the column is not there yet.
        ' Existing rows hold null in it, since AddTextColumn writes no default.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If

        If oldVersion <= newVersion Then
            If isExistsColumn("INF_POCT_MASTER", "ALERT_SAME_MEAS_DATETIME", dba) = False Then
                AddTextColumn("INF_POCT_MASTER", "ALERT_SAME_MEAS_DATETIME", 1, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ4
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp4(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 4 applies for oldVersion 3 or lower. cmdType and cmdNumType become TEXT and LONG on
        ' Access or nvarchar and int on SQL Server, and every CREATE TABLE in the later steps uses
        ' the same pair.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            If dba.IsExistsTable("DATA_POCT_UNREGIST") Then
                ' Dropping an existing DATA_POCT_UNREGIST discards its rows. Step 8 drops and
                ' recreates this table again with a TERM_ID column, so a database upgraded from
                ' below level 4 builds it twice in one run.
                dba.ExecuteSQL("DROP TABLE DATA_POCT_UNREGIST")
            End If

            sql = "CREATE TABLE DATA_POCT_UNREGIST ("
            sql += "    PRODUCT_CD " & cmdType & "(20)"
            sql += "    ,SERIAL_NO " & cmdType & "(20)"
            sql += "    ,PATIENT_ID " & cmdType & "(15)"
            sql += "    ,MEAS_USERID " & cmdType & "(15)"
            sql += "    ,MEAS_DAY " & cmdType & "(8) "
            sql += "    ,MEAS_TIME " & cmdType & "(4) "
            sql += "    ,MEAS_SEQ " & cmdType & "(10)"
            sql += "    ,GLUCOSE " & cmdNumType
            sql += "    ,HL_FLG " & cmdType & "(1) "
            sql += "    ,MARK " & cmdType & "(1) "
            sql += "    ,MEAS_TZ " & cmdType & "(1) "
            sql += "    ,CAUSE_FLG " & cmdType & "(1) "
            sql += "    ,SENSOR_LOTNO " & cmdType & "(20)"
            sql += "    ,PATIENT_ID_STATUS " & cmdType & "(2) "
            sql += "    ,MEAS_USERID_STATUS " & cmdType & "(2) "
            sql += "    ,SOFT_VER " & cmdType & "(4) "
            sql += "    ,REGIST_DATETIME " & cmdType & "(14)"

            ' GLUCOSE is part of the primary key along with SERIAL_NO, MEAS_DAY, MEAS_TIME and
            ' MEAS_SEQ, so two rows that differ only in glucose value can both be stored.
            sql += "   ,CONSTRAINT PK_DATA_POCT_UNREGIST PRIMARY KEY (SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE )"

            sql += "   )"

            dba.ExecuteSQL(sql)

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ5
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp5(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 5 applies for oldVersion 4 or lower. It adds the two one-character alert columns to
        ' INF_POCT_MASTER, each only when it is missing, so a table that already has the first
        ' column still gets the second.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            If isExistsColumn("INF_POCT_MASTER", "ALERT_HIGH_VALUE_OVER", dba) = False Then
                AddTextColumn("INF_POCT_MASTER", "ALERT_HIGH_VALUE_OVER", 1, dba)
            End If

            If isExistsColumn("INF_POCT_MASTER", "ALERT_LOW_VALUE_UNDER", dba) = False Then
                AddTextColumn("INF_POCT_MASTER", "ALERT_LOW_VALUE_UNDER", 1, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ6
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp6(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 6 applies for oldVersion 5 or lower. Unlike steps 2, 4 and 8, it creates
        ' POCT_RESERVE_MEAS_USER only if the table is absent and never drops it, so existing rows
        ' survive.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            If dba.IsExistsTable("POCT_RESERVE_MEAS_USER") = False Then
                sql = "CREATE TABLE POCT_RESERVE_MEAS_USER ("

                sql += "    BYOTO_ID " & cmdType & "(3)"
                sql += "    ,USER_ID " & cmdType & "(15)"
                sql += "    ,REGIST_DATE " & cmdType & "(8)"

                ' The key (BYOTO_ID, USER_ID) allows one row per USER_ID for each BYOTO_ID.
                sql += "   ,CONSTRAINT PK_POCT_RESERVE_MEAS_USER PRIMARY KEY (BYOTO_ID, USER_ID )"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ7
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp7(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 7 applies for oldVersion 6 or lower. It widens UPDATE_TERM_ID and
        ' UPDATE_TERM_ID_USER in POCT_LIST_UPDATE to 50 characters and rebuilds
        ' WORK_POCT_UNAME_SYNC with a BYOTO_ID key. Each change is made only when its table
        ' already exists.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""

            strTableName = "POCT_LIST_UPDATE"

            '---------------------------------------------------------
            ' カラム変更
            '---------------------------------------------------------
            If dba.IsExistsTable(strTableName) = True Then
                ' ALTER COLUMN restates the full type, taking the width from the 30 characters set
                ' at level 0 to 50. The same statement text serves both back ends, with cmdType
                ' supplying the type.
                sql = "ALTER TABLE " & strTableName & " ALTER COLUMN "
                sql += "UPDATE_TERM_ID " & cmdType & "(50) "
                dba.ExecuteSQL(sql)

                sql = "ALTER TABLE " & strTableName & " ALTER COLUMN "
                sql += "UPDATE_TERM_ID_USER " & cmdType & "(50) "
                dba.ExecuteSQL(sql)
            End If

            '---------------------------------------------------------
            ' テーブル再作成
            '---------------------------------------------------------
            strTableName = "WORK_POCT_UNAME_SYNC"
            ' This step does not create WORK_POCT_UNAME_SYNC when it is absent. An existing table
            ' is dropped and recreated, which empties it.
            If dba.IsExistsTable(strTableName) = True Then
                sql = "DROP TABLE " & strTableName
                dba.ExecuteSQL(sql)
                sql = "CREATE TABLE " & strTableName & " ("

                sql += "    BYOTO_ID " & cmdType & "(3)"
                sql += "    ,USER_ID " & cmdType & "(15)"
                sql += "    ,USER_KANANAME " & cmdType & "(100)"

                ' The constraint name is built from the table name, giving
                ' PK_WORK_POCT_UNAME_SYNC. Later steps use the same PK_ pattern, and step 27
                ' relies on that naming when it looks for keys to drop on Access.
                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (BYOTO_ID, USER_ID )"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ8
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp8(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 8 applies for oldVersion 7 or lower and rebuilds three tables from scratch:
        ' DATA_POCT_RPT_001, INF_POCT_ENVIRONMENT and DATA_POCT_UNREGIST. Each one is dropped if
        ' present, so any rows it held are discarded. The later initial-data pass calls InitRegist
        ' for this machine's INF_POCT_ENVIRONMENT row when none exists.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""

            strTableName = "DATA_POCT_RPT_001"

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            If dba.IsExistsTable(strTableName) = True Then
                sql = "DROP TABLE " & strTableName
                dba.ExecuteSQL(sql)
            End If

            sql = "CREATE TABLE " & strTableName & " ("
            sql += "    TERM_ID " & cmdType & "(30)"
            sql += "    ,GROUP_SEQ " & cmdNumType
            sql += "    ,DATA_SEQ " & cmdNumType
            sql += "    ,SERIAL_NO " & cmdType & "(20)"
            sql += "    ,MEAS_SEQ " & cmdType & "(10)"
            sql += "    ,PATIENT_ID " & cmdType & "(15)"
            sql += "    ,MEAS_DAY " & cmdType & "(8)"
            sql += "    ,MEAS_TIME " & cmdType & "(4)"
            sql += "    ,SAVE_TZ " & cmdType & "(1)"
            sql += "    ,GLUCOSE " & cmdNumType
            sql += "    ,HOSTSEND_FLG " & cmdType & "(1)"
            sql += "    ,HL_FLG " & cmdType & "(1)"
            sql += "    ,MARK " & cmdType & "(1)"
            sql += "    ,CAUSE_FLG " & cmdType & "(1)"
            sql += "    ,MEAS_USERID " & cmdType & "(15)"
            sql += "    ,SENSOR_LOTNO " & cmdType & "(20)"
            sql += "    ,SEND_TARGET_FLG " & cmdType & "(20)"

            ' The key (TERM_ID, GROUP_SEQ, DATA_SEQ) is reused by the report tables created in
            ' steps 15, 16, 22, 23, 24 and 28.
            sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ )"

            sql += "   )"

            dba.ExecuteSQL(sql)

            strTableName = "INF_POCT_ENVIRMENT"
            ' INF_POCT_ENVIRMENT is removed as well as INF_POCT_ENVIRONMENT, so a database holding
            ' a table under either name ends with only the table created below.
            If dba.IsExistsTable(strTableName) = True Then
                sql = "DROP TABLE " & strTableName
                dba.ExecuteSQL(sql)
            End If

            strTableName = "INF_POCT_ENVIRONMENT"
            If dba.IsExistsTable(strTableName) = True Then
                sql = "DROP TABLE " & strTableName
                dba.ExecuteSQL(sql)
            End If

            ' Created with only its key column. The three setting columns are added by the
            ' separate ALTER TABLE below, each with a DEFAULT.
            sql = "CREATE TABLE " & strTableName & " ("
            sql += "    TERM_ID " & cmdType & "(30)"

            sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID )"

            sql += "   )"

            dba.ExecuteSQL(sql)

            ' Access needs ADD COLUMN while SQL Server takes plain ADD; the column list that
            ' follows is the same for both.
            If IsSqlServer Then
                sql = "ALTER TABLE " & strTableName & " ADD "
            Else
                sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
            End If
            ' The three columns are added in one statement, separated by commas. The defaults 0, 1
            ' and 0 are written without quotes and apply to rows inserted without a value for
            ' those columns.
            sql += "  AUTO_PRINT_FLG " & cmdType & "(1) DEFAULT 0 "
            sql += " ,AUTO_METER_WRITE_FLG " & cmdType & "(1) DEFAULT 1 "

            sql += " ,DATA_READ_MODE " & cmdType & "(1) DEFAULT 0 "

            dba.ExecuteSQL(sql)


            strTableName = "DATA_POCT_UNREGIST"
            ' This is the second definition of DATA_POCT_UNREGIST, after the one in step 4.
            ' Recreating it puts TERM_ID first and into the key, and any rows stored before are
            ' lost.
            If dba.IsExistsTable("DATA_POCT_UNREGIST") = True Then
                sql = "DROP TABLE DATA_POCT_UNREGIST "
                dba.ExecuteSQL(sql)
            End If
            sql = "CREATE TABLE " & strTableName & " ("

            sql += "    TERM_ID " & cmdType & "(30)"
            sql += "    ,PRODUCT_CD " & cmdType & "(20)"
            sql += "    ,SERIAL_NO " & cmdType & "(20)"
            sql += "    ,PATIENT_ID " & cmdType & "(15)"
            sql += "    ,MEAS_USERID " & cmdType & "(15)"
            sql += "    ,MEAS_DAY " & cmdType & "(8)"
            sql += "    ,MEAS_TIME " & cmdType & "(4)"
            sql += "    ,MEAS_SEQ " & cmdType & "(10)"
            sql += "    ,GLUCOSE  " & cmdNumType
            sql += "    ,HL_FLG " & cmdType & "(1)"
            sql += "    ,MARK " & cmdType & "(1)"
            sql += "    ,MEAS_TZ " & cmdType & "(1)"
            sql += "    ,CAUSE_FLG " & cmdType & "(1)"
            sql += "    ,SENSOR_LOTNO " & cmdType & "(20)"
            sql += "    ,PATIENT_ID_STATUS " & cmdType & "(2)"
            sql += "    ,MEAS_USERID_STATUS " & cmdType & "(2)"
            sql += "    ,SOFT_VER " & cmdType & "(4)"
            sql += "    ,REGIST_DATETIME " & cmdType & "(14)"

            ' The key now starts with TERM_ID, so the same measurement from one meter can be
            ' stored once per TERM_ID.
            sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE )"

            sql += "   )"

            dba.ExecuteSQL(sql)

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ9
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp9(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 9 applies for oldVersion 8 or lower. It adds INIT_USER_ID, 15 characters with a
        ' default, to INF_POCT_MASTER when the table exists and the column is missing.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If dba.IsExistsTable(strTableName) = True Then
                If isExistsColumn(strTableName, "INIT_USER_ID", dba) = False Then
                    ' The two back ends take the default literal differently: SQL Server gets it
                    ' between single quotes, Access gets it unquoted after DEFAULT. The keyword
                    ' also differs, ADD against ADD COLUMN.
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  INIT_USER_ID " & cmdType & "(15) DEFAULT 'MEQNET' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  INIT_USER_ID " & cmdType & "(15) DEFAULT MEQNET "
                    End If
                    dba.ExecuteSQL(sql)
                End If
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ10
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp10(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 10 applies for oldVersion 9 or lower. It adds UPDATE_TIME2 to UPDATE_TIME8 to
        ' POCT_LIST_UPDATE and USE_POCT_DELETE_KBN to INF_POCT_MASTER. Each block sets colName,
        ' colLen and colInitValue, then issues an ADD only if the column is missing.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "POCT_LIST_UPDATE"
            If dba.IsExistsTable(strTableName) = True Then
                colInitValue = ""
                colName = "UPDATE_TIME2"
                colLen = "6"
                colInitValue = "110000"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        ' Worked example for UPDATE_TIME2 on SQL Server: ALTER TABLE
                        ' POCT_LIST_UPDATE ADD UPDATE_TIME2 nvarchar(6) DEFAULT '110000'. The
                        ' Access line below gives ALTER TABLE POCT_LIST_UPDATE ADD COLUMN
                        ' UPDATE_TIME2 TEXT(6) DEFAULT 110000.
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "UPDATE_TIME3"
                colLen = "6"
                colInitValue = "170000"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "UPDATE_TIME4"
                colLen = "6"
                colInitValue = "210000"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "UPDATE_TIME5"
                colLen = "6"
                colInitValue = ""
                ' UPDATE_TIME5 to UPDATE_TIME8 take their DEFAULT text from colInitValue between
                ' quotes on SQL Server, while the Access form leaves out the DEFAULT clause.
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "UPDATE_TIME6"
                colLen = "6"
                colInitValue = ""
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "UPDATE_TIME7"
                colLen = "6"
                colInitValue = ""
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "UPDATE_TIME8"
                colLen = "6"
                colInitValue = ""
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

            End If

            strTableName = "INF_POCT_MASTER"
            ' USE_POCT_DELETE_KBN gets default 0 through the same pattern, added only when
            ' INF_POCT_MASTER exists and lacks the column.
            If dba.IsExistsTable(strTableName) = True Then
                colInitValue = ""
                colName = "USE_POCT_DELETE_KBN"
                colLen = "1"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ11
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp11(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 11 applies for oldVersion 10 or lower. It adds the 20-character APPROVAL_SETTING
        ' column, default 111111, to INF_POCT_ENVIRONMENT. It depends on step 8 having created
        ' that table and leaves a database without it unchanged.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_ENVIRONMENT"
            If dba.IsExistsTable(strTableName) = True Then
                colInitValue = ""
                colName = "APPROVAL_SETTING"
                colLen = "20"
                colInitValue = "111111"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ12
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp12(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 12 applies for oldVersion 11 or lower. It adds eight setting columns to
        ' INF_POCT_MASTER in pairs: a one-character _DIGIT_USE flag and a two-character _DIGIT
        ' value for each of WRITE_PATIENT_ID, WRITE_MEAS_ID, READ_PATIENT_ID and READ_MEAS_ID. All
        ' eight default to 0, and each is added only if absent.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If dba.IsExistsTable(strTableName) = True Then
                colInitValue = ""
                colName = "WRITE_PATIENT_ID_DIGIT_USE"
                colLen = "1"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                ' The _DIGIT columns are two characters wide, so they hold values up to 99 written
                ' as text.
                colName = "WRITE_PATIENT_ID_DIGIT"
                colLen = "2"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "WRITE_MEAS_ID_DIGIT_USE"
                colLen = "1"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "WRITE_MEAS_ID_DIGIT"
                colLen = "2"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "READ_PATIENT_ID_DIGIT_USE"
                colLen = "1"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "READ_PATIENT_ID_DIGIT"
                colLen = "2"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "READ_MEAS_ID_DIGIT_USE"
                colLen = "1"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "READ_MEAS_ID_DIGIT"
                colLen = "2"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ13
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp13(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 13 applies for oldVersion 12 or lower. It adds three one-character flags to
        ' INF_POCT_MASTER: HILO_DATA_ALERT and ABNORMAL_DATA_ALERT default to 1, and
        ' HILO_DATA_KARTE_SEND defaults to 0.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If dba.IsExistsTable(strTableName) = True Then
                colInitValue = ""
                colName = "HILO_DATA_ALERT"
                colLen = "1"
                colInitValue = "1"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "HILO_DATA_KARTE_SEND"
                colLen = "1"
                colInitValue = "0"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "ABNORMAL_DATA_ALERT"
                colLen = "1"
                colInitValue = "1"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT '" & colInitValue & "' "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") DEFAULT " & colInitValue & " "
                    End If
                    dba.ExecuteSQL(sql)
                End If

            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ14
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp14(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 14 applies for oldVersion 13 or lower. It adds five text columns to INF_POCT_SETUP
        ' without defaults. INF_POCT_SETUP is not created anywhere in this class, so on a database
        ' without it the step changes nothing but still counts as done.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_SETUP"
            If dba.IsExistsTable(strTableName) = True Then
                colInitValue = ""
                colName = "DouketaIDUserDigit"
                colLen = "2"
                ' Here the SQL Server and Access forms differ only in the ADD keyword, since no
                ' DEFAULT clause is written.
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If

                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "DouketaIDPatientDigit"
                colLen = "2"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If

                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "DouketaUserChar"
                colLen = "1"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If

                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "DouketaPatientChar"
                colLen = "1"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If

                    dba.ExecuteSQL(sql)
                End If

                colInitValue = ""
                colName = "RFIDCommTiming"
                colLen = "1"
                If isExistsColumn(strTableName, colName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & colName & " " & cmdType & "(" & colLen & ") "
                    End If

                    dba.ExecuteSQL(sql)
                End If
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ15
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp15(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 15 applies for oldVersion 14 or lower. It creates DATA_QC_RPT_001 only when the
        ' table is absent, so an existing table and its rows are kept as they are, even if its
        ' columns differ from the definition below.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_QC_RPT_001"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,SET_BYOTO_ID " & cmdType & "(3)"
                sql += "    ,SET_TERM " & cmdType & "(2)"
                sql += "    ,START_DATE " & cmdType & "(8)"
                sql += "    ,END_DATE " & cmdType & "(8)"
                sql += "    ,SET_METER " & cmdType & "(20)"
                sql += "    ,BYOTO_ID " & cmdType & "(3)"
                sql += "    ,SERIAL_NO " & cmdType & "(20)"
                sql += "    ,MEAS_USERID " & cmdType & "(15)"
                sql += "    ,MEAS_DAY " & cmdType & "(8)"
                sql += "    ,MEAS_TIME " & cmdType & "(8)"
                sql += "    ,MEAS_VALUE " & cmdNumType
                sql += "    ,QC_PASS " & cmdType & "(5)"
                sql += "    ,CONT_MARK " & cmdType & "(1)"
                sql += "    ,TEMP_ERR_MARK " & cmdType & "(1)"
                sql += "    ,HL_FLG " & cmdType & "(1)"
                sql += "    ,SENSOR_LOTNO " & cmdType & "(25)"
                sql += "    ,REAGENT_LOTNO " & cmdType & "(25)"
                sql += "    ,QC_MEAS_SEQ " & cmdType & "(8)"
                sql += "    ,REAGENT_TYPE " & cmdType & "(1)"
                sql += "    ,UPPER_LIMIT " & cmdType & "(5)"
                sql += "    ,LOWER_LIMIT " & cmdType & "(5)"
                sql += "    ,REGENT_EXPRY_DATE " & cmdType & "(8)"
                sql += "    ,SENSOR_EXPRY_DATE " & cmdType & "(8)"

                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ )"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ16
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp16(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 16 applies for oldVersion 15 or lower. It creates the report tables
        ' DATA_METER_RPT_001 and DATA_METER_RPT_002, each only if absent and each keyed on
        ' TERM_ID, GROUP_SEQ and DATA_SEQ.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_METER_RPT_001"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,SET_BYOTO_ID " & cmdType & "(3)"
                sql += "    ,SET_TERM " & cmdType & "(30)"
                sql += "    ,BYOTO_ID " & cmdType & "(3)"
                sql += "    ,SERIAL_NO " & cmdType & "(20)"

                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ )"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            strTableName = "DATA_METER_RPT_002"

            ' The ERROR_ columns repeat the widths of INF_POCT_ERROR_LOG from step 2, so rows can
            ' be copied across without truncation.
            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,SET_BYOTO_ID " & cmdType & "(3)"
                sql += "    ,SERIAL_NO " & cmdType & "(20)"
                sql += "    ,ERROR_ID " & cmdType & "(2)"
                sql += "    ,ERROR_INFO " & cmdType & "(5)"
                sql += "    ,ERROR_DATE " & cmdType & "(12)"

                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ )"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ17
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp17(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 17 applies for oldVersion 16 or lower. A missing DATA_ORDER is created with all
        ' seven columns. An existing one only gets whichever of ORDER_STATUS, ORDER_TZ,
        ' COMPLET_STATUS and LAST_ACCESS_DATETIME it lacks, so both routes end with at least these
        ' columns.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_ORDER"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    ORDER_NO " & cmdType & "(15)"
                sql += "    ,ORDER_DATE " & cmdType & "(8)"
                sql += "    ,PATIENT_ID " & cmdType & "(15)"
                sql += "    ,ORDER_STATUS " & cmdType & "(1)"
                sql += "    ,ORDER_TZ " & cmdType & "(1)"
                sql += "    ,COMPLET_STATUS " & cmdType & "(1)"
                sql += "    ,LAST_ACCESS_DATETIME " & cmdType & "(14)"

                ' Named PK_DATA_ORDER and set on ORDER_NO alone. Step 27 removes it and sets the
                ' two-column key (ORDER_NO, ORDER_DATE).
                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (ORDER_NO)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            Else
                Dim strColName As String = ""
                Dim strColLen As String = ""
                strColName = ""
                strColLen = ""

                strColName = "ORDER_STATUS"
                strColLen = "1"
                ' Each of the four columns is checked for separately, so a table that has some of
                ' them only gets the ones it is missing.
                If isExistsColumn(strTableName, strColName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                strColName = "ORDER_TZ"
                strColLen = "1"
                If isExistsColumn(strTableName, strColName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                strColName = "COMPLET_STATUS"
                strColLen = "1"
                If isExistsColumn(strTableName, strColName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If

                strColName = "LAST_ACCESS_DATETIME"
                strColLen = "14"
                If isExistsColumn(strTableName, strColName, dba) = False Then
                    If IsSqlServer Then
                        sql = "ALTER TABLE " & strTableName & " ADD "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    Else
                        sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                        sql += "  " & strColName & " " & cmdType & "(" & strColLen & ") "
                    End If
                    dba.ExecuteSQL(sql)
                End If
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ18
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp18(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 18 applies for oldVersion 17 or lower. It adds four one-character flags to
        ' INF_POCT_MASTER through SetAddColumnText, which checks for each column itself and writes
        ' no default.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If dba.IsExistsTable(strTableName) = True Then
                colName = "ALERT_SAME_ORDER"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)

                colName = "ALERT_COMPLATE_ORDER"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)

                colName = "ALERT_OTHER_MEAS_DATE"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)

                colName = "ORDER_NOREGIST_KARTE_SEND"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ19
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp19(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 19 applies for oldVersion 18 or lower and creates DATA_ORDER_UNREGIST if it is
        ' absent. Its layout is DATA_POCT_UNREGIST's from step 8, with ORDER_NO and HOST_SEND_FLG
        ' added and PATIENT_ID_STATUS and MEAS_USERID_STATUS left out.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_ORDER_UNREGIST"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,PRODUCT_CD " & cmdType & "(20)"
                sql += "    ,SERIAL_NO " & cmdType & "(20)"
                sql += "    ,ORDER_NO " & cmdType & "(15)"
                sql += "    ,PATIENT_ID " & cmdType & "(15)"
                sql += "    ,MEAS_USERID " & cmdType & "(15)"
                sql += "    ,MEAS_DAY " & cmdType & "(8)"
                sql += "    ,MEAS_TIME " & cmdType & "(4)"
                sql += "    ,MEAS_SEQ " & cmdType & "(10)"
                sql += "    ,GLUCOSE " & cmdNumType
                sql += "    ,HL_FLG " & cmdType & "(1)"
                sql += "    ,MARK " & cmdType & "(1)"
                sql += "    ,MEAS_TZ " & cmdType & "(1)"
                sql += "    ,CAUSE_FLG " & cmdType & "(1)"
                sql += "    ,SENSOR_LOTNO " & cmdType & "(20)"
                sql += "    ,SOFT_VER " & cmdType & "(4)"
                sql += "    ,REGIST_DATETIME " & cmdType & "(14)"
                sql += "    ,HOST_SEND_FLG " & cmdType & "(14)"

                ' Same six-column key as DATA_POCT_UNREGIST, GLUCOSE included.
                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID,SERIAL_NO,MEAS_DAY,MEAS_TIME,MEAS_SEQ,GLUCOSE)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ20
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp20(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 20 applies for oldVersion 19 or lower and changes DATA_ORDER: it adds REGIST_KBN
        ' and COMPLETE_DATETIME, then replaces COMPLET_STATUS with COMPLETE_STATUS.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "DATA_ORDER"
            If dba.IsExistsTable(strTableName) = True Then
                colName = "REGIST_KBN"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)

                colName = "COMPLETE_DATETIME"
                colLen = "14"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)

                ' The old column is dropped before the new one is added, and nothing copies values
                ' between them, so COMPLETE_STATUS starts null on every existing order row.
                colName = "COMPLET_STATUS"
                SetDropColumn(strTableName, _
                              colName, _
                              dba)

                colName = "COMPLETE_STATUS"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub
    ''' <summary>
    ''' DBバージョンアップ21
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp21(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 21 applies for oldVersion 20 or lower. It adds a 15-character ORDER_NO to
        ' DATA_POCT_UNREGIST, matching the width of ORDER_NO in DATA_ORDER and
        ' DATA_ORDER_UNREGIST.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "DATA_POCT_UNREGIST"
            If dba.IsExistsTable(strTableName) = True Then
                Dim colName As String = ""
                Dim colLen As String = ""
                colName = "ORDER_NO"
                colLen = "15"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)

            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ22
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp22(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 22 applies for oldVersion 21 or lower and creates the DATA_UNREGIST_RPT_001 report
        ' table if it is absent.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_UNREGIST_RPT_001"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,SERIAL_NO " & cmdType & "(20)"
                sql += "    ,MEAS_SEQ " & cmdType & "(10)"
                sql += "    ,BYOTO_ID " & cmdType & "(3)"
                sql += "    ,ORDER_NO " & cmdType & "(15)"
                sql += "    ,ORDER_DATE " & cmdType & "(8)"
                sql += "    ,PATIENT_ID " & cmdType & "(15)"
                sql += "    ,USER_ID " & cmdType & "(15)"
                sql += "    ,MEAS_DAY " & cmdType & "(8)"
                sql += "    ,MEAS_TIME " & cmdType & "(4)"
                sql += "    ,SENSOR_LOTNO " & cmdType & "(20)"
                sql += "    ,MEAS_TZ " & cmdType & "(1)"
                sql += "    ,GLUCOSE " & cmdNumType
                sql += "    ,HOSTSEND_FLG " & cmdType & "(1)"
                sql += "    ,HL_FLG " & cmdType & "(1)"
                sql += "    ,MARK " & cmdType & "(1)"
                sql += "    ,CAUSE_FLG " & cmdType & "(20)"

                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ23
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp23(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 23 applies for oldVersion 22 or lower and creates DATA_ORDER_RPT_001 if it is
        ' absent. Its order columns already use the COMPLETE_STATUS and COMPLETE_DATETIME names
        ' introduced in step 20.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_ORDER_RPT_001"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,ORDER_NO " & cmdType & "(15)"
                sql += "    ,ORDER_DATE " & cmdType & "(8)"
                sql += "    ,PATIENT_ID " & cmdType & "(15)"
                sql += "    ,ORDER_STATUS " & cmdType & "(1)"
                sql += "    ,ORDER_TZ " & cmdType & "(1)"
                sql += "    ,REGIST_KBN " & cmdType & "(1)"
                sql += "    ,LAST_ACCESS_DATETIME " & cmdType & "(14)"
                sql += "    ,COMPLETE_STATUS " & cmdType & "(1)"
                sql += "    ,COMPLETE_DATETIME " & cmdType & "(14)"

                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ24
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp24(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 24 applies for oldVersion 23 or lower and creates DATA_QC_RPT_002 if it is absent.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_QC_RPT_002"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,SET_BYOTO_ID " & cmdType & "(3)"
                sql += "    ,START_DATE " & cmdType & "(8)"
                sql += "    ,END_DATE " & cmdType & "(8)"
                sql += "    ,SET_METER " & cmdType & "(20)"
                sql += "    ,BYOTO_ID " & cmdNumType
                sql += "    ,SERIAL_NO " & cmdType & "(20)"
                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ25
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp25(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 25 applies for oldVersion 24 or lower and creates DATA_ORDER_RIREKI if it is
        ' absent. It repeats DATA_ORDER's columns plus a two-character INDEX_NO.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_ORDER_RIREKI"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    ORDER_NO " & cmdType & "(15)"
                sql += "    ,INDEX_NO " & cmdType & "(2)"
                sql += "    ,ORDER_DATE " & cmdType & "(8)"
                sql += "    ,PATIENT_ID " & cmdType & "(15)"
                sql += "    ,ORDER_STATUS " & cmdType & "(1)"
                sql += "    ,ORDER_TZ " & cmdType & "(1)"
                sql += "    ,LAST_ACCESS_DATETIME " & cmdType & "(14)"
                sql += "    ,REGIST_KBN " & cmdType & "(1)"
                sql += "    ,COMPLETE_DATETIME " & cmdType & "(14)"
                sql += "    ,COMPLETE_STATUS " & cmdType & "(1)"

                ' The key (ORDER_NO, INDEX_NO) allows one row per INDEX_NO value for each order.
                ' Step 27 replaces it with a key that also includes ORDER_DATE.
                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (ORDER_NO,INDEX_NO)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ26
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp26(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 26 applies for oldVersion 25 or lower and creates DATA_HINKAI_LOG if it is absent.
        ' Step 27 adds ORDER_DATE to it.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_HINKAI_LOG"
            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    PATIENT_ID " & cmdType & "(15)"
                sql += "    ,MEAS_DAY " & cmdType & "(8)"
                sql += "    ,MEAS_TIME " & cmdType & "(4)"
                sql += "    ,SEQ " & cmdType & "(3)"
                sql += "    ,GLUCOSE " & cmdNumType
                sql += "    ,MEAL " & cmdType & "(2)"
                sql += "    ,MARK " & cmdType & "(10)"
                sql += "    ,SAVE_DAY " & cmdType & "(8)"
                sql += "    ,SAVE_TZ " & cmdType & "(1)"
                sql += "    ,INPUT_FLG " & cmdType & "(1)"
                sql += "    ,MEAS_SEQ " & cmdType & "(10)"
                sql += "    ,SERIAL_NO " & cmdType & "(15)"
                sql += "    ,CAUSE_FLG " & cmdType & "(15)"
                sql += "    ,DT_REVISION_TARGET " & cmdType & "(1)"
                sql += "    ,DT_REVISION_APPLY " & cmdType & "(1)"
                sql += "    ,MEAL_ELAPSED_TIME " & cmdNumType
                sql += "    ,MEAS_TZ " & cmdType & "(1)"
                sql += "    ,HL_FLG " & cmdType & "(1)"
                sql += "    ,MEAS_USERID " & cmdType & "(15)"
                sql += "    ,BCRUNIT_SERIAL " & cmdType & "(20)"
                sql += "    ,HOSTSEND_FLG " & cmdType & "(1)"
                sql += "    ,DELETE_FLG " & cmdType & "(1)"
                sql += "    ,DEVICE_ID " & cmdNumType
                sql += "    ,SYNC_ENT_DATETIME " & cmdType & "(17)"
                sql += "    ,SYNC_KEY_DATETIME " & cmdType & "(17)"
                sql += "    ,SENSOR_LOTNO " & cmdType & "(20)"
                sql += "    ,REGIST_DATE " & cmdType & "(14)"
                sql += "    ,ORDER_NO " & cmdType & "(15)"

                ' No CONSTRAINT clause is added, so unlike the other tables created by these steps
                ' DATA_HINKAI_LOG has no primary key and accepts duplicate rows.
                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ27
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp27(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 27 applies for oldVersion 26 or lower. It rekeys DATA_ORDER on (ORDER_NO,
        ' ORDER_DATE) and DATA_ORDER_RIREKI on (ORDER_NO, ORDER_DATE, INDEX_NO). It also adds an
        ' eight-character ORDER_DATE to DATA_HINKAI, DATA_HINKAI_LOG and DATA_ORDER_UNREGIST. Each
        ' table is touched only if it exists. The old key has to be removed before the new one is
        ' added, because a table carries only one primary key.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' DATA_ORDER 主キー変更
            '---------------------------------------------------------
            strTableName = ""
            strTableName = "DATA_ORDER"

            If dba.IsExistsTable(strTableName) = True Then

                ' On SQL Server the current key name is looked up through the system catalog with
                ' GetPrimaryKeyName, and whatever name it returns is dropped. An empty result
                ' skips the drop.
                If True = IsSqlServer Then
                    Dim pkeyName As String = GetPrimaryKeyName(dba, strTableName)

                    If pkeyName <> String.Empty Then
                        'デフォルト付与された主キーを解除
                        sql = "ALTER TABLE "
                        sql += strTableName
                        sql += "  DROP CONSTRAINT " & pkeyName
                        dba.ExecuteSQL(sql)
                    End If
                Else
                    ' On Access the key name comes from dba and is compared with the two names it
                    ' can carry here: a default-named PrimaryKey, or PK_DATA_ORDER from step 17.
                    If dba.GetPrimaryKeyName(strTableName) = "PrimaryKey" Then
                        'デフォルト付与された主キーを解除
                        sql = "ALTER TABLE "
                        sql += strTableName
                        sql += "  DROP CONSTRAINT PrimaryKey"
                        dba.ExecuteSQL(sql)
                    End If

                    ' The key name is read again after the first drop, so at most one of the two
                    ' drops applies, and a table that already has no key skips both.
                    If dba.GetPrimaryKeyName(strTableName) = "PK_" & strTableName Then
                        '主キーを解除
                        sql = "ALTER TABLE "
                        sql += strTableName
                        sql += "  DROP CONSTRAINT PK_" & strTableName
                        dba.ExecuteSQL(sql)
                    End If
                End If

                ' SQL Server requires every primary-key column to be NOT NULL, so ORDER_DATE is
                ' first redefined as CHAR(8) NOT NULL. This statement fails, and the whole upgrade
                ' rolls back, if any existing row has a null ORDER_DATE.
                If True = IsSqlServer Then
                    'ORDER_DATE をNot Null制約追加前にする
                    'NOT NULL制約追加
                    sql = "ALTER TABLE "
                    sql += strTableName
                    sql += " ALTER COLUMN ORDER_DATE CHAR(8) NOT NULL "
                    dba.ExecuteSQL(sql)
                End If

                '主キー新規設定
                sql = "ALTER TABLE "
                sql += strTableName
                ' With ORDER_DATE in the key, the same ORDER_NO can be stored once per order date.
                sql += " ADD CONSTRAINT PK_" & strTableName & " PRIMARY KEY (ORDER_NO, ORDER_DATE)"
                dba.ExecuteSQL(sql)
            End If

            '---------------------------------------------------------
            ' DATA_ORDER_RIREKI 主キー変更
            '---------------------------------------------------------
            strTableName = ""
            strTableName = "DATA_ORDER_RIREKI"

            ' Same sequence for the history table. Here the Access branch drops only a key named
            ' PK_DATA_ORDER_RIREKI, the name step 25 gives it, and the NOT NULL change sits inside
            ' the SQL Server branch.
            If dba.IsExistsTable(strTableName) = True Then
                If True = IsSqlServer Then
                    Dim pkeyName As String = GetPrimaryKeyName(dba, strTableName)
                    If pkeyName <> String.Empty Then
                        'デフォルト付与された主キーを解除
                        sql = "ALTER TABLE "
                        sql += strTableName
                        sql += "  DROP CONSTRAINT " & pkeyName
                        dba.ExecuteSQL(sql)
                    End If
                    'ORDER_DATE をNot Null制約追加前にする
                    'NOT NULL制約追加
                    sql = "ALTER TABLE "
                    sql += strTableName
                    sql += " ALTER COLUMN ORDER_DATE CHAR(8) NOT NULL "
                    dba.ExecuteSQL(sql)
                Else
                    Dim pkeyName As String = dba.GetPrimaryKeyName(strTableName)
                    '主キーを解除
                    If pkeyName = "PK_" & strTableName Then
                        sql = "ALTER TABLE "
                        sql += strTableName
                        sql += "  DROP CONSTRAINT PK_" & strTableName
                        dba.ExecuteSQL(sql)
                    End If
                End If


                '主キー新規設定
                sql = "ALTER TABLE "
                sql += strTableName
                ' The three-part key makes history rows unique per order number, order date and
                ' index.
                sql += " ADD CONSTRAINT PK_" & strTableName & " PRIMARY KEY (ORDER_NO, ORDER_DATE, INDEX_NO)"
                dba.ExecuteSQL(sql)
            End If

            Dim colName1 As String = ""
            Dim colLen1 As String = ""
            Dim colInitValue1 As String = ""
            colInitValue1 = ""
            ' One column definition, an eight-character ORDER_DATE, is reused for the three tables
            ' below. SetAddColumnText skips any table that already has the column.
            colName1 = "ORDER_DATE"
            colLen1 = "8"
            '---------------------------------------------------------
            ' DATA_HINKAI カラム追加
            '---------------------------------------------------------
            strTableName = "DATA_HINKAI"
            If dba.IsExistsTable(strTableName) = True Then
                SetAddColumnText(strTableName, _
                                 colName1, _
                                 colLen1, _
                                 dba)
            End If

            '---------------------------------------------------------
            ' DATA_HINKAI_LOG カラム追加
            '---------------------------------------------------------
            strTableName = "DATA_HINKAI_LOG"
            If dba.IsExistsTable(strTableName) = True Then
                SetAddColumnText(strTableName, _
                                 colName1, _
                                 colLen1, _
                                 dba)
            End If

            '---------------------------------------------------------
            ' DATA_ORDER_UNREGIST カラム追加
            '---------------------------------------------------------
            strTableName = "DATA_ORDER_UNREGIST"
            If dba.IsExistsTable(strTableName) = True Then
                SetAddColumnText(strTableName, _
                                 colName1, _
                                 colLen1, _
                                 dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)

        Else
            '最終バージョンNo更新
            newVersion += 1
        End If

    End Sub

    ''' <summary>
    ''' DBバージョンアップ28
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp28(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 28 applies for oldVersion 27 or lower. It creates DATA_QC_RPT_003 if absent, with
        ' the same column list as DATA_QC_RPT_002 from step 24.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成
            '---------------------------------------------------------
            strTableName = "DATA_QC_RPT_003"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TERM_ID " & cmdType & "(30)"
                sql += "    ,GROUP_SEQ " & cmdNumType
                sql += "    ,DATA_SEQ " & cmdNumType
                sql += "    ,SET_BYOTO_ID " & cmdType & "(3)"
                sql += "    ,START_DATE " & cmdType & "(8)"
                sql += "    ,END_DATE " & cmdType & "(8)"
                sql += "    ,SET_METER " & cmdType & "(20)"
                sql += "    ,BYOTO_ID " & cmdNumType
                sql += "    ,SERIAL_NO " & cmdType & "(20)"

                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TERM_ID, GROUP_SEQ, DATA_SEQ)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ29
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp29(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 29 applies for oldVersion 28 or lower. It adds the one-character HILO_USE_KBN flag
        ' to INF_POCT_MASTER when the table exists and lacks the column.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' カラム追加
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If dba.IsExistsTable(strTableName) = True Then
                colName = "HILO_USE_KBN"
                colLen = "1"
                SetAddColumnText(strTableName, _
                                 colName, _
                                 colLen, _
                                 dba)
            End If


            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ30
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp30(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 30 applies for oldVersion 29 or lower and creates INF_POCT_SEND_TERM if it is
        ' absent.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '---------------------------------------------------------
            ' 新規テーブル作成　INF_POCT_SEND_TERM
            '---------------------------------------------------------
            strTableName = "INF_POCT_SEND_TERM"

            If dba.IsExistsTable(strTableName) = False Then
                sql = "CREATE TABLE " & strTableName & " ("
                sql += "    TYPE_CODE " & cmdType & "(15)"
                sql += "    ,SERIAL_NO " & cmdType & "(20)"
                sql += "    ,MEAS_DAY " & cmdType & "(8)"
                sql += "    ,MEAS_TIME " & cmdType & "(4)"
                sql += "    ,MEAS_SEQ " & cmdType & "(10)"
                sql += "    ,TERM_ID " & cmdType & "(30)"
                sql += "    ,REGIST_DATE " & cmdType & "(14)"
                sql += "    ,UPDATE_DATE " & cmdType & "(14)"
                ' The six-column key makes each measurement, identified by SERIAL_NO, MEAS_DAY,
                ' MEAS_TIME and MEAS_SEQ, unique per TYPE_CODE and TERM_ID. The same measurement
                ' can therefore be recorded once for each TERM_ID.
                sql += "   ,CONSTRAINT PK_" & strTableName & " PRIMARY KEY (TYPE_CODE, SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, TERM_ID)"

                sql += "   )"

                dba.ExecuteSQL(sql)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ31
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp31(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 31 applies for oldVersion 30 or lower and adds a four-character FUTURE_MINUTE
        ' column to INF_POCT_MASTER. After the level write, SetDBInitData calls UpdateFutureMinute
        ' on the master DAO.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '-------------------------------------INF_POCT_MASTER
            ' カラム追加　FUTURE_MINUTE
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            ' INF_POCT_MASTER is not checked for here; the level was read from it before the
            ' upgrade began.
            If Not isExistsColumn(strTableName, "FUTURE_MINUTE", dba) Then
                AddTextColumn(strTableName, "FUTURE_MINUTE", 4, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub

    ''' <summary>
    ''' DBバージョンアップ32
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp32(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 32 applies for oldVersion 31 or lower. It adds the one-character flags
        ' READ_MEAS_ID_PADDING_DEL and READ_PATIENT_ID_PADDING_DEL to INF_POCT_MASTER, each only
        ' when missing. SetDBInitData later calls UpdateIdPaddingDel.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '-------------------------------------INF_POCT_MASTER
            ' カラム追加　READ_MEAS_ID_PADDING_DEL
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If Not isExistsColumn(strTableName, "READ_MEAS_ID_PADDING_DEL", dba) Then
                AddTextColumn(strTableName, "READ_MEAS_ID_PADDING_DEL", 1, dba)
            End If

            '-------------------------------------INF_POCT_MASTER
            ' カラム追加　READ_PATIENT_ID_PADDING_DEL
            '---------------------------------------------------------
            If Not isExistsColumn(strTableName, "READ_PATIENT_ID_PADDING_DEL", dba) Then
                AddTextColumn(strTableName, "READ_PATIENT_ID_PADDING_DEL", 1, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ33
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp33(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 33 applies for oldVersion 32 or lower and adds the one-character UNSAVE_DATA_CHK
        ' column to INF_POCT_MASTER when it is missing.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '-------------------------------------INF_POCT_MASTER
            ' カラム追加　UNSAVE_DATA_CHK
            '---------------------------------------------------------
            strTableName = "INF_POCT_MASTER"
            If Not isExistsColumn(strTableName, "UNSAVE_DATA_CHK", dba) Then
                AddTextColumn(strTableName, "UNSAVE_DATA_CHK", 1, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub


    ''' <summary>
    ''' DBバージョンアップ34
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDBVersionUp34(ByVal oldVersion As Integer, ByRef newVersion As Integer, ByRef dba As Common.DBCommon)
        ' Step 34 is the last step. It applies for oldVersion 33 or lower and adds the
        ' one-character DateDispSetting column to INF_POCT_SETUP when it is missing. Afterwards
        ' newVersion is 34, the value UpdateVersion stores.
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If oldVersion <= newVersion Then
            Dim strTableName As String = ""
            Dim colName As String = ""
            Dim colLen As String = ""
            Dim colInitValue As String = ""

            '-------------------------------------INF_POCT_SETUP
            ' カラム追加　DateDispSetting
            '---------------------------------------------------------
            strTableName = "INF_POCT_SETUP"
            If Not isExistsColumn(strTableName, "DateDispSetting", dba) Then
                AddTextColumn(strTableName, "DateDispSetting", 1, dba)
            End If

            '更新後のバージョンをDBVersionUpPoctLogに記録
            newVersion += 1
            SetDBVersionUpPoctLog(MEjor, _
                                  MEjor, _
                                  newVersion, _
                                  dba)
        Else
            '最終バージョンNo更新
            newVersion += 1
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adds a text column of the given length only when isExistsColumn does not find it, so
    ''' repeated calls for the same column issue at most one ALTER TABLE. Unlike AddTextColumn, it
    ''' takes the length as a string and does the existence check itself. No DEFAULT is written, so
    ''' existing rows hold null. Example: (DATA_ORDER, REGIST_KBN, "1") on SQL Server issues ALTER
    ''' TABLE DATA_ORDER ADD REGIST_KBN nvarchar(1).
    ''' </summary>
    Private Sub SetAddColumnText(ByVal strTableName As String, _
                             ByVal strCol As String, _
                             ByVal strColLen As String, _
                             ByRef dba As Common.DBCommon)
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        If isExistsColumn(strTableName, strCol, dba) = False Then
            If IsSqlServer Then
                '列追加
                sql = "ALTER TABLE " & strTableName & " ADD "
                sql += "  " & strCol & " " & cmdType & "(" & strColLen & ") "
            Else
                '列追加
                sql = "ALTER TABLE " & strTableName & " ADD COLUMN "
                sql += "  " & strCol & " " & cmdType & "(" & strColLen & ") "
            End If

            dba.ExecuteSQL(sql)
        End If
    End Sub

    ''' <summary>
    ''' Drops a column only when isExistsColumn finds it, so a second call, or a table already
    ''' without the column, does nothing. The column's data goes with it. The same DROP COLUMN text
    ''' serves both back ends, so IsSqlServer is not consulted.
    ''' </summary>
    Private Sub SetDropColumn(ByVal strTableName As String, _
                         ByVal strCol As String, _
                         ByRef dba As Common.DBCommon)

        Dim sql As String = ""

        If isExistsColumn(strTableName, strCol, dba) = True Then
            sql = "ALTER TABLE " & strTableName & " DROP COLUMN " & strCol
            dba.ExecuteSQL(sql)
        End If

    End Sub

    ''' <summary>
    ''' Runs after the level write. INF_POCT_ENVIRONMENT is handled through a DAO given the
    ''' upgrade's dba; the other three DAOs are constructed without it. Rows keyed by
    ''' Environment.MachineName are registered when absent, and an existing environment row gets
    ''' UpdateInitApprovalSetting instead. The master DAO's four update methods run unconditionally,
    ''' so they apply on every successful upgrade, even one in which no step applied.
    ''' </summary>
    Private Sub SetDBInitData(ByRef dba As Common.DBCommon)
        Dim sql As String = ""
        Dim cmdType As String = "TEXT"
        If IsSqlServer Then
            cmdType = "nvarchar"
        End If
        Dim cmdNumType As String = "LONG"
        If IsSqlServer Then
            cmdNumType = "int"
        End If

        Dim strTableName As String = ""

        ' Using disposes each DAO at the end of its block, before the driver commits.
        Using inst As New Common.InfPoctEnvironmentDao(dba)
            If True = inst.IsExists(Environment.MachineName) Then
                inst.UpdateInitApprovalSetting()
            Else
                inst.InitRegist()
            End If
        End Using

        ' Each of the four updates runs regardless of which steps applied in this run.
        Using inst As New Common.DataInfPOCTMasterDao()
            inst.UpdateInitUserId()
            inst.UpdateInitDigit()
            inst.UpdateFutureMinute()
            inst.UpdateIdPaddingDel()
        End Using

        ' The empty Then branch leaves an existing row for this machine as it is; only a missing
        ' row is created with InitRegist. The block below follows the same rule.
        Using inst As New Common.DataInfKarteOptionDao()
            If True = inst.IsExists(Environment.MachineName) Then
            Else
                inst.InitRegist()
            End If
        End Using

        Using inst As New Common.DataAutoPrintDao()
            If True = inst.IsExists(Environment.MachineName) Then
            Else
                inst.InitRegist()
            End If
        End Using

    End Sub


    ''' <summary>
    ''' Used on SQL Server only. It returns the name of the first constraint that sys.sysconstraints
    ''' lists for the user table (xtype 'U') named prmTableName, or an empty string when there is
    ''' none. Step 27 drops whatever name it gets. The Access branch uses dba.GetPrimaryKeyName
    ''' instead, since these system views exist only on SQL Server.
    ''' </summary>
    Private Function GetPrimaryKeyName(ByRef dba As Common.DBCommon, ByVal prmTableName As String) As String
        Dim retStr As String = ""
        Dim dts As DataSet
        Dim sql As String = ""

        sql = " SELECT name  FROM sys.sysobjects "
        sql += " WHERE id IN "
        sql += " (SELECT constid FROM sys.sysconstraints"
        sql += " WHERE id = "
        sql += " (SELECT id FROM sys.sysobjects "
        sql += " WHERE xtype = 'U' AND name = '" & prmTableName & "'"
        sql += " ))"

        dts = dba.GetDataSet(sql)

        ' An empty result leaves retStr empty, which step 27 treats as no key to drop.
        If dts.Tables(0).Rows.Count > 0 Then
            retStr = CType(dts.Tables(0).Rows(0).Item("name"), String)
        End If

        Return retStr

    End Function

    ''' <summary>
    ''' Opens its own connection to answer whether a table exists, for use before the upgrade
    ''' transaction starts. Any exception is logged and reported as False, which makes DBVersionUp
    ''' try to create the log table.
    ''' </summary>
    Private Function isExistsTable(ByVal strTableName As String) As Boolean
        Dim dba As New Common.DBCommon()

        Try
            dba.Connect()

            isExistsTable = dba.IsExistsTable(strTableName)

            dba.Disconnect()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            dba.Disconnect()
            isExistsTable = False
        End Try

    End Function

    ''' <summary>
    ''' Creates DBVersionUpPoctLog on its own connection. The statement is written in Access syntax
    ''' and rewritten for SQL Server by text replacement, so IsSqlServer must already be set when
    ''' this runs. Failures are logged and not reported back to DBVersionUp, which goes on to run
    ''' the driver.
    ''' </summary>
    Private Sub MakeDBVersionUpPoctLog()

        Dim dba As New Common.DBCommon()

        Try

            dba.Connect()
            Dim sql As String
            ' ログテーブル作成
            sql = "CREATE TABLE DBVersionUpPoctLog("
            ' COUNTER is Access's auto-number type, so SEQ gets a unique increasing value for each
            ' log row without the insert supplying one.
            sql += "  SEQ COUNTER"
            sql += " ,InsertDateTime DATETIME "
            ' DBVersion is 11 characters wide, which holds the "0.0.N" strings written by
            ' SetDBVersionUpPoctLog, such as "0.0.34".
            sql += " ,DBVersion TEXT(11) "
            sql += " ,Message TEXT(255) "
            sql += " ,TERM_ID TEXT(30) "
            sql += " ,CONSTRAINT PK_DBVersionUpPoctLog PRIMARY KEY (SEQ)"
            sql += " )"

            ' Worked example: on SQL Server the column list becomes SEQ int IDENTITY,
            ' InsertDateTime dateTime2, DBVersion nvarchar(11), Message nvarchar(255), TERM_ID
            ' nvarchar(30), with the same primary key on SEQ.
            If IsSqlServer Then
                sql = sql.Replace("SEQ COUNTER", "SEQ int IDENTITY")
                sql = sql.Replace("InsertDateTime DATETIME", "InsertDateTime dateTime2")
                sql = sql.Replace("LONG ", "int ")
                sql = sql.Replace("TEXT", "nvarchar")
            End If

            dba.ExecuteSQL(sql)
            dba.Disconnect()
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Miscellaneous, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            dba.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Writes one log row through DBVersionUpPoctLogDao on the caller's connection. The row holds
    ''' the version text major.minor.revision and a fixed completion message, and IsSqlServer is
    ''' passed along to the DAO. Every caller takes both leading parts from MEjor, which DBVersionUp
    ''' sets to "0", and passes the step counter as the revision, so after step 27 the entry reads
    ''' "0.0.27".
    ''' </summary>
    Private Sub SetDBVersionUpPoctLog(ByVal prmMEjor As String, _
                              ByVal prmMinor As String, _
                              ByVal prmRevision As String, _
                              ByRef dba As Common.DBCommon)
        Using inst As New Common.DBVersionUpPoctLogDao(dba)
            Dim DBVersion As String
            ' The revision arrives as a String: each call site passes the Integer counter, which
            ' is converted on the way in, so 27 becomes "27".
            DBVersion = prmMEjor & "." & prmMinor & "." & prmRevision
            inst.Regist(DBVersion, "DBVersionUp is completed.", IsSqlServer)
        End Using

    End Sub

End Class
