' Brings an existing database up to the table and column layout used for eSMBG data, on either the
' default Access (Jet) dialect or SQL Server, in one ordered pass. VersionUpESMBGLink writes each
' CREATE TABLE or ALTER TABLE statement with Jet types (TEXT(n), SHORT, LONG, MEMO, ADD COLUMN).
' When IsSqlServer is True, it first rewrites that same string with Replace calls into SQL Server
' types, then sends it to DB.ExecuteSQL. A single string, sSQL, carries one statement at a time,
' and each statement is guarded by isExistsTable or isExistsColumn so that a rerun skips what is
' already there. New WORK_ESMBG_*, DATA_ESMBG_*, M_INSULIN and T_GLUCOSE_R tables come first, then
' sync columns are added to existing tables, then DATA_ESMBG_COMMENT is created, and
' INF_PATIENT.CONFIRM_DATETIME is added last.
Imports ADODB

Partial Public Class DBVersionUp

    Implements IDisposable

#Region "eSMBG連携 Ver3.0対応"
    ''' <summary>
    ''' IsSqlServer defaults to False, so a caller that omits it gets every statement exactly as
    ''' written in the Jet dialect. Passing True routes each statement through the Replace block
    ''' that follows it before execution.
    ''' </summary>
    Private Sub VersionUpESMBGLink(Optional ByVal IsSqlServer As Boolean = False)

        ' Holds one statement at a time. Each block starts with a plain assignment (sSQL = ...)
        ' rather than &=, which throws away the previous statement before the next is built. A new
        ' block that began with &= would append to the last statement's text.
        Dim sSQL As String = ""

        Try
            ' INF_PATIENT.CONFIRM_DATETIME, added last, marks the step as done. If a statement
            ' fails, everything before it stays in place, and the next run skips each table or
            ' column already there and goes on with the rest.
            If isExistsColumn("INF_PATIENT", "CONFIRM_DATETIME", "") Then
                ' Nothing below runs once the marker column exists, so tables or columns added to
                ' this method later will never reach a database that has already finished it.
                Exit Sub
            End If

            '' グルコース入力
            sSQL = "CREATE TABLE WORK_ESMBG_GLUCOSE("

            ' Every WORK_ESMBG_* table begins with ESMBG_ID TEXT(15) and DOWNLOAD_DATETIME
            ' TEXT(16), and both are in its primary key, so each row is tied to one id and one
            ' download.
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            ' GLUCOSE is SHORT. No general SHORT rewrite runs in this block, so it becomes int on
            ' SQL Server only through its own Replace below.
            sSQL &= " ,GLUCOSE SHORT "

            sSQL &= " ,SHOKUGO TEXT(1) "

            sSQL &= " ,TIME_ZONE TEXT(1) "

            sSQL &= " ,TIME_ZONE_KBN TEXT(1) "
            sSQL &= " ,DATA_TYPE TEXT(1) "
            sSQL &= " ,DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,CONTROL_FLG TEXT(1) "
            sSQL &= " ,TEMP_ERR_FLG TEXT(1) "
            sSQL &= " ,GLUCOSE_SCOPE_KBN TEXT(2) "
            sSQL &= " ,CAUSE_KBN TEXT(1) "

            ' AFTER_MEAL_TIME is the other SHORT column here and has its own Replace for the same
            ' reason. Any new SHORT column would need one too.
            sSQL &= " ,AFTER_MEAL_TIME SHORT "

            sSQL &= " ,HIGHLOW_FLG TEXT(1) "
            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,C48_EVENT_KBN TEXT(1) "
            ' The key is ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID and SYNC_KEY_DATETIME. Two
            ' readings in one download from the same device with the same SYNC_KEY_DATETIME
            ' collide, whatever their ENTRY_DATE or ENTRY_TIME.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            ' Specific column rewrites run before the general "LONG " and "TEXT" ones. For
            ' example, GLUCOSE SHORT becomes GLUCOSE int, DEVICE_ID LONG becomes DEVICE_ID int,
            ' and ESMBG_ID TEXT(15) becomes ESMBG_ID nvarchar(15).
            If IsSqlServer Then
                sSQL = sSQL.Replace("GLUCOSE SHORT", "GLUCOSE int ")
                sSQL = sSQL.Replace("AFTER_MEAL_TIME SHORT", "AFTER_MEAL_TIME int")
                ' Turns every remaining LONG type (here DEVICE_ID and SUB_ID) into int. It relies
                ' on each LONG being followed by a space, as every one in this statement is.
                sSQL = sSQL.Replace("LONG ", "int ")
                ' Replaces the word TEXT anywhere in the string, column names included. This works
                ' here only because no column name in this table contains TEXT; the
                ' WORK_ESMBG_CHARENGE48 block uses a narrower pattern for that reason.
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                ' Every statement names its key constraint PrimaryKey, but SQL Server constraint
                ' names must be unique within a schema. Each block therefore renames it to PK_
                ' plus the table name, here PK_WORK_ESMBG_GLUCOSE.
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_GLUCOSE")

            End If

            ' The statement is built even when the table exists and is then simply not run. An
            ' existing table is left untouched, with no check that its columns match this
            ' definition.
            If isExistsTable("WORK_ESMBG_GLUCOSE") = False Then DB.ExecuteSQL(sSQL, False)


            '' 食事入力
            sSQL = "CREATE TABLE WORK_ESMBG_FOOD("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            sSQL &= " ,CALORIE SHORT "

            ' CARBO is LONG (an integer) in the Jet form but float on SQL Server, so the two
            ' engines store it differently.
            sSQL &= " ,CARBO LONG "

            ' The column is named MEMO and is bracketed, and its type is also MEMO. The SQL Server
            ' block turns the type into nvarchar(max) by matching the bracketed name followed by
            ' the type.
            sSQL &= " ,[MEMO] MEMO "

            sSQL &= " ,MEAS_KBN TEXT(1) "

            sSQL &= " ,PIC_PATH TEXT(255) "
            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                ' The pattern has two trailing spaces because the column's own trailing space is
                ' followed by the leading space of " ,CARBO". If either piece lost a space, this
                ' Replace would find nothing and CALORIE would stay SHORT.
                sSQL = sSQL.Replace("CALORIE SHORT  ", "CALORIE int   ")
                ' This must run before the general "LONG " rewrite. Otherwise CARBO LONG would
                ' already read CARBO int, this pattern would no longer match, and CARBO would end
                ' up int instead of float.
                sSQL = sSQL.Replace("CARBO LONG ", "CARBO float ")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("[MEMO] MEMO", "[MEMO] [nvarchar] (max)")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_FOOD")
            End If

            If isExistsTable("WORK_ESMBG_FOOD") = False Then DB.ExecuteSQL(sSQL, False)


            ''インスリン注射
            sSQL = "CREATE TABLE WORK_ESMBG_INSULIN("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            ' GROUP_ID is bracketed both in the column list and in its Replace pattern, so the two
            ' must change together.
            sSQL &= " ,[GROUP_ID] SHORT "

            sSQL &= " ,INSLIN_NAME TEXT(200) "
            ' TANI is FLOAT in both forms, because no Replace in this block touches FLOAT.
            sSQL &= " ,TANI  FLOAT "
            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("[GROUP_ID] SHORT", "[GROUP_ID] int")
                sSQL = sSQL.Replace("CARBO LONG ", "CARBO float ")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_INSULIN")
            End If

            If isExistsTable("WORK_ESMBG_INSULIN") = False Then DB.ExecuteSQL(sSQL, False)

            ''イベント
            sSQL = "CREATE TABLE WORK_ESMBG_EVENT("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "
            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            ' EVENT_ID is the only SHORT column in this table and is rewritten by its own pattern,
            ' which includes the trailing space.
            sSQL &= " ,EVENT_ID SHORT "

            sSQL &= " ,[MEMO] MEMO "

            sSQL &= " ,DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "

            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            ' DAILY_MEMO_FLG appears only in this new table and in the T_EVENT ALTER further down.
            sSQL &= " ,DAILY_MEMO_FLG TEXT(1) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("EVENT_ID SHORT ", "EVENT_ID int ")
                sSQL = sSQL.Replace("[MEMO] MEMO", "[MEMO] [nvarchar] (max)")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_EVENT")
            End If

            If isExistsTable("WORK_ESMBG_EVENT") = False Then DB.ExecuteSQL(sSQL, False)

            ''歩数入力
            sSQL = "CREATE TABLE WORK_ESMBG_WALK("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            sSQL &= " ,STEPS SHORT "

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "
            sSQL &= " ,DATA_MODE TEXT(1) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            ' Unlike the other work tables, this key is ESMBG_ID, DOWNLOAD_DATETIME, ENTRY_DATE
            ' and ENTRY_TIME. That allows one row per date and time in a download regardless of
            ' DEVICE_ID or SYNC_KEY_DATETIME, so two devices reporting steps for the same date and
            ' time in one download would collide.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, ENTRY_DATE, ENTRY_TIME )"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("STEPS SHORT ", "STEPS int ")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_WALK")
            End If

            If isExistsTable("WORK_ESMBG_WALK") = False Then DB.ExecuteSQL(sSQL, False)

            '歩数入力(JSON)保存
            sSQL = "CREATE TABLE WORK_ESMBG_WALK_INPUT("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "
            sSQL &= " ,ENTRY_DATE TEXT(8) "
            ' These step rows carry ENTRY_DATE but no ENTRY_TIME, and the key uses DEVICE_ID and
            ' SYNC_KEY_DATETIME rather than the date.
            sSQL &= " ,STEPS SHORT "
            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("STEPS SHORT ", "STEPS int ")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_WALK_INPUT")
            End If

            If isExistsTable("WORK_ESMBG_WALK_INPUT") = False Then DB.ExecuteSQL(sSQL, False)

            'メモ登録
            sSQL = "CREATE TABLE WORK_ESMBG_MEMO("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,[MEMO] MEMO "
            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("[MEMO] MEMO", "[MEMO] [nvarchar] (max)")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_MEMO")
            End If

            If isExistsTable("WORK_ESMBG_MEMO") = False Then DB.ExecuteSQL(sSQL, False)

            '血糖1から48点
            sSQL = "CREATE TABLE WORK_ESMBG_CHARENGE48 ("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            ' The column list is one long expression joined with line continuations, and each
            ' piece still starts with a comma and ends with a space. Each CHECK value column is
            ' LONG and paired with a _TIME FLOAT column; only the CHECK_07 series also has a _TEXT
            ' column.
            sSQL &= " ,START_DATE TEXT(8) " _
                            & " ,END_DATE TEXT(8) " _
                            & " ,CHECK_01_1 LONG  " _
                            & " ,CHECK_01_1_TIME FLOAT " _
                            & " ,CHECK_01_2 LONG " _
                            & " ,CHECK_01_2_TIME FLOAT " _
                            & " ,CHECK_02_1 LONG " _
                            & " ,CHECK_02_1_TIME FLOAT " _
                            & " ,CHECK_02_2 LONG " _
                            & " ,CHECK_02_2_TIME FLOAT " _
                            & " ,CHECK_03_1 LONG " _
                            & " ,CHECK_03_1_TIME FLOAT " _
                            & " ,CHECK_03_2 LONG " _
                            & " ,CHECK_03_2_TIME FLOAT " _
                            & " ,CHECK_04 LONG " _
                            & " ,CHECK_04_TIME FLOAT " _
                            & " ,CHECK_05 LONG " _
                            & " ,CHECK_05_TIME FLOAT " _
                            & " ,CHECK_06 LONG " _
                            & " ,CHECK_06_TIME FLOAT " _
                            & " ,CHECK_07_1 LONG " _
                            & " ,CHECK_07_1_TEXT TEXT(100) " _
                            & " ,CHECK_07_1_TIME FLOAT " _
                            & " ,CHECK_07_2 LONG " _
                            & " ,CHECK_07_2_TEXT TEXT(100) " _
                            & " ,CHECK_07_2_TIME FLOAT " _
                            & " ,CHECK_07_3 LONG " _
                            & " ,CHECK_07_3_TEXT TEXT(100) " _
                            & " ,CHECK_07_3_TIME FLOAT " _
                            & " ,CHECK_07_4 LONG " _
                            & " ,CHECK_07_4_TEXT TEXT(100) " _
                            & " ,CHECK_07_4_TIME FLOAT " _
                            & " ,CHECK_07_5 LONG " _
                            & " ,CHECK_07_5_TEXT TEXT(100) " _
                            & " ,CHECK_07_5_TIME FLOAT " _
                            & " ,DOCT_MEMO TEXT(250) " _
                            & " ,DOCT_MEMO_PIC_PATH TEXT(255) " _
                            & " ,OTHER1_PIC_PATH TEXT(255) " _
                            & " ,OTHER2_PIC_PATH TEXT(255) " _
                            & " ,START_TIME TEXT(4) " _
                            & " ,END_TIME TEXT(4) "

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("[MEMO] MEMO", "[MEMO] [nvarchar] (max)")
                ' The _TIME columns stay FLOAT on both engines; only the LONG check values and
                ' sync columns become int.
                sSQL = sSQL.Replace("LONG ", "int ")
                ' Matches " TEXT(" with its leading space and bracket because names such as
                ' CHECK_07_1_TEXT contain TEXT. For example, " ,CHECK_07_1_TEXT TEXT(100) "
                ' becomes " ,CHECK_07_1_TEXT nvarchar(100) ", whereas a plain TEXT pattern would
                ' also rename the column to CHECK_07_1_nvarchar.
                sSQL = sSQL.Replace(" TEXT(", " nvarchar(")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_CHARENGE48")
            End If

            If isExistsTable("WORK_ESMBG_CHARENGE48") = False Then DB.ExecuteSQL(sSQL, False)

            ''基礎インスリン
            sSQL = "CREATE TABLE WORK_ESMBG_BASAL("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            sSQL &= " ,BASAL_ID SHORT "

            sSQL &= " ,BASAL_NAME TEXT(255) "

            sSQL &= " ,STOP_KBN TEXT(1) "

            ' BASAL_INFO is MEMO but not bracketed, and its Replace pattern matches it the same
            ' way, by name plus type.
            sSQL &= " ,BASAL_INFO MEMO "

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                ' This block uses a general "SHORT " rewrite, which turns BASAL_ID, the only SHORT
                ' column in the statement, into int.
                sSQL = sSQL.Replace("SHORT ", "int ")
                sSQL = sSQL.Replace("BASAL_INFO MEMO", "BASAL_INFO [nvarchar] (max)")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_BASAL")
            End If

            If isExistsTable("WORK_ESMBG_BASAL") = False Then DB.ExecuteSQL(sSQL, False)

            ''基礎インスリン　テンポラリー
            sSQL = "CREATE TABLE WORK_ESMBG_BASAL_TEMP("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            sSQL &= " ,TIME_LENGTH SHORT "

            ' INSULIN_RATE and INSULIN_PERCENT are LONG in the Jet form but float on SQL Server.
            sSQL &= " ,INSULIN_RATE LONG "

            sSQL &= " ,INSULIN_PERCENT LONG "

            sSQL &= " ,CANCEL_DATETIME TEXT(12) "

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("TIME_LENGTH SHORT ", "TIME_LENGTH int ")
                ' As with CARBO, these specific rewrites must stay ahead of the general "LONG "
                ' rewrite, or both columns would become int.
                sSQL = sSQL.Replace("INSULIN_RATE LONG ", "INSULIN_RATE float ")
                sSQL = sSQL.Replace("INSULIN_PERCENT LONG ", "INSULIN_PERCENT float ")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_BASAL_TEMP")
            End If

            If isExistsTable("WORK_ESMBG_BASAL_TEMP") = False Then DB.ExecuteSQL(sSQL, False)

            ''基礎インスリン　ボーラス
            sSQL = "CREATE TABLE WORK_ESMBG_BOLUS("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            ' NORMAL_VALUE and SQARE_VALUE are both LONG here, but on SQL Server the first becomes
            ' float and the second int.
            sSQL &= " ,NORMAL_VALUE LONG "

            sSQL &= " ,SQARE_VALUE LONG "

            sSQL &= " ,TIME_LENGTH SHORT "

            sSQL &= " ,JUNBAN SHORT "

            sSQL &= " ,CANCEL_DATETIME TEXT(12) "

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("NORMAL_VALUE LONG ", "NORMAL_VALUE float ")
                ' This gives SQARE_VALUE the same int that the general LONG rewrite would. Only
                ' the NORMAL_VALUE line above changes the outcome, and it has to come first.
                sSQL = sSQL.Replace("SQARE_VALUE LONG ", "SQARE_VALUE int ")
                sSQL = sSQL.Replace("TIME_LENGTH SHORT", "TIME_LENGTH int ")
                sSQL = sSQL.Replace("JUNBAN SHORT", "JUNBAN int ")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_BOLUS")
            End If

            If isExistsTable("WORK_ESMBG_BOLUS") = False Then DB.ExecuteSQL(sSQL, False)

            'ポンプ停止
            sSQL = "CREATE TABLE WORK_ESMBG_POMP_STOP("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            ' This table records a start and an end (DATE_STR/TIME_STR and DATE_END/TIME_END)
            ' instead of a single ENTRY_DATE and ENTRY_TIME.
            sSQL &= " ,DATE_STR TEXT(8) "

            sSQL &= " ,TIME_STR TEXT(4) "

            sSQL &= " ,DATE_END TEXT(8) "

            sSQL &= " ,TIME_END TEXT(4)"

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_POMP_STOP")
            End If
            If isExistsTable("WORK_ESMBG_POMP_STOP") = False Then DB.ExecuteSQL(sSQL, False)


            sSQL = "CREATE TABLE WORK_ESMBG_TIME_ZONE("
            sSQL &= "  ESMBG_ID TEXT(15) "

            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "

            sSQL &= " ,ZONE_01 TEXT(4) "

            sSQL &= " ,ZONE_03 TEXT(4) "

            sSQL &= " ,ZONE_05 TEXT(4) "

            sSQL &= " ,ZONE_07 TEXT(4) "

            sSQL &= " ,ZONE_08 TEXT(4) "

            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            ' This table and WORK_ESMBG_M_INSULIN have no DELETE_FLG or SYNC_KEY_DATETIME, so
            ' their keys use SYNC_ENT_DATETIME in that place.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_ENT_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_TIME_ZONE")
            End If

            If isExistsTable("WORK_ESMBG_TIME_ZONE") = False Then DB.ExecuteSQL(sSQL, False)


            ''マスタインスリン
            sSQL = "CREATE TABLE WORK_ESMBG_M_INSULIN("
            sSQL &= "  ESMBG_ID TEXT(15) "
            sSQL &= " ,DOWNLOAD_DATETIME TEXT(16) "
            sSQL &= " ,COLOR_ID_1 TEXT(10) "
            sSQL &= " ,COLOR_ID_2 TEXT(10) "
            sSQL &= " ,COLOR_ID_3 TEXT(10) "
            sSQL &= " ,COLOR_ID_4 TEXT(10) "
            sSQL &= " ,COLOR_ID_5 TEXT(10) "
            sSQL &= " ,DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_ENT_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_WORK_ESMBG_M_INSULIN")
            End If

            If isExistsTable("WORK_ESMBG_M_INSULIN") = False Then DB.ExecuteSQL(sSQL, False)

            ''DL対象者ヘッダ
            sSQL = "CREATE TABLE DATA_ESMBG_DL_HEADER("
            sSQL &= "  DOC_ESMBG_ID TEXT(15) "
            sSQL &= " , ESMBG_ID TEXT(15) "
            sSQL &= " ,NICNAME  TEXT(255) "
            sSQL &= " ,NAME TEXT(255) "
            sSQL &= " ,BIRTH_DAY TEXT(8) "
            sSQL &= " ,LAST_SYNC_DATE_TIME  TEXT(17) "      '利用者側eSMBG最終同期日時
            sSQL &= " ,LAST_INPUT_DATA_TIME TEXT(17) "      '最終入力日時
            sSQL &= " ,LAST_DL_DATA_TIME TEXT(17) "         '最終DL日時
            sSQL &= " ,[STATUS] TEXT(1) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (DOC_ESMBG_ID, ESMBG_ID)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_DATA_ESMBG_DL_HEADER")
            End If
            If isExistsTable("DATA_ESMBG_DL_HEADER") = False Then DB.ExecuteSQL(sSQL, False)


            ''DL詳細データ
            sSQL = "CREATE TABLE DATA_ESMBG_DL_DETAIL("
            sSQL &= "  ESMBG_ID TEXT(15) "
            ' There is one row per ESMBG_ID and DOWNLOAD_DATETIME. DOWNLOAD_DATETIME here is
            ' TEXT(17), while the WORK_ESMBG_* tables declare it TEXT(16).
            sSQL &= " ,DOWNLOAD_DATETIME  TEXT(17) "
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID,DOWNLOAD_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_DATA_ESMBG_DL_DETAIL")
            End If

            If isExistsTable("DATA_ESMBG_DL_DETAIL") = False Then DB.ExecuteSQL(sSQL, False)

            ''DLコンフィグ
            sSQL = "CREATE TABLE DATA_ESMBG_DL_CONFIG("
            sSQL &= "  ESMBG_ID    TEXT(15) "
            sSQL &= " ,[PASSWORD]  TEXT(100) "
            sSQL &= " ,ENCRYPTION_FLG  TEXT(1) "
            ' Keyed by ESMBG_ID alone, so the table holds at most one PASSWORD and ENCRYPTION_FLG
            ' per id.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_DATA_ESMBG_DL_CONFIG")
            End If
            If isExistsTable("DATA_ESMBG_DL_CONFIG") = False Then DB.ExecuteSQL(sSQL, False)

            'マスタインスリン
            sSQL = "CREATE TABLE M_INSULIN("
            sSQL &= "  PATIENT_ID TEXT(15) "
            sSQL &= " ,COLOR_ID_1 TEXT(10) "
            sSQL &= " ,COLOR_ID_2 TEXT(10) "
            sSQL &= " ,COLOR_ID_3 TEXT(10) "
            sSQL &= " ,COLOR_ID_4 TEXT(10) "
            sSQL &= " ,COLOR_ID_5 TEXT(10) "
            sSQL &= " ,DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "
            ' Holds the same five color columns as WORK_ESMBG_M_INSULIN, but is keyed by
            ' PATIENT_ID and SYNC_ENT_DATETIME. DEVICE_ID and SUB_ID are stored but are not part
            ' of the key.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID,   SYNC_ENT_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_M_INSULIN")
            End If

            If isExistsTable("M_INSULIN") = False Then DB.ExecuteSQL(sSQL, False)


            '' グルコース入力
            sSQL = "CREATE TABLE T_GLUCOSE_R("
            ' Has the same columns as WORK_ESMBG_GLUCOSE, with PATIENT_ID in place of ESMBG_ID and
            ' no DOWNLOAD_DATETIME.
            sSQL &= "  PATIENT_ID TEXT(15) "

            sSQL &= " , SYNC_KEY_DATETIME TEXT(17) "

            sSQL &= " ,ENTRY_DATE TEXT(8) "

            sSQL &= " ,ENTRY_TIME TEXT(4) "

            sSQL &= " ,GLUCOSE SHORT "

            sSQL &= " ,SHOKUGO TEXT(1) "

            sSQL &= " ,TIME_ZONE TEXT(1) "

            sSQL &= " ,TIME_ZONE_KBN TEXT(1) "
            sSQL &= " ,DATA_TYPE TEXT(1) "
            sSQL &= " ,DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,CONTROL_FLG TEXT(1) "
            sSQL &= " ,TEMP_ERR_FLG TEXT(1) "
            sSQL &= " ,GLUCOSE_SCOPE_KBN TEXT(2) "
            sSQL &= " ,CAUSE_KBN TEXT(1) "

            sSQL &= " ,AFTER_MEAL_TIME SHORT "

            sSQL &= " ,HIGHLOW_FLG TEXT(1) "

            sSQL &= " ,C48_EVENT_KBN TEXT(1) "
            ' The key is only PATIENT_ID and SYNC_KEY_DATETIME, so two rows for one patient with
            ' the same SYNC_KEY_DATETIME collide even when DEVICE_ID differs.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID,  SYNC_KEY_DATETIME)"
            sSQL &= " )"

            If IsSqlServer Then
                ' The double space matches " ,GLUCOSE SHORT " followed by " ,SHOKUGO". Unlike the
                ' work-table version of this line, this pattern depends on both spaces being
                ' there.
                sSQL = sSQL.Replace("GLUCOSE SHORT  ", "GLUCOSE int ")
                sSQL = sSQL.Replace("AFTER_MEAL_TIME SHORT", "AFTER_MEAL_TIME int")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_T_GLUCOSE_R")
            End If

            If isExistsTable("T_GLUCOSE_R") = False Then DB.ExecuteSQL(sSQL, False)

            ''T_EVENT
            sSQL = "ALTER TABLE T_EVENT ADD COLUMN "
            ' From here on, existing tables get the sync columns. Each ALTER is skipped when its
            ' first column is there; otherwise it fails if any listed column already exists, and
            ' that failure ends the step.
            sSQL &= " DEVICE_ID LONG "

            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,DAILY_MEMO_FLG TEXT(1) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                ' SQL Server's ALTER TABLE ... ADD takes no COLUMN keyword, so it is removed:
                ' "ALTER TABLE T_EVENT ADD COLUMN  DEVICE_ID LONG ..." becomes "ALTER TABLE
                ' T_EVENT ADD   DEVICE_ID int ...". The Replace removes COLUMN anywhere in the
                ' string, which works because no added column name contains it.
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' T_EVENT also gets DAILY_MEMO_FLG, matching WORK_ESMBG_EVENT. Only DEVICE_ID is
            ' checked before all six columns are added.
            If isExistsColumn("T_EVENT", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            ' T_MEMO
            sSQL = "ALTER TABLE T_MEMO ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' T_MEMO gets the five common sync columns: DEVICE_ID, SUB_ID, DELETE_FLG,
            ' SYNC_ENT_DATETIME and SYNC_KEY_DATETIME.
            If isExistsColumn("T_MEMO", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)


            ' T_INSULIN
            sSQL = "ALTER TABLE T_INSULIN ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_INSULIN", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            ' 歩数入力(JSON)
            sSQL = "ALTER TABLE SMT_ESMBG_WALK_INPUT ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' The existing step tables use the SMT_ESMBG_ prefix, while their download
            ' counterparts above use WORK_ESMBG_.
            If isExistsColumn("SMT_ESMBG_WALK_INPUT", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            ' 歩数入力
            sSQL = "ALTER TABLE SMT_ESMBG_WALK ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("SMT_ESMBG_WALK", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            ' T_BASAL
            sSQL = "ALTER TABLE T_BASAL ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_BASAL", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            '-- T_BASAL_INFO 
            sSQL = "ALTER TABLE T_BASAL_INFO ADD COLUMN "
            sSQL &= " SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' T_BASAL_INFO gets only SYNC_KEY_DATETIME, so that column is also the guard.
            If isExistsColumn("T_BASAL_INFO", "SYNC_KEY_DATETIME", "") = False Then DB.ExecuteSQL(sSQL, False)

            '-- T_BASAL_TEMP 
            sSQL = "ALTER TABLE T_BASAL_TEMP ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_BASAL_TEMP", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            'ポンプ停止
            sSQL = "ALTER TABLE T_POMP_STOP ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_POMP_STOP", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)

            sSQL = "ALTER TABLE T_FOOD ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_FOOD", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)


            sSQL = "ALTER TABLE T_FOOD_PICTURE ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_FOOD_PICTURE", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)


            sSQL = "ALTER TABLE T_C48_INFO ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,DELETE_FLG TEXT(1) "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            If isExistsColumn("T_C48_INFO", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)


            sSQL = "ALTER TABLE INF_TIMEZONE ADD COLUMN "
            sSQL &= " DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' INF_TIMEZONE gets only DEVICE_ID, SUB_ID and SYNC_ENT_DATETIME, the same sync
            ' columns WORK_ESMBG_TIME_ZONE carries.
            If isExistsColumn("INF_TIMEZONE", "DEVICE_ID", "") = False Then DB.ExecuteSQL(sSQL, False)


            ' DATA_HINKAI
            sSQL = "ALTER TABLE DATA_HINKAI ADD COLUMN "
            sSQL &= "  DELETE_FLG TEXT(1) "


            sSQL &= " ,DEVICE_ID LONG "

            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "
            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' DELETE_FLG is listed first here, so it is the guard column. DATA_HINKAI gets no
            ' SUB_ID.
            If isExistsColumn("DATA_HINKAI", "DELETE_FLG", "") = False Then DB.ExecuteSQL(sSQL, False)

            'T_BOLUS 
            sSQL = "ALTER TABLE T_BOLUS ADD COLUMN "
            sSQL &= "  DELETE_FLG TEXT(1) "


            sSQL &= " ,DEVICE_ID LONG "
            sSQL &= " ,SUB_ID LONG "
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "

            sSQL &= " ,SYNC_KEY_DATETIME TEXT(17) "

            If IsSqlServer Then
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' As with DATA_HINKAI, DELETE_FLG comes first and is the guard; T_BOLUS also gets
            ' SUB_ID, five columns in all.
            If isExistsColumn("T_BOLUS", "DELETE_FLG", "") = False Then DB.ExecuteSQL(sSQL, False)


            sSQL = "CREATE TABLE DATA_ESMBG_COMMENT("
            sSQL &= "  ESMBG_ID TEXT(15) "
            sSQL &= " ,DOC_ESMBG_ID TEXT(15) "
            sSQL &= " ,ETSURAN_DATE TEXT(8) "
            sSQL &= " ,ETSURAN_TIME TEXT(6) "
            sSQL &= " ,ETSURAN_UPD_TIME TEXT(6) "
            sSQL &= " ,[COMMENT] MEMO "
            sSQL &= " ,COMMENT_DATETIME TEXT(14) "   'コメント日時
            sSQL &= " ,MAIL_FLG TEXT(1) "  'メール送信済みフラグ
            sSQL &= " ,USER_CHECK_FLG TEXT(1) "  '閲覧フラグ
            sSQL &= " ,USER_CHECK_DATETIME TEXT(14) "   'ユーザー側確認日時
            sSQL &= " ,USER_COMMENT MEMO "   'ユーザー連絡事項
            sSQL &= " ,USER_COMMENT_DATETIME TEXT(14) "  '利用者コメント日時
            sSQL &= " ,DELETE_FLG TEXT(1) "   '削除フラグ
            sSQL &= " ,SYNC_ENT_DATETIME TEXT(17) "  '同期登録日時
            sSQL &= " ,[STATUS] TEXT(1) "  '一般既読フラグ
            sSQL &= " ,READ_FLG TEXT(1) "  '未読フラグ
            ' The key allows one row per (ESMBG_ID, DOC_ESMBG_ID) pair per ETSURAN_DATE, so a
            ' second comment on the same date for the same pair collides.
            sSQL &= " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOC_ESMBG_ID, ETSURAN_DATE)"
            sSQL &= " )"

            If IsSqlServer Then
                ' Each MEMO column needs its own pattern. The brackets around COMMENT keep this
                ' one from matching inside "USER_COMMENT MEMO ", which the next line handles.
                sSQL = sSQL.Replace("[COMMENT] MEMO ", "[COMMENT] [nvarchar](max) ")
                sSQL = sSQL.Replace("USER_COMMENT MEMO ", "USER_COMMENT [nvarchar](max) ")
                sSQL = sSQL.Replace("AFTER_MEAL_TIME SHORT", "AFTER_MEAL_TIME int")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
                sSQL = sSQL.Replace("PrimaryKey", "PK_DATA_ESMBG_COMMENT")
            End If

            ' This is the only table created after the ALTER steps. After an ALTER failure it
            ' stays missing on later runs until those ALTERs succeed.
            If isExistsTable("DATA_ESMBG_COMMENT") = False Then DB.ExecuteSQL(sSQL, False)

            ' Runs last, so a failure anywhere above leaves INF_PATIENT without CONFIRM_DATETIME,
            ' and the next run goes through the step again (see the check at the top).
            sSQL = "ALTER TABLE INF_PATIENT ADD COLUMN "
            sSQL &= "  CONFIRM_DATETIME TEXT(14) "

            If IsSqlServer Then
                ' On SQL Server the statement reads ALTER TABLE INF_PATIENT ADD   CONFIRM_DATETIME
                ' nvarchar(14).
                sSQL = sSQL.Replace("COLUMN", "")
                sSQL = sSQL.Replace("LONG ", "int ")
                sSQL = sSQL.Replace("TEXT", "nvarchar")
            End If

            ' Runs with no existence check, because reaching this point means the check at the top
            ' found no CONFIRM_DATETIME.
            DB.ExecuteSQL(sSQL, False)

        Catch ex As Exception
            ' Any failing statement ends the step here. Later statements are not attempted,
            ' earlier ones are not undone (the next run skips them), and the exception is
            ' rethrown after logging so the caller sees the failure. An ALTER whose first column
            ' is missing but which adds another column already present fails the same way.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ADOERROR, CLASS_NAME, Diagnostics.EventLogEntryType.Error, ex.Message)
            ' GetCurrentMethod().Name yields VersionUpESMBGLink, so the message passed along reads
            ' "VersionUpESMBGLink Error" together with the exception.
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error", ex)
            ' Throw with no argument rethrows the same exception with its original stack trace, so
            ' the caller sees where the statement failed.
            Throw
        End Try
    End Sub
#End Region

End Class
