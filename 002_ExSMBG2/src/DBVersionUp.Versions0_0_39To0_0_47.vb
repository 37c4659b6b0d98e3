' Applies the database schema changes for versions 0.0.39 to 0.0.47, with one private step method
' per version in the DBVersionUp partial class. Each step builds DDL text by string concatenation
' and runs it through DB.ExecuteSQL. Most statements sit behind isExistsTable and isExistsColumn
' checks, so only tables that are absent get created and only columns that are absent get added.
' The steps do not pass data to one another: they touch only the DB object and the class's helper
' methods. Every step handles a failure the same way: it logs the exception, shows a message box,
' and rethrows so that the caller stops the upgrade at that version.
Imports ADODB
Imports System.Data.OleDb
Imports LogLib
Imports System.Data.SqlClient

Partial Public Class DBVersionUp : Implements IDisposable

#Region "メンバー変数"

#End Region

#Region " 0.0.39 "
    ''' <summary>
    ''' 0.0.39 BASIS内容物の変更に伴い、テーブル変更処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_39()

        ' strStep is the third argument to ShowErrMsgBox in this method's catch block. It stays an
        ' empty string throughout, so the message shows only the method name and the exception
        ' text.
        Dim strStep As String = ""

        Try

            'SQL文格納用
            Dim strSql As String
            ' The type keywords are kept in strings and spliced into each column spec, so
            ' strDataTypeText plus a length such as "(4)" gives TEXT(4). TEXT, LONG and DOUBLE are
            ' Access/Jet SQL type names, and ADD COLUMN is the matching Jet syntax.
            Dim strDataTypeText As String
            Dim strDataTypeLong As String
            Dim strDataTypeDouble As String

            strDataTypeText = "TEXT"
            strDataTypeLong = "LONG"
            strDataTypeDouble = "DOUBLE"

            '-----------------------------------------------------------
            'テーブル作成
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String

            strTable = ""
            strColumn = ""
            strValue = ""

            'INF_MASTERにカラム「TG_GRAPH」の追加
            strTable = "INF_MASTER"
            ' The column is added only when INF_MASTER already exists and lacks TG_GRAPH.
            ' Re-running the step on an upgraded database therefore issues no statement, and a
            ' missing INF_MASTER is not created here.
            If isExistsTable(strTable) = True Then
                strColumn = "TG_GRAPH"
                strValue = "1"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    ' Worked example: with INF_MASTER, TG_GRAPH and "1", the statement is "ALTER
                    ' TABLE INF_MASTER ADD COLUMN   TG_GRAPH TEXT(1) ". The extra spaces do no
                    ' harm in SQL.
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ") "
                    DB.ExecuteSQL(strSql, False)
                End If
            End If

            'INF_TG_SETTING
            strTable = "INF_TG_SETTING"
            ' This guard is the reverse of the one above: the table is created only when absent.
            ' An INF_TG_SETTING that already exists keeps its current columns, even if they differ
            ' from the list below.
            If isExistsTable(strTable) = False Then

                strSql = "CREATE TABLE " & strTable & "( "

                ' All 16 columns are text, and this table gets no primary key. The TG4_ and TG2_
                ' values are stored as TEXT(4) strings, so any number written there has to fit in
                ' four characters: "1000" fits, "12345" does not.
                strSql = strSql & "  TG_TYPE " & strDataTypeText & "(1) "
                strSql = strSql & " ,TG_AVELINE    " & strDataTypeText & "(1) "
                strSql = strSql & " ,TG_TRLINE " & strDataTypeText & "(1) "
                strSql = strSql & " ,TG4_SCALEY_MAX " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_SCALEY_MIN " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_SCALEY_VAL " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_GUIDELINE_VAL_HI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_GUIDELINE_VAL_MI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_GUIDELINE_VAL_LO " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_SCALEY_MAX " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_SCALEY_MIN " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_SCALEY_VAL " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_GUIDELINE_VAL_HI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_GUIDELINE_VAL_MI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_GUIDELINE_VAL_LO " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG_PATIENT_SAVE " & strDataTypeText & "(1) "
                strSql = strSql & " )"

                DB.ExecuteSQL(strSql, False)
            End If

            'INF_TG_CONFIG
            strTable = "INF_TG_CONFIG"
            If isExistsTable(strTable) = False Then

                strSql = "CREATE TABLE " & strTable & "( "

                ' INF_TG_CONFIG repeats INF_TG_SETTING's graph columns, without TG_PATIENT_SAVE,
                ' and puts PATIENT_ID first. The ID width of 15 matches the PATIENT_ID width used
                ' by the other tables in this file.
                strSql = strSql & "  PATIENT_ID " & strDataTypeText & "(15) "
                strSql = strSql & " ,TG_TYPE " & strDataTypeText & "(1) "
                strSql = strSql & " ,TG_AVELINE " & strDataTypeText & "(1) "
                strSql = strSql & " ,TG_TRLINE " & strDataTypeText & "(1) "
                strSql = strSql & " ,TG4_SCALEY_MAX " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_SCALEY_MIN " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_SCALEY_VAL " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_GUIDELINE_VAL_HI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_GUIDELINE_VAL_MI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG4_GUIDELINE_VAL_LO " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_SCALEY_MAX " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_SCALEY_MIN " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_SCALEY_VAL " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_GUIDELINE_VAL_HI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_GUIDELINE_VAL_MI " & strDataTypeText & "(4) "
                strSql = strSql & " ,TG2_GUIDELINE_VAL_LO " & strDataTypeText & "(4) "
                ' The key is named "PK_" plus the table name, here PK_INF_TG_CONFIG. Because it
                ' covers PATIENT_ID alone, the table holds at most one row per patient.
                ' VersionUp0_0_41 relies on the same naming pattern when it drops T_TEMP's key.
                strSql = strSql & " ,CONSTRAINT PK_" & strTable & " PRIMARY KEY (PATIENT_ID)"

                strSql = strSql & " )"

                DB.ExecuteSQL(strSql, False)
            End If

        Catch ex As Exception
            ' Shared failure path: write the exception to the action log under CLASS_NAME, show it
            ' to the user, then rethrow.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strStep)
            ' A bare Throw rethrows the same exception object, so the caller receives the original
            ' error and can stop before any later version step runs.
            Throw


        End Try

    End Sub
#End Region

#Region " 0.0.40 "
    ''' <summary>
    ''' 0.0.40 活動量テーブル対応(add)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_40()

        Dim strStep As String = ""

        Try

            'SQL文格納用
            Dim strSql As String
            Dim strDataTypeText As String
            Dim strDataTypeLong As String
            Dim strDataTypeDouble As String

            strDataTypeText = "TEXT"
            strDataTypeLong = "LONG"
            strDataTypeDouble = "DOUBLE"

            '-----------------------------------------------------------
            'テーブル作成
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String

            strTable = ""
            strColumn = ""
            strValue = ""

            'WORK_ESMBG_ACTIVITY
            strTable = "WORK_ESMBG_ACTIVITY"
            ' The WORK_ tables carry ESMBG_ID and DOWNLOAD_DATETIME, while the T_ tables carry
            ' PATIENT_ID. A work row is therefore identified by the device ID and the download it
            ' came from, not by the patient.
            If isExistsTable(strTable) = False Then

                strSql = "CREATE TABLE " & strTable & "( "

                ' Fixed widths: DOWNLOAD_DATETIME TEXT(16), ENTRY_DATE TEXT(8), ENTRY_TIME
                ' TEXT(4), and both SYNC_ columns TEXT(17). ACTIVITY is DOUBLE, while STEP,
                ' DEVICE_ID and SUB_ID are LONG.
                strSql = strSql & "  ESMBG_ID " & strDataTypeText & "(15) "
                strSql = strSql & " ,DOWNLOAD_DATETIME " & strDataTypeText & "(16) "
                strSql = strSql & " ,ENTRY_DATE " & strDataTypeText & "(8) "
                strSql = strSql & " ,ENTRY_TIME " & strDataTypeText & "(4) "
                strSql = strSql & " ,ACTIVITY " & strDataTypeDouble & " "
                strSql = strSql & " ,STEP " & strDataTypeLong & " "
                strSql = strSql & " ,DATA_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,TIME_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,DEVICE_ID " & strDataTypeLong & " "
                strSql = strSql & " ,SUB_ID " & strDataTypeLong & " "
                strSql = strSql & " ,DELETE_FLG " & strDataTypeText & "(1) "
                strSql = strSql & " ,SYNC_ENT_DATETIME " & strDataTypeText & "(17) "
                strSql = strSql & " ,SYNC_KEY_DATETIME " & strDataTypeText & "(17) "
                ' This four-part key allows one row per ESMBG_ID, download, date and time. The
                ' same entry date and time can appear again under a different DOWNLOAD_DATETIME.
                strSql = strSql & " ,CONSTRAINT PK_" & strTable & " PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME,ENTRY_DATE ,ENTRY_TIME)"
                strSql = strSql & " )"

                DB.ExecuteSQL(strSql, False)
            End If

            'T_ESMBG_ACTIVITY
            strTable = "T_ESMBG_ACTIVITY"
            If isExistsTable(strTable) = False Then

                strSql = "CREATE TABLE " & strTable & "( "

                strSql = strSql & "  PATIENT_ID " & strDataTypeText & "(15) "
                strSql = strSql & " ,ENTRY_DATE " & strDataTypeText & "(8) "
                strSql = strSql & " ,ENTRY_TIME " & strDataTypeText & "(4) "
                strSql = strSql & " ,ACTIVITY " & strDataTypeDouble & " "
                strSql = strSql & " ,STEP " & strDataTypeLong & " "
                strSql = strSql & " ,DATA_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,TIME_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,DEVICE_ID " & strDataTypeLong & " "
                strSql = strSql & " ,SUB_ID " & strDataTypeLong & " "
                strSql = strSql & " ,DELETE_FLG " & strDataTypeText & "(1) "
                strSql = strSql & " ,SYNC_ENT_DATETIME " & strDataTypeText & "(17) "
                strSql = strSql & " ,SYNC_KEY_DATETIME " & strDataTypeText & "(17) "
                ' T_ESMBG_ACTIVITY drops DOWNLOAD_DATETIME from the key, so it keeps one row per
                ' patient, date and time. Two rows for the same patient and slot collide here,
                ' although they could coexist in the work table.
                strSql = strSql & " ,CONSTRAINT PK_" & strTable & " PRIMARY KEY (PATIENT_ID, ENTRY_DATE ,ENTRY_TIME)"
                strSql = strSql & " )"

                DB.ExecuteSQL(strSql, False)
            End If

            'WORK_ESMBG_ACTIVITY_DAY
            strTable = "WORK_ESMBG_ACTIVITY_DAY"
            ' The _DAY tables have the same columns minus ENTRY_TIME, so their keys stop at the
            ' date and hold one row per day.
            If isExistsTable(strTable) = False Then

                strSql = "CREATE TABLE " & strTable & "( "

                strSql = strSql & "  ESMBG_ID " & strDataTypeText & "(15) "
                strSql = strSql & " ,DOWNLOAD_DATETIME " & strDataTypeText & "(16) "
                strSql = strSql & " ,ENTRY_DATE " & strDataTypeText & "(8) "
                strSql = strSql & " ,ACTIVITY " & strDataTypeDouble & " "
                strSql = strSql & " ,STEP " & strDataTypeLong & " "
                strSql = strSql & " ,DATA_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,TIME_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,DEVICE_ID " & strDataTypeLong & " "
                strSql = strSql & " ,SUB_ID " & strDataTypeLong & " "
                strSql = strSql & " ,DELETE_FLG " & strDataTypeText & "(1) "
                strSql = strSql & " ,SYNC_ENT_DATETIME " & strDataTypeText & "(17) "
                strSql = strSql & " ,SYNC_KEY_DATETIME " & strDataTypeText & "(17) "
                strSql = strSql & " ,CONSTRAINT PK_" & strTable & " PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME,ENTRY_DATE)"
                strSql = strSql & " )"

                DB.ExecuteSQL(strSql, False)
            End If

            'T_ESMBG_ACTIVITY_DAY
            strTable = "T_ESMBG_ACTIVITY_DAY"
            If isExistsTable(strTable) = False Then

                strSql = "CREATE TABLE " & strTable & "( "

                strSql = strSql & "  PATIENT_ID " & strDataTypeText & "(15) "
                strSql = strSql & " ,ENTRY_DATE " & strDataTypeText & "(8) "
                strSql = strSql & " ,ACTIVITY " & strDataTypeDouble & " "
                strSql = strSql & " ,STEP " & strDataTypeLong & " "
                strSql = strSql & " ,DATA_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,TIME_KBN " & strDataTypeText & "(1) "
                strSql = strSql & " ,DEVICE_ID " & strDataTypeLong & " "
                strSql = strSql & " ,SUB_ID " & strDataTypeLong & " "
                strSql = strSql & " ,DELETE_FLG " & strDataTypeText & "(1) "
                strSql = strSql & " ,SYNC_ENT_DATETIME " & strDataTypeText & "(17) "
                strSql = strSql & " ,SYNC_KEY_DATETIME " & strDataTypeText & "(17) "
                ' Example: PATIENT_ID "P1" with ENTRY_DATE "20240101" can exist only once in
                ' T_ESMBG_ACTIVITY_DAY, whatever its TIME_KBN or DATA_KBN.
                strSql = strSql & " ,CONSTRAINT PK_" & strTable & " PRIMARY KEY (PATIENT_ID, ENTRY_DATE)"
                strSql = strSql & " )"

                DB.ExecuteSQL(strSql, False)
            End If


        Catch ex As Exception
            ' Same log, show and rethrow sequence as the other steps.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)

            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strStep)
            Throw


        End Try

    End Sub
#End Region

#Region " 0.0.41 "
    ''' <summary>
    ''' 0.0.41 メンバーに「電カル使用対象」フラグ追加/BMG_AUTO終了時間追加(add)
    '''        患者ごとの補正値設定事項追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_41()

        Dim strStep As String = ""

        Try

            'SQL文格納用
            Dim strSql As String
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String
            Dim strDataTypeText As String
            Dim strDataTypeLong As String
            Dim strDataTypeDouble As String

            strDataTypeText = "TEXT"
            strDataTypeLong = "LONG"
            strDataTypeDouble = "DOUBLE"

            strTable = ""
            strColumn = ""
            strValue = ""

            strTable = "T_TEMP"

            ' These two ALTER COLUMN statements have no isExistsColumn guard. If DEVICE_ID or
            ' SYNC_KEY_DATETIME is missing from T_TEMP, the statement throws and the outer catch
            ' stops the upgrade.
            If isExistsTable(strTable) = True Then

                '同期キーカラム(デバイスID)変更
                strSql = "ALTER TABLE " & strTable & " ALTER COLUMN DEVICE_ID int  NOT NULL "
                ' The key columns are made NOT NULL before the primary key is rebuilt, because
                ' primary key columns cannot hold nulls. The type names here are int and nvarchar,
                ' not the TEXT and LONG keywords used in the other steps.
                DB.ExecuteSQL(strSql, False)

                '同期キーカラム(機器内通番)変更
                strSql = "ALTER TABLE " & strTable & " ALTER COLUMN SYNC_KEY_DATETIME nvarchar(17) NOT NULL "
                DB.ExecuteSQL(strSql, False)

                '４．プライマリーの変更
                Try
                    ' The existing key may be named PK_T_TEMP, the pattern this class uses, or
                    ' PrimaryKey, the default name Access gives. Each drop is in its own catch
                    ' that swallows errors, so a name that does not exist stops neither the other
                    ' attempt nor the add below.
                    strSql = "ALTER TABLE " & strTable & " DROP CONSTRAINT PK_" & strTable & " "
                    DB.ExecuteSQL(strSql, False)
                Catch ex As Exception

                End Try
                Try
                    strSql = "ALTER TABLE " & strTable & " DROP CONSTRAINT PrimaryKey "
                    DB.ExecuteSQL(strSql, False)
                Catch ex As Exception

                End Try

                ' The rebuilt key is PATIENT_ID, DEVICE_ID and SYNC_KEY_DATETIME, so one patient
                ' can have rows with the same sync stamp from different devices. If neither drop
                ' removed the old key, this add fails and the upgrade stops.
                strSql = "ALTER TABLE " & strTable & " ADD CONSTRAINT PK_" & strTable & " PRIMARY KEY (PATIENT_ID, DEVICE_ID, SYNC_KEY_DATETIME )"
                DB.ExecuteSQL(strSql, False)

            End If

            ' Only the work table name is passed to ChangeTc48ColumnFloat; the helper acts on
            ' whatever table it is given.
            strTable = "T_C48_INFO_WORK"

            'データ型をlongからfloatに変えるカラム
            ChangeTc48ColumnFloat(strTable)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strStep)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' T_C48_INFO(WORK)のデータ型を変える(longからfloatに)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeTc48ColumnFloat(ByVal strTableName As String)
        ' strSql starts as String.Empty so the catch block always has a value to pass. Each
        ' statement is assigned before ExecuteSQL runs it, so on failure strSql holds the
        ' statement that failed, for example "ALTER TABLE T_C48_INFO_WORK ALTER COLUMN
        ' CHECK_05_TIME FLOAT ".
        Dim strSql As String = String.Empty
        Dim strColumn As String

        'SQL文格納用
        Try

            strColumn = String.Empty
            'T_C48_INFO
            If isExistsTable(strTableName) Then

                ' The columns converted are CHECK_01 to CHECK_03, each with _1 and _2; CHECK_04 to
                ' CHECK_06; and CHECK_07_1 to CHECK_07_5, all ending in _TIME. That makes 6 + 3 +
                ' 5 = 14 ALTER COLUMN statements.
                strColumn = "CHECK_01_1_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_01_2_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_02_1_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_02_2_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_03_1_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_03_2_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_04_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_05_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_06_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_07_1_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_07_2_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_07_3_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_07_4_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

                strColumn = "CHECK_07_5_TIME"
                strSql = "ALTER TABLE " & strTableName & " ALTER COLUMN " & strColumn & " FLOAT "
                DB.ExecuteSQL(strSql, False)

            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            ' This rethrow reaches VersionUp0_0_41's catch block, which logs and shows a second
            ' message before rethrowing again. One failure here therefore produces two log entries
            ' and two message boxes.
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strSql)
            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            Throw
        End Try
    End Sub

#End Region

#Region " 0.0.42 "
    ''' <summary>
    ''' 0.0.42 絞込み条件追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_42()

        Dim strStep As String = ""

        Try

            'SQL文格納用
            Dim strSql As String
            Dim strDataTypeText As String
            Dim strDataTypeLong As String
            Dim strDataTypeDouble As String

            strDataTypeText = "TEXT"
            strDataTypeLong = "LONG"
            strDataTypeDouble = "DOUBLE"

            '-----------------------------------------------------------
            'テーブル作成
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String

            strTable = ""
            strColumn = ""
            strValue = ""

            'INF_CONDITION
            strTable = "INF_CONDITION"
            ' All four columns are added only when INF_CONDITION exists, and each is added only if
            ' it is missing. A partly upgraded table gets only the columns it lacks.
            If isExistsTable(strTable) = True Then
                strColumn = "SERCH_PATIENT_DIV"
                strValue = "1"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    ' Widths, traced: SERCH_PATIENT_DIV and SERCH_PROTECT become TEXT(1), while
                    ' SERCH_BYOTO_ID and SERCH_ROOM_NO become TEXT(30), giving for example "ALTER
                    ' TABLE INF_CONDITION ADD COLUMN   SERCH_ROOM_NO TEXT(30)".
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                strColumn = "SERCH_BYOTO_ID"
                strValue = "30"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                strColumn = "SERCH_ROOM_NO"
                strValue = "30"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                strColumn = "SERCH_PROTECT"
                strValue = "1"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)

            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strStep)
            Throw


        End Try

    End Sub
#End Region

#Region " 0.0.43 "
    ''' <summary>
    ''' 0.0.43 IDの桁数変更(add)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_43()

        Dim strStep As String = ""

        Try

            'SQL文格納用
            Dim strSql As String
            Dim strDataTypeText As String
            Dim strDataTypeLong As String
            Dim strDataTypeDouble As String

            strDataTypeText = "TEXT"
            strDataTypeLong = "LONG"
            strDataTypeDouble = "DOUBLE"

            '-----------------------------------------------------------
            'テーブル作成
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String

            strTable = ""
            strColumn = ""
            strValue = ""

            ' Every table below gets PATIENT_ID set to length 15. CInt("15") gives 15, matching
            ' the TEXT(15) PATIENT_ID columns that VersionUp0_0_39 and VersionUp0_0_40 create.
            strColumn = "PATIENT_ID"
            strValue = "15"

            strTable = "T_BASAL"
            ' The ten calls are not wrapped in their own Try blocks, so an exception from any one
            ' call skips the remaining tables and falls through to the catch. No table-existence
            ' check is made at this level.
            AlterColCharLength(strTable, strColumn, CInt(strValue))
            '追加
            strTable = "T_BASAL_INFO"
            AlterColCharLength(strTable, strColumn, CInt(strValue))
            strTable = "T_BASAL_TEMP"
            AlterColCharLength(strTable, strColumn, CInt(strValue))
            '追加

            strTable = "T_BOLUS"
            AlterColCharLength(strTable, strColumn, CInt(strValue))

            strTable = "T_C48_INFO"
            AlterColCharLength(strTable, strColumn, CInt(strValue))


            strTable = "T_EVENT"
            AlterColCharLength(strTable, strColumn, CInt(strValue))

            strTable = "T_FOOD_PICTURE"
            AlterColCharLength(strTable, strColumn, CInt(strValue))

            strTable = "T_GLUCOSE"
            AlterColCharLength(strTable, strColumn, CInt(strValue))

            strTable = "T_INSULIN"
            AlterColCharLength(strTable, strColumn, CInt(strValue))

            strTable = "T_WALK"
            AlterColCharLength(strTable, strColumn, CInt(strValue))

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strStep)
            Throw

        End Try

    End Sub
#End Region

#Region " 0.0.44 "
    ''' <summary>
    ''' 0.0.44 院内汎用ＤＢ対応(add)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_44()

        'SQL文格納用
        Dim strSql As String = ""

        ' strSql is declared outside the Try so the catch can pass the last built statement to
        ' ShowErrMsgBox.
        Try

            Dim strDataTypeText As String
            Dim strDataTypeLong As String
            Dim strDataTypeDouble As String

            strDataTypeText = "TEXT"
            strDataTypeLong = "LONG"
            strDataTypeDouble = "DOUBLE"

            '-----------------------------------------------------------
            'テーブル作成
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String

            strTable = ""
            strColumn = ""
            strValue = ""

            'INF_KARTE_OPTION
            strTable = "INF_KARTE_OPTION"
            ' The five KNJ_ columns are added only to an existing INF_KARTE_OPTION, each one only
            ' if missing. Widths in order: KNJ_DBTYPE 1, KNJ_SERVER 255, KNJ_DBNAME 128, KNJ_USER
            ' 20, KNJ_PASS 127.
            If isExistsTable(strTable) = True Then

                '接続先DB
                strColumn = "KNJ_DBTYPE"
                strValue = "1"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    ' Worked example: the first column gives "ALTER TABLE INF_KARTE_OPTION ADD
                    ' COLUMN   KNJ_DBTYPE TEXT(1)".
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                '接続先サーバー名
                strColumn = "KNJ_SERVER"
                strValue = "255"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                'DB名
                strColumn = "KNJ_DBNAME"
                strValue = "128"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                'ユーザー名
                strColumn = "KNJ_USER"
                strValue = "20"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

                'パスワード
                strColumn = "KNJ_PASS"
                strValue = "127"
                If isExistsColumn(strTable, strColumn, "") = False Then
                    strSql = "ALTER TABLE " & strTable & " ADD COLUMN "
                    strSql = strSql & "  " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                    DB.ExecuteSQL(strSql, False)
                End If

            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strSql)
            Throw

        End Try

    End Sub
#End Region

#Region " 0.0.45 "
    ''' <summary>
    ''' 0.0.45 轟ワーク修正
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_45()

        'SQL文格納用
        Dim strSql As String = ""

        Try

            Dim strDataTypeText As String

            strDataTypeText = "TEXT"

            '-----------------------------------------------------------
            'テーブル作成
            Dim strTable As String
            Dim strColumn As String
            Dim strValue As String

            strTable = ""
            strColumn = ""
            strValue = ""

            strTable = "DATA_HINKAI"
            strColumn = "SYNC_KEY_DATETIME"
            strValue = "50"
            ' AndAlso short-circuits, so isExistsColumn is not called when the table is absent.
            ' Only an existing column is altered; the step never adds one. Example statement:
            ' "ALTER TABLE DATA_HINKAI ALTER COLUMN SYNC_KEY_DATETIME TEXT(50)".
            If isExistsTable(strTable) = True AndAlso isExistsColumn(strTable, strColumn, "") = True Then
                strSql = "ALTER TABLE " & strTable & " ALTER COLUMN " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                DB.ExecuteSQL(strSql, False)
            End If

            ' strColumn and strValue are not reassigned after DATA_HINKAI, so all four tables get
            ' the same SYNC_KEY_DATETIME TEXT(50) change. Editing those two assignments changes
            ' every table in this step.
            strTable = "DATA_HINKAI_LOG"
            If isExistsTable(strTable) = True AndAlso isExistsColumn(strTable, strColumn, "") = True Then
                strSql = "ALTER TABLE " & strTable & " ALTER COLUMN " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                DB.ExecuteSQL(strSql, False)
            End If

            strTable = "T_GLUCOSE_R"
            If isExistsTable(strTable) = True AndAlso isExistsColumn(strTable, strColumn, "") = True Then
                strSql = "ALTER TABLE " & strTable & " ALTER COLUMN " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                DB.ExecuteSQL(strSql, False)
            End If

            strTable = "WORK_ESMBG_GLUCOSE"
            If isExistsTable(strTable) = True AndAlso isExistsColumn(strTable, strColumn, "") = True Then
                strSql = "ALTER TABLE " & strTable & " ALTER COLUMN " & strColumn & " " & strDataTypeText & "(" & strValue & ")"
                DB.ExecuteSQL(strSql, False)
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)

            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strSql)
            Throw


        End Try

    End Sub
#End Region

#Region " 0.0.46 "
    ''' <summary>
    ''' 0.0.46 カルテを開いた時の情報をサーバーに送る
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_46()

        ' strSQL is declared outside the Try so the catch can report the CREATE statement if it
        ' fails.
        Dim strSQL As String = ""
        Try

            'データ型
            Dim strDataTypeTxt As String = "TEXT"

            'テーブル名
            Dim strTblName As String = ""
            'カラム名
            Dim strColName As String = ""
            Dim strColName2 As String = ""

            strTblName = "INF_INIT_VIEW"
            ' INF_INIT_VIEW is keyed by TERM_ID alone, so it stores one VIEW_ID and IS_COPY pair
            ' per TERM_ID.
            If isExistsTable(strTblName) = False Then
                strSQL = "CREATE TABLE " & strTblName & "(  "
                strSQL &= "     TERM_ID         TEXT(30) "
                strSQL &= "    ,VIEW_ID         TEXT(2) "
                strSQL &= "    ,IS_COPY         TEXT(1) "
                strSQL &= "    ,CONSTRAINT PK_" & strTblName & " PRIMARY KEY (TERM_ID)"
                strSQL &= " )"
                DB.ExecuteSQL(strSQL, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strSQL)
            Throw
        End Try
    End Sub

#End Region

#Region " 0.0.47 "
    ''' <summary>
    ''' 0.0.47 活動量削除、入院設定目標値問題対応
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_47()

        Dim strSQL As String = ""
        Try

            'データ型
            Dim strDataTypeTxt As String = "TEXT"

            'テーブル名
            Dim strTblName As String = ""
            'カラム名
            Dim strColName As String = ""
            Dim strColName2 As String = ""

            strTblName = "DATA_TARGET"
            ' DATA_TARGET is keyed by PATIENT_ID and TARGET_ID, so a patient has at most one
            ' TARGET_VAL, up to 255 text characters, per TARGET_ID.
            If isExistsTable(strTblName) = False Then

                strSQL = "CREATE TABLE " & strTblName & "(  "
                strSQL &= "     PATIENT_ID         TEXT(15) "
                strSQL &= "    ,TARGET_ID          TEXT(2) "
                strSQL &= "    ,TARGET_VAL         TEXT(255) "
                strSQL &= "    ,REGIST_DATETIME    TEXT(14) "
                strSQL &= "    ,CONSTRAINT PK_" & strTblName & " PRIMARY KEY (PATIENT_ID,TARGET_ID)"
                strSQL &= " )"
                DB.ExecuteSQL(strSQL, False)
            End If

            strTblName = "INF_CONFIG"
            strColName = "DAILYGRAPH_CALC_DIV"
            ' Only the column is checked here, not the INF_CONFIG table. The column is added
            ' through Common.DataConfigDao.AddTextColumn with a length of 1, not through a raw
            ' ALTER statement. The Using block disposes the DAO even if AddTextColumn throws.
            If isExistsColumn(strTblName, strColName, "") = False Then
                Using cnfDao As New Common.DataConfigDao(DB)
                    ' This path does not set strSQL. A failure here therefore reports the
                    ' DATA_TARGET CREATE statement if that table was just created, or otherwise
                    ' the empty string.
                    cnfDao.AddTextColumn(strColName, 1)
                End Using
            End If

        Catch ex As Exception
            ' Same log, show and rethrow sequence as the other steps, which stops the upgrade at
            ' 0.0.47.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ClassException, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            '内部でキャッチしたエラーを親にスローして、バージョンアップを中断する。
            ShowErrMsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, strSQL)
            Throw
        End Try
    End Sub

#End Region

End Class
