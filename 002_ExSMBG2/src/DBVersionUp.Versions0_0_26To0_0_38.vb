' Upgrades the application's database schema one version step at a time, with one private Sub per
' step from 0.0.26 to 0.0.38, through raw SQL sent to DB.ExecuteSQL and through table DAOs that
' take DB. Almost every change is gated on isExistsTable, isExistsColumn or isColumnTypeDouble, so
' an item the database already has is skipped. The exceptions are the DATA_POCT_UNREGIST rebuilds
' in 0.0.30 and 0.0.32 and the resize call in 0.0.33, which run on every call. Later steps alter
' tables that earlier ones create; for example, INF_POCT_MASTER from 0.0.27 is altered in 0.0.28
' and 0.0.30. If the steps run out of version order, those ALTER statements target a table that
' may not exist. Every step fails the same way: it logs the message, shows it with the method name
' and the SQL local, and rethrows to the caller.
Option Strict On
Option Explicit On

Imports ADODB
Imports LogLib
Imports ExSMBG2.Common

Partial Public Class DBVersionUp : Implements IDisposable

#Region "0.0.26 -> Next"
    ''' <summary>
    ''' Creates T_TEMP when it is missing and adds three one-character text columns through DAOs,
    ''' each only when its own check reports it absent. T_TEMP is created without a primary key,
    ''' unlike the WORK_ESMBG_TEMP work table added in 0.0.27.
    ''' </summary>
    Private Sub VersionUp0_0_26()

        ' Holds the statement shown by ShowErrMsgBox on failure. Only the T_TEMP create assigns
        ' it, so a failure during a DAO column addition reports either an empty string or the
        ' CREATE TABLE text.
        Dim SQL As String = String.Empty

        Try
            'Temp table not exists
            If Not isExistsTable("T_TEMP") Then
                'T_TEMP 新規作成
                SQL = "CREATE TABLE T_TEMP( " & _
                    "    PATIENT_ID  TEXT(15)  " & _
                    " ,ENTRY_DATE  TEXT(8)  " & _
                    " ,ENTRY_TIME  TEXT(4)  " & _
                    " ,TEMP        TEXT(6)  " & _
                    " ,DEVICE_ID   LONG  " & _
                    " ,SUB_ID      LONG  " & _
                    " ,DELETE_FLG  TEXT(1)  " & _
                    " ,SYNC_ENT_DATETIME     TEXT(17)  " & _
                    " ,SYNC_KEY_DATETIME     TEXT(17) " & _
                    " )"

                DB.ExecuteSQL(SQL, False)
            End If


            'Weekly chart
            If Not isExistsColumn("INF_MASTER", "WEEKLY_CHART", "") Then
                ' Each addition opens its own DAO in a Using block, so the DAO is disposed right
                ' after its single AddTextColumn call, whether or not that call throws.
                Using DM As New Common.DataMasterDao(DB)
                    DM.AddTextColumn("WEEKLY_CHART", 1)
                End Using
            End If


            'Week chart
            If Not isExistsColumn("INF_DISPLAY_DETAIL", "WCG_GRAPHLINE", "") Then
                Using DD As New Common.DataInfDisplayDetailDao(DB)
                    DD.AddTextColumn("WCG_GRAPHLINE", 1)
                End Using
            End If
            ' WCG_GRAPHLINE and WCG_SDRANGE are checked separately, so a database that already
            ' holds one of them still gains the other without hitting a duplicate-column add.
            If Not isExistsColumn("INF_DISPLAY_DETAIL", "WCG_SDRANGE", "") Then
                Using DD As New Common.DataInfDisplayDetailDao(DB)
                    DD.AddTextColumn("WCG_SDRANGE", 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' GetCurrentMethod().Name yields the step name, such as VersionUp0_0_26, so the
            ' message box identifies which version step failed.
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            ' A bare Throw rethrows the same exception with its stack trace intact, so the caller
            ' still sees the step fail after the message box.
            Throw
        End Try

    End Sub


#End Region


#Region "0.0.27 -> Next"

    ''' <summary>
    ''' Creates the POCT master and unregistered-measurement tables and adds two columns to the
    ''' latter. It also creates WORK_ESMBG_TEMP, converts three work-table columns to FLOAT and adds
    ''' MEAL_TYPE to two food tables.
    ''' </summary>
    Private Sub VersionUp0_0_27()

        Dim SQL As String = String.Empty

        Try
            'Poct system.
            If Not isExistsTable("INF_POCT_MASTER") Then
                'INF_POCT_MASTER 新規作成
                SQL = "CREATE TABLE INF_POCT_MASTER(  " & _
                    "     BYOTO_USE_KBN          TEXT(1) " & _
                    "    ,MEAS_USER_AUTH_KBN     TEXT(1) " & _
                    "    ,MEAS_USER_ALL_AUTH_KBN TEXT(1) " & _
                    " )"
                ' INF_POCT_MASTER starts with three flag columns here; 0.0.28 adds three more and
                ' 0.0.30 adds one.
                DB.ExecuteSQL(SQL, False)
            End If

            ' Created here without a key. 0.0.30 and 0.0.32 later drop this table and rebuild it
            ' with a primary key, which discards its rows.
            If Not isExistsTable("DATA_POCT_UNREGIST") Then
                'DATA_POCT_UNREGIST 新規作成
                SQL = "CREATE TABLE DATA_POCT_UNREGIST(  " & _
                    "     SERIAL_NO          TEXT(20) " & _
                    "    ,MEAS_DAY           TEXT(8) " & _
                    "    ,MEAS_TIME          TEXT(4) " & _
                    "    ,MEAS_SEQ           TEXT(10) " & _
                    "    ,PRODUCT_CD         TEXT(20) " & _
                    "    ,PATIENT_ID         TEXT(15) " & _
                    "    ,MEAS_USERID        TEXT(15) " & _
                    "    ,GLUCOSE            LONG " & _
                    "    ,HL_FLG             TEXT(1) " & _
                    "    ,MARK               TEXT(1) " & _
                    "    ,MEAS_TZ            TEXT(1) " & _
                    "    ,CAUSE_FLG          TEXT(1) " & _
                    "    ,SENSOR_LOTNO       TEXT(20) " & _
                    "    ,PATIENT_ID_STATUS  TEXT(2) " & _
                    "    ,MEAS_USERID_STATUS TEXT(2) " & _
                    "    ,REGIST_DATETIME    TEXT(14) " & _
                    " )"

                DB.ExecuteSQL(SQL, False)
            End If

            'DATA_POCT_UNREGIST BYOTO_AUTH
            If Not isExistsColumn("DATA_POCT_UNREGIST", "BYOTO_AUTH", "") Then
                ' BYOTO_AUTH is added here, but the column lists used to rebuild
                ' DATA_POCT_UNREGIST in 0.0.30 and 0.0.32 do not include it, so the column does
                ' not survive those steps.
                Dim SqlAddColumn As String = ""
                SqlAddColumn = "ALTER TABLE DATA_POCT_UNREGIST ADD COLUMN  " & _
                     "BYOTO_AUTH TEXT(1)"

                ' SQL is assigned before executing so that, if this ALTER fails, it is the
                ' statement shown in the error box.
                SQL = SqlAddColumn
                DB.ExecuteSQL(SqlAddColumn, False)
            End If

            'DATA_POCT_UNREGIST SOFT_VER
            If Not isExistsColumn("DATA_POCT_UNREGIST", "SOFT_VER", "") Then
                ' SOFT_VER TEXT(4) is declared inline in the rebuilt table of 0.0.30 and 0.0.32,
                ' so unlike BYOTO_AUTH it is kept.
                Dim SqlAddColumn As String = ""
                SqlAddColumn = "ALTER TABLE DATA_POCT_UNREGIST ADD COLUMN  " & _
                     "SOFT_VER TEXT(4)"

                SQL = SqlAddColumn
                DB.ExecuteSQL(SqlAddColumn, False)
            End If

            'ESMBG_TEMPテーブル
            If Not isExistsTable("WORK_ESMBG_TEMP") Then

                ' The four-column key ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME
                ' lets rows from the same id, download and device repeat only when their
                ' SYNC_KEY_DATETIME differs. The constraint is named PrimaryKey.
                Dim SQLCreateTable As String = ""
                SQLCreateTable = "CREATE TABLE WORK_ESMBG_TEMP("
                SQLCreateTable = SQLCreateTable & "  ESMBG_ID TEXT(15) "
                SQLCreateTable = SQLCreateTable & " ,DOWNLOAD_DATETIME TEXT(16) "
                SQLCreateTable = SQLCreateTable & " ,ENTRY_DATE TEXT(8) "
                SQLCreateTable = SQLCreateTable & " ,ENTRY_TIME TEXT(4) "
                SQLCreateTable = SQLCreateTable & " ,TEMP       TEXT(6) "
                SQLCreateTable = SQLCreateTable & " ,DEVICE_ID LONG "
                SQLCreateTable = SQLCreateTable & " ,SUB_ID LONG "
                SQLCreateTable = SQLCreateTable & " ,DELETE_FLG TEXT(1) "
                SQLCreateTable = SQLCreateTable & " ,SYNC_ENT_DATETIME TEXT(17) "
                SQLCreateTable = SQLCreateTable & " ,SYNC_KEY_DATETIME TEXT(17) "
                SQLCreateTable = SQLCreateTable & " ,CONSTRAINT PrimaryKey PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)"

                SQLCreateTable = SQLCreateTable & " )"

                ' Copied into SQL so that a failed create is the statement shown in the error box.
                SQL = SQLCreateTable
                DB.ExecuteSQL(SQLCreateTable, False)

            End If

            'ESMBG_BOLUS NORMAL_VALUE
            If Not isColumnTypeDouble("WORK_ESMBG_BOLUS", "NORMAL_VALUE") Then
                ' Runs only when isColumnTypeDouble reports that NORMAL_VALUE is not a double, so
                ' a second run issues no ALTER. This statement is not copied into SQL, so on
                ' failure the error box shows whatever SQL last held.
                Dim SQLAltertable As String = "ALTER TABLE WORK_ESMBG_BOLUS ALTER COLUMN NORMAL_VALUE FLOAT "
                DB.ExecuteSQL(SQLAltertable, False)
            End If

            'ESMBG_BOLUS SQARE_VALUE
            If Not isColumnTypeDouble("WORK_ESMBG_BOLUS", "SQARE_VALUE") Then
                ' SQARE_VALUE is used exactly as spelled, since ALTER COLUMN must name the column
                ' as it exists in WORK_ESMBG_BOLUS.
                Dim SQLAltertable As String = "ALTER TABLE WORK_ESMBG_BOLUS ALTER COLUMN SQARE_VALUE FLOAT "
                DB.ExecuteSQL(SQLAltertable, False)
            End If

            'ESMBG_FOOD CARBO
            If Not isColumnTypeDouble("WORK_ESMBG_FOOD", "CARBO") Then
                ' CARBO in WORK_ESMBG_FOOD gets the same FLOAT conversion, gated on its own type
                ' check.
                Dim SQLAltertable As String = "ALTER TABLE WORK_ESMBG_FOOD ALTER COLUMN CARBO FLOAT "
                DB.ExecuteSQL(SQLAltertable, False)
            End If

            'T_FOOD MEAL_TYPE
            If Not isExistsColumn("T_FOOD", "MEAL_TYPE", "") Then
                ' MEAL_TYPE is added to both T_FOOD and WORK_ESMBG_FOOD with the same TEXT(1)
                ' type, each behind its own existence check.
                Dim SQLAlter As String = "ALTER TABLE T_FOOD ADD COLUMN MEAL_TYPE TEXT(1) "
                DB.ExecuteSQL(SQLAlter, False)
            End If

            'WORK_ESMBG_FOOD MEAL_TYPE
            If Not isExistsColumn("WORK_ESMBG_FOOD", "MEAL_TYPE", "") Then
                Dim SQLAlter As String = "ALTER TABLE WORK_ESMBG_FOOD ADD COLUMN MEAL_TYPE TEXT(1) "
                DB.ExecuteSQL(SQLAlter, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.28 -> Next"

    ''' <summary>
    ''' Adds three one-character columns to INF_POCT_MASTER. These statements target the table
    ''' created in 0.0.27 and are guarded only by column checks, not by a table check.
    ''' </summary>
    Private Sub VersionUp0_0_28()

        ' None of the three branches assigns SQL, so an error in this step is shown with an empty
        ' statement.
        Dim SQL As String = String.Empty
        Try
            '名前チェック区分追加
            'Poct system.
            'MEAS_NAME_CHECK_KBN TEXT(1)
            If Not isExistsColumn("INF_POCT_MASTER", "MEAS_NAME_CHECK_KBN", "") Then

                Dim SQLAlter As String = "ALTER TABLE INF_POCT_MASTER ADD COLUMN MEAS_NAME_CHECK_KBN TEXT(1) "

                DB.ExecuteSQL(SQLAlter, False)
            End If

            'PATIENT_NAME_CHECK_KBN TEXT(1)
            If Not isExistsColumn("INF_POCT_MASTER", "PATIENT_NAME_CHECK_KBN", "") Then

                Dim SQLAlter As String = "ALTER TABLE INF_POCT_MASTER ADD COLUMN PATIENT_NAME_CHECK_KBN TEXT(1) "

                DB.ExecuteSQL(SQLAlter, False)
            End If

            'NAME_CHECK_USE_KBN TEXT(1)
            If Not isExistsColumn("INF_POCT_MASTER", "NAME_CHECK_USE_KBN", "") Then
                Dim SQLAlter As String = "ALTER TABLE INF_POCT_MASTER ADD COLUMN NAME_CHECK_USE_KBN TEXT(1) "

                DB.ExecuteSQL(SQLAlter, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.29 -> Next"

    ''' <summary>
    ''' Adds display, environment, config and master columns through the matching DAOs and creates
    ''' INF_HISTOGRAM_RANGE through its DAO. No raw SQL is built, so SQL stays empty in any error
    ''' message.
    ''' </summary>
    Private Sub VersionUp0_0_29()

        Dim SQL As String = String.Empty

        Try


            'Time reference
            If Not isExistsColumn("INF_DISPLAY_DETAIL", "LB_INPUT_FORMAT", "") Then
                Using DD As New Common.DataInfDisplayDetailDao(DB)
                    DD.AddTextColumn("LB_INPUT_FORMAT", 1)
                End Using
            End If

            'Histram range
            If Not isExistsTable("INF_HISTOGRAM_RANGE") Then
                ' The layout of INF_HISTOGRAM_RANGE comes from
                ' DataInfHistogramRangeDao.CreateTable rather than from SQL in this file.
                Using DH As New Common.DataInfHistogramRangeDao(DB)
                    DH.CreateTable(True)
                End Using
            End If

            '手動入力区分 data manual type
            If Not isExistsColumn("INF_DISPLAY_DETAIL", "DATA_MANUAL_ENTRY", "") Then
                Using DD As New Common.DataInfDisplayDetailDao(DB)
                    DD.AddTextColumn("DATA_MANUAL_ENTRY", 1)
                End Using
            End If


            'Logbook row setting
            If Not isExistsColumn("INF_ENVIRONMENT", "LOGBOOK_ROW_STRIPE", "") Then
                Using DE As New Common.DataEnvironmentDao(DB)
                    DE.AddTextColumn("LOGBOOK_ROW_STRIPE", 1)
                End Using
            End If

            'Logbook number of row display setting
            If Not isExistsColumn("INF_ENVIRONMENT", "LOGBOOK_DISP_ROW", "") Then
                Using DE As New Common.DataEnvironmentDao(DB)
                    ' LOGBOOK_DISP_ROW is given 2, where the other environment and display columns
                    ' added in this step get 1.
                    DE.AddTextColumn("LOGBOOK_DISP_ROW", 2)
                End Using
            End If

            'Ultra quick
            '変更するデータなし。

            'INF_CONFIG ULTRA_MIN1
            If Not isExistsColumn("INF_CONFIG", "ULTRA_MIN1", "") Then
                ' The three ULTRA_MIN columns get 3 here in INF_CONFIG and again below in
                ' INF_MASTER.
                Using DC As New Common.DataConfigDao(DB)
                    DC.AddTextColumn("ULTRA_MIN1", 3)
                End Using
            End If
            'INF_CONFIG ULTRA_MIN2
            If Not isExistsColumn("INF_CONFIG", "ULTRA_MIN2", "") Then
                Using DC As New Common.DataConfigDao(DB)
                    DC.AddTextColumn("ULTRA_MIN2", 3)
                End Using
            End If
            'INF_CONFIG ULTRA_MIN3
            If Not isExistsColumn("INF_CONFIG", "ULTRA_MIN3", "") Then
                Using DC As New Common.DataConfigDao(DB)
                    DC.AddTextColumn("ULTRA_MIN3", 3)
                End Using
            End If


            ' INF_MASTER also gets USE_ULTRA_MIN alongside its three ULTRA_MIN columns; INF_CONFIG
            ' gets no such column.
            If Not isExistsColumn("INF_MASTER", "USE_ULTRA_MIN", "") Then
                Using DM As New Common.DataMasterDao(DB)
                    DM.AddTextColumn("USE_ULTRA_MIN", 1)
                End Using
            End If
            If Not isExistsColumn("INF_MASTER", "ULTRA_MIN1", "") Then
                Using DM As New Common.DataMasterDao(DB)
                    DM.AddTextColumn("ULTRA_MIN1", 3)
                End Using
            End If
            If Not isExistsColumn("INF_MASTER", "ULTRA_MIN2", "") Then
                Using DM As New Common.DataMasterDao(DB)
                    DM.AddTextColumn("ULTRA_MIN2", 3)
                End Using
            End If
            If Not isExistsColumn("INF_MASTER", "ULTRA_MIN3", "") Then
                Using DM As New Common.DataMasterDao(DB)
                    DM.AddTextColumn("ULTRA_MIN3", 3)
                End Using
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.30 -> Next"

    ''' <summary>
    ''' Adds USE_POCT_UNREGIST to INF_POCT_MASTER, then drops and recreates DATA_POCT_UNREGIST
    ''' unconditionally. Any stored rows are lost, as is any column not listed in the new
    ''' definition, such as BYOTO_AUTH.
    ''' </summary>
    Private Sub VersionUp0_0_30()

        Dim SQL As String = String.Empty

        Try
            'Poct system unregist measdata flag
            'USE_POCT_UNREGIST TEXT(1)
            If Not isExistsColumn("INF_POCT_MASTER", "USE_POCT_UNREGIST", "") Then

                SQL = "ALTER TABLE INF_POCT_MASTER ADD COLUMN USE_POCT_UNREGIST TEXT(1) "

                DB.ExecuteSQL(SQL, False)
            End If


            'POCT Unregist data
            If isExistsTable("DATA_POCT_UNREGIST") Then
                ' The drop must come first because the CREATE below has no existence check and
                ' would fail against a table that already exists.
                SQL = "DROP TABLE DATA_POCT_UNREGIST "
                DB.ExecuteSQL(SQL, False)
            End If

            ' The key (SERIAL_NO, MEAS_DAY, MEAS_TIME, GLUCOSE) rejects two rows with the same
            ' serial number, day, time and glucose value. 0.0.32 adds MEAS_SEQ to this key.
            SQL = "CREATE TABLE DATA_POCT_UNREGIST(  " &
                "     PRODUCT_CD         TEXT(20) " &
                "    ,SERIAL_NO          TEXT(20) " &
                "    ,PATIENT_ID         TEXT(15) " &
                "    ,MEAS_USERID        TEXT(15) " &
                "    ,MEAS_DAY           TEXT(8) " &
                "    ,MEAS_TIME          TEXT(4) " &
                "    ,MEAS_SEQ           TEXT(10) " &
                "    ,GLUCOSE            LONG " &
                "    ,HL_FLG             TEXT(1) " &
                "    ,MARK               TEXT(1) " &
                "    ,MEAS_TZ            TEXT(1) " &
                "    ,CAUSE_FLG          TEXT(1) " &
                "    ,SENSOR_LOTNO       TEXT(20) " &
                "    ,PATIENT_ID_STATUS  TEXT(2) " &
                "    ,MEAS_USERID_STATUS TEXT(2) " &
                "    ,SOFT_VER           TEXT(4) " &
                "    ,REGIST_DATETIME    TEXT(14) " &
                "    ,CONSTRAINT PK_DATA_POCT_UNREGIST PRIMARY KEY (SERIAL_NO, MEAS_DAY, MEAS_TIME, GLUCOSE)" &
                " )"

            ' Runs on every call, whether or not the drop above ran.
            DB.ExecuteSQL(SQL, False)


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.31 -> Next"

    ''' <summary>
    ''' Adds three columns to INF_AUTO_PRINT, a table none of these steps create. Each ALTER runs
    ''' only when its column is missing, and SQL is assigned first so a failure shows the exact
    ''' statement.
    ''' </summary>
    Private Sub VersionUp0_0_31()

        Dim SQL As String = String.Empty

        Try
            'Auto print
            If Not isExistsColumn("INF_AUTO_PRINT", "AUTO_JPEG_TARGET", "") Then
                SQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN AUTO_JPEG_TARGET TEXT(50) "

                DB.ExecuteSQL(SQL, False)
            End If

            'Jpeg path
            If Not isExistsColumn("INF_AUTO_PRINT", "JPEG_PATH", "") Then
                ' JPEG_PATH is sized 255, the widest text column declared in this file.
                SQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN JPEG_PATH TEXT(255) "

                DB.ExecuteSQL(SQL, False)
            End If

            'Jpeg patient id folder
            If Not isExistsColumn("INF_AUTO_PRINT", "JPEG_PID_FOLDER", "") Then
                SQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN JPEG_PID_FOLDER TEXT(1) "

                DB.ExecuteSQL(SQL, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.32 -> Next"

    ''' <summary>
    ''' Repeats the 0.0.30 rebuild of DATA_POCT_UNREGIST with the same columns but adds MEAS_SEQ to
    ''' the primary key. Because the drop is unconditional, the table is emptied again here even if
    ''' 0.0.30 has just rebuilt it.
    ''' </summary>
    Private Sub VersionUp0_0_32()

        Dim SQL As String = String.Empty

        Try

            'POCT Unregist data
            If isExistsTable("DATA_POCT_UNREGIST") Then
                SQL = "DROP TABLE DATA_POCT_UNREGIST "
                DB.ExecuteSQL(SQL, False)
            End If

            ' Worked case: two rows with the same SERIAL_NO, MEAS_DAY, MEAS_TIME and GLUCOSE but
            ' MEAS_SEQ 1 and 2 collide under the 0.0.30 key, yet both are accepted under this one.
            SQL = "CREATE TABLE DATA_POCT_UNREGIST(  " &
                "     PRODUCT_CD         TEXT(20) " &
                "    ,SERIAL_NO          TEXT(20) " &
                "    ,PATIENT_ID         TEXT(15) " &
                "    ,MEAS_USERID        TEXT(15) " &
                "    ,MEAS_DAY           TEXT(8) " &
                "    ,MEAS_TIME          TEXT(4) " &
                "    ,MEAS_SEQ           TEXT(10) " &
                "    ,GLUCOSE            LONG " &
                "    ,HL_FLG             TEXT(1) " &
                "    ,MARK               TEXT(1) " &
                "    ,MEAS_TZ            TEXT(1) " &
                "    ,CAUSE_FLG          TEXT(1) " &
                "    ,SENSOR_LOTNO       TEXT(20) " &
                "    ,PATIENT_ID_STATUS  TEXT(2) " &
                "    ,MEAS_USERID_STATUS TEXT(2) " &
                "    ,SOFT_VER           TEXT(4) " &
                "    ,REGIST_DATETIME    TEXT(14) " &
                "    ,CONSTRAINT PK_DATA_POCT_UNREGIST PRIMARY KEY (SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE)" &
                " )"

            DB.ExecuteSQL(SQL, False)


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.33 -> Next"

    ''' <summary>
    ''' Resizes T_FOOD.PATIENT_ID to 15, the PATIENT_ID width used by every table this file creates.
    ''' The call is not gated here, so any check of the current width lies in AlterColCharLength.
    ''' </summary>
    Private Sub VersionUp0_0_33()

        ' SQL is never assigned in this step, so a failure is reported with an empty statement.
        Dim SQL As String = String.Empty

        Try
            AlterColCharLength("T_FOOD", "PATIENT_ID", 15)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.34 -> Next"

    ''' <summary>
    ''' Adds DISP_CALC_DAY_ONLY TEXT(1) with DEFAULT 0 to INF_MASTER, and skips the step entirely
    ''' when INF_MASTER does not exist.
    ''' </summary>
    Private Sub VersionUp0_0_34()
        Dim SQL As String = ""
        Try
            Dim txtType As String = "TEXT"
            Dim intTYpe As String = "LONG"
            Dim TableName As String = "INF_MASTER"
            Dim alterSQL As String
            Dim ColName As String = ""
            Dim ColLen As String = ""
            Dim DefValue As String = ""
            If isExistsTable(TableName) Then
                ColName = "DISP_CALC_DAY_ONLY"
                ColLen = "1"
                DefValue = "0"
                If Not isExistsColumn(TableName, ColName, "") Then
                    alterSQL = "ALTER TABLE " + TableName + " ADD COLUMN "
                    ' Worked string: with the values above, this builds ALTER TABLE INF_MASTER ADD
                    ' COLUMN DISP_CALC_DAY_ONLY TEXT(1) DEFAULT 0, apart from extra spaces.
                    alterSQL = alterSQL & "  " & ColName & " " & txtType & "(" & ColLen & ") DEFAULT " & DefValue & " "
                    ' Executed from alterSQL rather than SQL, so the error box for this step shows
                    ' an empty statement.
                    DB.ExecuteSQL(alterSQL, False)
                End If
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try
    End Sub


#End Region

#Region "0.0.35 -> Next"

    ''' <summary>
    ''' Creates INF_DATA_OTHER, keyed by patient and OTHER_NO, and ten data tables DATA_OTHER01 to
    ''' DATA_OTHER10, keyed by patient and MEAS_DAY. Each table is created only when missing, so a
    ''' rerun completes a partly created set.
    ''' </summary>
    Private Sub VersionUp0_0_35()
        Dim SQL As String = ""
        Try
            Dim txtType As String = "TEXT"
            Dim intType As String = "LONG"
            Dim tableName As String = ""

            ' --INF_DATA_OTHER存在しない場合、作成
            tableName = "INF_DATA_OTHER"
            If Not isExistsTable(tableName) Then
                SQL = "CREATE TABLE " & tableName & "( "
                SQL = SQL & "  PATIENT_ID " & txtType & "(15) "
                SQL = SQL & " ,OTHER_NO " & intType & " "
                SQL = SQL & " ,OTHER_NAME    " & txtType & "(20) "
                SQL = SQL & " ,OTHER_Y_SCALE    " & txtType & "(20) "
                SQL = SQL & " ,OTHER_Y_MIN    " & txtType & "(10) "
                SQL = SQL & " ,OTHER_Y_MAX   " & txtType & "(10) "
                SQL = SQL & " ,OTHER_AVELINE   " & txtType & "(1) "
                SQL = SQL & " ,OTHER_TRDLINE   " & txtType & "(1) "
                ' The constraint name embeds the table name, giving PK_INF_DATA_OTHER, so it does
                ' not clash with the key names of the DATA_OTHER tables.
                SQL = SQL & " ,CONSTRAINT PK_" & tableName & " PRIMARY KEY (PATIENT_ID,OTHER_NO)"
                SQL = SQL & " )"

                DB.ExecuteSQL(SQL, False)
            End If


            ' Each of the ten tables is checked on its own, so only the missing ones are created.
            For i As Integer = 1 To 10

                ' --DATA_OTHERx存在しない場合、作成
                tableName = "DATA_OTHER" & i.ToString("00")
                If Not isExistsTable(tableName) Then
                    SQL = "CREATE TABLE " & tableName & "( "
                    SQL = SQL & "  PATIENT_ID " & txtType & "(15) "
                    SQL = SQL & " ,MEAS_DAY    " & txtType & "(8) "
                    ' Each data table holds one D01 TEXT(10) value and one B01 TEXT(100) value per
                    ' patient per day, since PATIENT_ID and MEAS_DAY form the key.
                    SQL = SQL & " ,D01    " & txtType & "(10) "
                    SQL = SQL & " ,B01    " & txtType & "(100) "
                    SQL = SQL & " ,CONSTRAINT PK_" & tableName & " PRIMARY KEY (PATIENT_ID,MEAS_DAY)"
                    SQL = SQL & " )"

                    DB.ExecuteSQL(SQL, False)
                End If
            Next


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub


#End Region

#Region "0.0.36 -> Next"
    'T_WEIGHT テーブル追加
    Private Sub VersionUp0_0_36()
        ' Creates T_WEIGHT when missing. Its key PATIENT_ID, ENTRY_DATE, ENTRY_TIME allows one row
        ' per patient per date and time, and SQL holds the CREATE text so a failure shows it.
        Dim SQL As String = ""
        Try
            Dim txtType As String = "TEXT"
            Dim intType As String = "LONG"
            Dim dblType As String = "DOUBLE"
            Dim tableName As String = ""

            ' --T_WEIGHT 存在しない場合、作成
            tableName = "T_WEIGHT"
            If Not isExistsTable(tableName) Then
                SQL = "CREATE TABLE " & tableName & "( "
                SQL = SQL & "  PATIENT_ID " & txtType & "(15) "
                SQL = SQL & " ,ENTRY_DATE    " & txtType & "(8) "
                SQL = SQL & " ,ENTRY_TIME    " & txtType & "(4) "
                ' WEIGHT and BODY_FAT use DOUBLE, whereas T_TEMP stores its TEMP value as TEXT(6).
                SQL = SQL & " ,WEIGHT " & dblType & " "
                SQL = SQL & " ,BODY_FAT " & dblType & " "
                SQL = SQL & " ,DEVICE_ID " & intType & " "
                SQL = SQL & " ,SUB_ID " & intType & " "
                SQL = SQL & " ,DELETE_FLG    " & txtType & "(1) "
                SQL = SQL & " ,SYNC_ENT_DATETIME    " & txtType & "(17) "
                SQL = SQL & " ,SYNC_KEY_DATETIME    " & txtType & "(17) "
                SQL = SQL & " ,CONSTRAINT PK_" & tableName & " PRIMARY KEY (PATIENT_ID,ENTRY_DATE,ENTRY_TIME)"
                SQL = SQL & " )"

                DB.ExecuteSQL(SQL, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub


#End Region

#Region "0.0.37 -> Next"
    'DATA_HINKAI に ORDER_NO を追加
    Private Sub VersionUp0_0_37()
        ' Acts only when DATA_HINKAI exists and lacks ORDER_NO. If the table is missing, the step
        ' does nothing and raises no error.
        Dim SQL As String = ""
        Try
            Dim txtType As String = "TEXT"
            Dim intType As String = "LONG"
            Dim dblType As String = "DOUBLE"
            Dim tableName As String = ""

            'DATA_HINKAI ORDER_NO存在しない場合、追加
            Dim alterSQL As String
            Dim ColName As String = ""
            Dim ColLen As String = ""
            tableName = "DATA_HINKAI"
            If isExistsTable(tableName) Then
                ColName = "ORDER_NO"
                ColLen = "15"
                If Not isExistsColumn(tableName, ColName, "") Then
                    alterSQL = "ALTER TABLE " + tableName + " ADD COLUMN "
                    alterSQL = alterSQL & "  " & ColName & " " & txtType & "(" & ColLen & ")"
                    ' Runs alterSQL while SQL stays empty, so the error box shows no statement for
                    ' this step.
                    DB.ExecuteSQL(alterSQL, False)
                End If
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub

#End Region

#Region "0.0.38 -> Next"
    'INF_TIMEZONE_PATTERN テーブル追加
    Private Sub VersionUp0_0_38()
        ' Creates INF_TIMEZONE_PATTERN keyed by PATTERN_ID alone, so each pattern id has exactly
        ' one name and one set of eight ZONE values. The step is skipped when the table already
        ' exists.
        Dim SQL As String = ""
        Try
            Dim txtType As String = "TEXT"
            Dim intType As String = "LONG"
            Dim dblType As String = "DOUBLE"
            Dim tableName As String = ""

            ' --INF_TIMEZONE_PATTERN 存在しない場合、作成
            tableName = "INF_TIMEZONE_PATTERN"
            If Not isExistsTable(tableName) Then
                SQL = "CREATE TABLE " & tableName & "( "
                SQL = SQL & "  PATTERN_ID " & intType & " "
                SQL = SQL & " ,PATTERN_NAME    " & txtType & "(30) "
                ' ZONE_01 to ZONE_08 are each TEXT(4), the same width as the ENTRY_TIME and
                ' MEAS_TIME columns created in this file.
                SQL = SQL & " ,ZONE_01 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_02 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_03 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_04 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_05 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_06 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_07 " & txtType & "(4) "
                SQL = SQL & " ,ZONE_08 " & txtType & "(4) "
                SQL = SQL & " ,CONSTRAINT PK_" & tableName & " PRIMARY KEY (PATTERN_ID)"
                SQL = SQL & " )"

                DB.ExecuteSQL(SQL, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataBase, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message, SQL)
            Throw
        End Try

    End Sub


#End Region


End Class
