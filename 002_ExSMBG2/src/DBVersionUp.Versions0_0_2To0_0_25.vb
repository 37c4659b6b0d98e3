' Runs schema upgrade steps, one Private method per version, each adding or reshaping tables and
' columns in an older database. A step either builds ALTER TABLE or CREATE TABLE text and passes
' it to DB.ExecuteSQL, or hands the work to a table-specific DAO (AddTextColumn, CreateTable,
' column add and drop helpers) or to a Make... routine called by name. From VersionUp0_0_4 on,
' most changes sit behind isExistsTable or isExistsColumn checks, so a step can meet a table or
' column that already exists and leave it alone. Every method ends in the same Catch: write an
' error action log, pass the method name, message and current SQL text to ShowErrMsgBox, then
' rethrow so the caller sees the failure.
Imports ExSMBG2.Common
Imports LogLib

Partial Public Class DBVersionUp
    Implements IDisposable

#Region "バージョン別のバージョンアップ処理ルーティン"

    ''' <summary>
    ''' Adds SERCH_NYUGAI1 to INF_CONDITION and LAST_MEAS_DATE to INF_PATIENT with raw ALTER TABLE
    ''' text and no existence checks, so both columns must be absent when this step runs.
    ''' </summary>
    Private Sub VersionUp0_0_2()
        ' Declared outside Try so the Catch block can still read it; it holds whichever statement
        ' was built last, so a failure in the INF_PATIENT ALTER reports that text rather than the
        ' INF_CONDITION one.
        Dim sSql As String = ""
        Try
            '----------------------------
            '   血糖条件設定ファイル
            '----------------------------
            sSql = "ALTER TABLE INF_CONDITION ADD COLUMN"
            ' The leading spaces keep the column name apart from COLUMN after concatenation,
            ' giving ALTER TABLE INF_CONDITION ADD COLUMN  SERCH_NYUGAI1 TEXT(1).
            sSql &= "  SERCH_NYUGAI1 TEXT(1) "
            ' If this statement throws, control jumps straight to Catch and the INF_PATIENT change
            ' below is never attempted.
            DB.ExecuteSQL(sSql, False)

            '----------------------------
            '   患者テーブル項目追加
            '----------------------------
            sSql = "ALTER TABLE INF_PATIENT ADD COLUMN"
            ' TEXT(8) limits the stored value to 8 characters.
            sSql &= "  LAST_MEAS_DATE TEXT(8) "
            DB.ExecuteSQL(sSql, False)

        Catch ex As Exception
            ' The log entry is written first, before ShowErrMsgBox runs, and carries only
            ' ex.Message at Error severity.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' GetCurrentMethod().Name yields VersionUp0_0_2 here, so the report names the failing
            ' step without a hard-coded literal.
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            ' A bare Throw rethrows the same exception with its original stack trace, leaving the
            ' caller to decide what happens to any further steps.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Adds three columns through DataMasterDao instead of raw SQL and without existence checks, so
    ''' all three must be absent; if the second AddTextColumn throws, the first column stays added
    ''' because nothing here removes it.
    ''' </summary>
    Private Sub VersionUp0_0_3()
        Try
            '----------------------------
            '   ユーザーマスター
            '      RSV
            '----------------------------
            Using pUserMaster As DataMasterDao = New DataMasterDao(DB)
                pUserMaster.AddTextColumn("DAILY_GRAPH_UPDOWN_COLOR", 1)
                pUserMaster.AddTextColumn("DAILY_GRAPH_UP_DEFF", 3)
                pUserMaster.AddTextColumn("DAILY_GRAPH_DOWN_DEFF", 3)
            End Using

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' An empty string is passed as the SQL text because this step builds no SQL of its
            ' own; the DAO issues whatever statements it uses.
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.4対応分
    ''' </summary>
    Private Sub VersionUp0_0_4()
        Try
            '-----------------------------
            '   ユーザーマスター
            '-----------------------------
            Using pUserMaster As DataMasterDao = New DataMasterDao(DB)
                ' Unlike the two earlier steps, this one first asks whether INF_MASTER already has
                ' TZTYPE_DEFAULT, so a database that has the column is left untouched; the DAO is
                ' still created even when nothing is added.
                If isExistsColumn("INF_MASTER", "TZTYPE_DEFAULT", "") = False Then
                    pUserMaster.AddTextColumn("TZTYPE_DEFAULT", 1)
                End If
            End Using

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.5対応分
    ''' </summary>
    Private Sub VersionUp0_0_5()

        ' sSql stays empty while the DataMasterDao part runs, so a failure there reports no SQL
        ' text; only the INF_CONFIG ALTER below fills it.
        Dim sSql As String = String.Empty
        Try

            ' End Using disposes the DAO before the raw ALTER runs, so the two changes never
            ' overlap.
            Using pUserMaster As DataMasterDao = New DataMasterDao(DB)
                ''----------------------------
                ''   ユーザーマスター
                ''      日内変動グラフ開始時間デフォルト
                ''----------------------------
                pUserMaster.AddTextColumn("DAILYGRAPH_START_TIME_DEFAULT", 4)
            End Using

            '----------------------------
            '   環境設定
            '      日内変動グラフ開始時間
            '----------------------------
            sSql = "ALTER TABLE INF_CONFIG ADD COLUMN"
            sSql &= "  DAILYGRAPH_START_TIME TEXT(4) "
            ' No existence check guards this ALTER, so INF_CONFIG must lack DAILYGRAPH_START_TIME
            ' when the step runs; TEXT(4) limits it to 4 characters.
            DB.ExecuteSQL(sSql, False)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.6対応分
    ''' </summary>
    Private Sub VersionUp0_0_6()
        Try
            '-----------------------------
            '   ユーザーマスター
            '-----------------------------
            Using pUserMaster As DataMasterDao = New DataMasterDao(DB)
                'ディップスデータアドレス
                pUserMaster.AddTextColumn("DIPS_DATA_ADRR", 1)
            End Using

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.7対応分
    ''' </summary>
    Private Sub VersionUp0_0_7()
        ' Goes through DataEnvironmentDao rather than DataMasterDao, so the column lands in the
        ' table that DAO manages; VersionUp0_0_10 pairs the same DAO with INF_ENVIRONMENT checks.
        Try
            '-----------------------------
            '   環境設定
            '-----------------------------
            Using pEnvirnment As DataEnvironmentDao = New DataEnvironmentDao(DB)
                'ソフトキーボード優先表示
                pEnvirnment.AddTextColumn("AUTO_SOFTKEYBOAD", 1)
            End Using
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.8対応分
    ''' </summary>
    Private Sub VersionUp0_0_8()
        ' Both COMMENT_INPUT and MEMO_INPUT are added unguarded inside one DataMasterDao scope,
        ' then DATA_FREE_INPUT is created only when isExistsTable reports it missing.
        Try
            '-----------------------------
            '   ユーザーマスター
            '-----------------------------
            Using DbaEnv As DataMasterDao = New DataMasterDao(DB)
                'コメント入力方法
                DbaEnv.AddTextColumn("COMMENT_INPUT", 1)
                'メモ入力方法
                DbaEnv.AddTextColumn("MEMO_INPUT", 1)
            End Using

            '-----------------------------
            '   画面設定詳細
            '-----------------------------
            If Not isExistsTable("DATA_FREE_INPUT") Then
                Using pFreeInput As DataFreeInputDao = New DataFreeInputDao(DB)
                    ' The table layout is defined inside DataFreeInputDao.CreateTable, not in this
                    ' step.
                    pFreeInput.CreateTable()
                End Using
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.9対応分
    ''' </summary>
    Private Sub VersionUp0_0_9()
        Try
            ' Two separate scopes reuse the name DbaEnv; the DataMasterDao is disposed at End
            ' Using before the DataInfConditionDao is created, so the two never coexist.
            Using DbaEnv As DataMasterDao = New DataMasterDao(DB)
                DbaEnv.AddTextColumn("TIMEBLOCK_STRIPE_FILL", 1)
                DbaEnv.AddTextColumn("GRAPH_TARGET_RENGE_FILL", 1)
            End Using

            Using DbaEnv As DataInfConditionDao = New DataInfConditionDao(DB)
                'トレンドグラフ戦略チェッククラスTOP10表示用チェックフラグ
                DbaEnv.AddTextColumn("CHK_TOP10", 1)
            End Using

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.10対応分
    ''' </summary>
    Private Sub VersionUp0_0_10()

        ' sSql only receives text in the INF_COMM_SETTING branch, so a failure in any later DAO or
        ' Make... call reports that CREATE statement when the table was just built, or an empty
        ' string when it already existed.
        Dim sSql As String = String.Empty

        Try
            '-----------------------------
            '   通信設定
            '-----------------------------
            If Not isExistsTable("INF_COMM_SETTING") Then
                'ない場合、作成する
                sSql = ""
                sSql = "CREATE TABLE INF_COMM_SETTING( "
                ' TERM_ID is 15 characters wide; the five device-connection flag columns that
                ' follow are one character each.
                sSql &= "  TERM_ID TEXT(15) "
                sSql &= " ,SMBG_SERIAL TEXT(1) "
                sSql &= " ,SMBG_HID    TEXT(1) "
                sSql &= " ,SMBG_BLE    TEXT(1) "
                sSql &= " ,POCT_HID    TEXT(1) "
                sSql &= " ,POCT_RFID   TEXT(1) "
                ' The primary key on TERM_ID allows one settings row per TERM_ID value; a second
                ' row with the same TERM_ID is rejected by the database.
                sSql &= " ,CONSTRAINT PK_INF_COMM_SETTING PRIMARY KEY (TERM_ID)"
                sSql &= " )"
                ' Runs only inside the isExistsTable branch, so a database that already has
                ' INF_COMM_SETTING keeps its existing definition even if it differs from this one.
                DB.ExecuteSQL(sSql, False)
            End If

            '-----------------------------
            '   環境設定
            '-----------------------------
            If Not isExistsColumn("INF_ENVIRONMENT", "AUTO_SAVE2", "") Then
                'ない場合は追加
                Using pEnvironment As DataEnvironmentDao = New DataEnvironmentDao(DB)
                    'データ自動保存（SMBG　シリアル）
                    pEnvironment.AddTextColumn("AUTO_SAVE2", 1)
                End Using
            End If
            ' Each column gets its own isExistsColumn check and its own DAO scope, so a database
            ' that already has AUTO_SAVE2 but not ALL_DOWNLOAD2 still receives the missing one.
            If Not isExistsColumn("INF_ENVIRONMENT", "ALL_DOWNLOAD2", "") Then
                'ない場合は追加
                Using pEnvironment As DataEnvironmentDao = New DataEnvironmentDao(DB)
                    'ALLダウンロード（シリアル）
                    pEnvironment.AddTextColumn("ALL_DOWNLOAD2", 1)
                End Using
            End If

            '-----------------------------
            '   ユーザーマスター
            '-----------------------------
            If Not isExistsColumn("INF_MASTER", "BARCORD_ID", "") Then
                ' ない場合は追加
                Using pMaster As DataMasterDao = New DataMasterDao(DB)
                    'バーコードID
                    pMaster.AddTextColumn("BARCORD_ID", 1)
                End Using
            End If
            If Not isExistsColumn("INF_MASTER", "NOREAD_ID_TEXT", "") Then
                ' ない場合は追加
                Using pMaster As DataMasterDao = New DataMasterDao(DB)
                    '未読込ID文字列
                    pMaster.AddTextColumn("NOREAD_ID_TEXT", 1)
                End Using
            End If

            '-----------------------------
            '   ユーザーステータス変更火炎
            '-----------------------------
            If Not isExistsColumn("DATA_HINKAI", "SENSOR_LOTNO", "") Then
                ' SENSOR_LOTNO alone serves as the marker for AddColumnHinkaiForPOCT; if
                ' DATA_HINKAI already has that column, the whole routine is skipped regardless of
                ' what else it would add.
                AddColumnHinkaiForPOCT()
            End If

            '-----------------------------
            '   QC機能テーブル
            '-----------------------------
            If Not isExistsTable("DATA_QC") Then
                ' MakeQCData and MakePoctDevice run only when their tables are missing; neither
                ' assigns sSql, which is local to this method, so their failures report the value
                ' described above.
                MakeQCData()
            End If

            '-----------------------------
            '   POCT機器テーブル
            '-----------------------------
            If Not isExistsTable("INF_POCT_DEVICE") Then
                ' INF_POCT_DEVICE created here is the table VersionUp0_0_12 drops and adds columns
                ' on when it exists.
                MakePoctDevice()
            End If

            '-----------------------------
            '   オーダー情報機能
            '-----------------------------
            If Not isExistsTable("DATA_ORDER") Then
                Using pOrder As DataOrderDao = New DataOrderDao(DB)
                    ' Order data gets its table only through DataOrderDao.CreateTable, and only
                    ' when DATA_ORDER is absent.
                    pOrder.CreateTable()
                End Using
            End If

            '-----------------------------
            '   ユーザーマスター
            '      CSV出力
            '-----------------------------
            If Not isExistsColumn("INF_MASTER", "CSV_OUTPUT_FLG", "") Then
                ' ない場合は追加
                Using pMaster As DataMasterDao = New DataMasterDao(DB)
                    'CSV出力設定
                    pMaster.AddTextColumn("CSV_OUTPUT_FLG", 1)
                End Using
            End If
            ' CSV_OUTPUT_FLG2 is checked independently of CSV_OUTPUT_FLG, so a database holding
            ' only the first still gets the second.
            If Not isExistsColumn("INF_MASTER", "CSV_OUTPUT_FLG2", "") Then
                ' ない場合は追加
                Using pMaster As DataMasterDao = New DataMasterDao(DB)
                    'CSV出力設定（シリアル）
                    pMaster.AddTextColumn("CSV_OUTPUT_FLG2", 1)
                End Using
            End If
            ' HL7_OUTPUT_FLG follows the same guard-then-add pattern with width 1.
            If Not isExistsColumn("INF_MASTER", "HL7_OUTPUT_FLG", "") Then
                ' ない場合は追加
                Using pMaster As DataMasterDao = New DataMasterDao(DB)
                    pMaster.AddTextColumn("HL7_OUTPUT_FLG", 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.11対応分
    ''' </summary>
    Private Sub VersionUp0_0_11()

        ' sSql is never assigned after its declaration in this step, so the Catch always reports
        ' it empty.
        Dim sSql As String = String.Empty

        Try
            '-----------------------------
            '   .環境設定
            '-----------------------------
            If Not isExistsColumn("INF_ENVIRONMENT", "TREND_GRAPH_HIKAKU_STYLE", "") Then
                Using pEnv As DataEnvironmentDao = New DataEnvironmentDao(DB)
                    pEnv.AddTextColumn("TREND_GRAPH_HIKAKU_STYLE", 1)
                End Using
            End If

            '-----------------------------
            '   血糖トレンドグラフJK、TZテーブル
            '-----------------------------
            If Not isExistsTable("INF_GRAPH_JK_TZ") Then
                ' The name pEnv is reused from the environment scope above, which is already
                ' disposed; the INF_GRAPH_JK_TZ layout lives in DataInfGraphJkTzDao.CreateTable.
                Using pEnv As DataInfGraphJkTzDao = New DataInfGraphJkTzDao(DB)
                    pEnv.CreateTable()
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.12対応分
    ''' </summary>
    Private Sub VersionUp0_0_12()
        Dim sSql As String = ""
        Try
            '-----------------------------
            '計測者機能
            '-----------------------------
            If Not isExistsTable("INF_MEAS_USER") Then
                ' MakeInfMeasUser runs only when INF_MEAS_USER is missing, and before any sSql
                ' assignment, so its failure reports empty SQL text.
                MakeInfMeasUser()
            End If

            '-----------------------------
            ' POCT機器機能
            '-----------------------------
            If isExistsTable("INF_POCT_DEVICE") Then
                If isExistsColumn("INF_POCT_DEVICE", "DEVICE_RYAKU", "") Then
                    ' Each drop runs only when its column is present, so a repeat run never tries
                    ' to drop a column that is already gone.
                    sSql = "ALTER TABLE INF_POCT_DEVICE DROP COLUMN DEVICE_RYAKU"
                    DB.ExecuteSQL(sSql, False)
                End If
                If isExistsColumn("INF_POCT_DEVICE", "CHARGE_STATE", "") Then
                    sSql = "ALTER TABLE INF_POCT_DEVICE DROP COLUMN CHARGE_STATE"
                    DB.ExecuteSQL(sSql, False)
                End If
                If Not isExistsColumn("INF_POCT_DEVICE", "DOCK_FLG", "") Then
                    ' DOCK_FLG is one character and DOCK_TERMID thirty; each add is guarded so a
                    ' repeat run skips it.
                    sSql = "ALTER TABLE INF_POCT_DEVICE ADD COLUMN DOCK_FLG TEXT(1)"
                    DB.ExecuteSQL(sSql, False)
                End If
                If Not isExistsColumn("INF_POCT_DEVICE", "DOCK_TERMID", "") Then
                    sSql = "ALTER TABLE INF_POCT_DEVICE ADD COLUMN DOCK_TERMID TEXT(30)"
                    DB.ExecuteSQL(sSql, False)
                End If
            End If

            '-----------------------------
            'POCT利用者マスター ワーク
            '-----------------------------
            If Not isExistsTable("WORK_POCT_UNAME_SYNC") Then
                ' sSql keeps the last ALTER text assigned above, since none of the Make... calls
                ' can change this local; a failure in MakeWorkPoctUnameSync after the DOCK_TERMID
                ' add therefore reports that ALTER.
                MakeWorkPoctUnameSync()
            End If

            '-----------------------------
            'POCT計測項目マスター ワーク
            '-----------------------------
            If Not isExistsTable("WORK_POCT_PNAME_SYNC") Then
                MakeWorkPoctPnameSync()
            End If

            '------------------------------
            'POCT情報-設定テーブル
            '------------------------------
            If Not isExistsTable("INF_POCT_SETUP") Then
                ' Each table in this run is created only when isExistsTable reports it missing,
                ' and each creation is independent: no value passes between these calls.
                MakeInfPoctSetup()
            End If

            '-----------------------------
            'POCT利用者マスター
            '-----------------------------
            If Not isExistsTable("METER_POCT_UNAME") Then
                MakePoctUname()
            End If

            '-----------------------------
            'POCT計測項目マスター
            '-----------------------------
            If Not isExistsTable("METER_POCT_PNAME") Then
                MakePoctPname()
            End If

            '-----------------------------
            ' RFID管理表
            '-----------------------------
            If Not isExistsTable("POCT_ID_RENEWAL_INF") Then
                ' MakePoctIdRenewalInf creates POCT_ID_RENEWAL_INF, whose two date columns
                ' VersionUp0_0_16 later drops and re-adds.
                MakePoctIdRenewalInf()
            End If

            '-----------------------------
            ' 患者マスター
            ' 　最終アクセス日時を追加(BLEの場合データをセンター側に取得に行った日時を入れる)
            '-----------------------------
            sSql = "ALTER TABLE INF_PATIENT ADD COLUMN LAST_ACCESS_DATETIME TEXT(14)"
            ' This ALTER has no isExistsColumn check, unlike the others in this step, so
            ' INF_PATIENT must not yet have LAST_ACCESS_DATETIME; TEXT(14) holds up to 14
            ' characters.
            DB.ExecuteSQL(sSql, False)


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.13対応分()
    ''' </summary>
    Private Sub VersionUp0_0_13()
        ' sSql is never set here, so a MakeInfReportFIleName failure is reported with no SQL text.
        Dim sSql As String = ""
        Try
            '-----------------------------
            '   レポートファイル名 ()
            '-----------------------------
            If Not isExistsTable("INF_REPORT_FILE_NAME") Then
                MakeInfReportFIleName()
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.14対応分()
    ''' </summary>
    Private Sub VersionUp0_0_14()

        Dim sSql As String = String.Empty

        Try
            'プロトコルマスタ
            If Not isExistsTable("MST_PROTOCOL") Then
                ' The protocol master is created before PROTOCOL_ID is added to INF_PATIENT, so by
                ' the end of this step both the table and the 15-character patient column exist.
                MakeMstProtokol()
            End If

            '患者マスタ項目追加
            'プロトコールID
            If Not isExistsColumn("INF_PATIENT", "PROTOCOL_ID", "") Then
                sSql = ""
                sSql = "ALTER TABLE INF_PATIENT ADD COLUMN"
                sSql &= "  PROTOCOL_ID TEXT(15) "
                DB.ExecuteSQL(sSql, False)
            End If

            'ユーザマスタ
            '分析用出力有無列を追加
            If Not isExistsColumn("INF_MASTER", "ANALYSIS_USE", "") Then
                ' Using pUserMaster As New DataMasterDao(DB) is the shorter form of the Dim ... =
                ' New declaration used in earlier steps; behaviour is the same.
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("ANALYSIS_USE", 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.15対応分()
    ''' </summary>
    Private Sub VersionUp0_0_15()

        ' sSql is never assigned in this step; the only change is one guarded DataMasterDao column
        ' add.
        Dim sSql As String = String.Empty

        Try
            'ユーザマスタ
            '外部システム連携方法(オムロン)列を追加
            If Not isExistsColumn("INF_MASTER", "OMRON_SC_SYSTEM", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("OMRON_SC_SYSTEM", 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.16対応分()
    ''' </summary>
    Private Sub VersionUp0_0_16()
        Dim sSql As String = ""
        Try
            'CSV項目設定
            If Not isExistsTable("INF_CSV") Then
                MakeInfCsv()
            End If

            'ID_RENEWAL管理表　列変更
            If isExistsTable("POCT_ID_RENEWAL_INF") Then
                ' Only the table is checked, not the columns, so USER_UP_DATE and PATIENT_UP_DATE
                ' must both exist for the drops to succeed; re-adding redefines them as TEXT(14),
                ' and values held before the drop are not carried over.
                sSql = "ALTER TABLE POCT_ID_RENEWAL_INF DROP COLUMN USER_UP_DATE"
                DB.ExecuteSQL(sSql, False)
                sSql = "ALTER TABLE POCT_ID_RENEWAL_INF DROP COLUMN PATIENT_UP_DATE"
                DB.ExecuteSQL(sSql, False)

                ' The adds run only after both drops, so if the PATIENT_UP_DATE drop fails,
                ' USER_UP_DATE is already gone and is not re-added by this call.
                sSql = "ALTER TABLE POCT_ID_RENEWAL_INF ADD COLUMN USER_UP_DATE TEXT(14)"
                DB.ExecuteSQL(sSql, False)
                sSql = "ALTER TABLE POCT_ID_RENEWAL_INF ADD COLUMN PATIENT_UP_DATE TEXT(14)"
                DB.ExecuteSQL(sSql, False)
            End If

            'POCT機器マスタリストアップデート
            If Not isExistsTable("POCT_LIST_UPDATE") Then
                ' POCT_LIST_UPDATE is built by MakePoctListUpdate only when absent; sSql at that
                ' point still holds the last POCT_ID_RENEWAL_INF statement, or stays empty if that
                ' table was missing.
                MakePoctListUpdate()
            End If

            'ユーザマスタ
            '血糖推移グラフのグラフ範囲：グラフ範囲スタイル列を追加
            If Not isExistsColumn("INF_MASTER", "GRAPH_RANGE_STYLE", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("GRAPH_RANGE_STYLE", 1)
                End Using
            End If

            'ユーザマスタ
            '血糖推移グラフのグラフ範囲：トレンドグラフ上限値列を追加
            If Not isExistsColumn("INF_MASTER", "GRAPH_RANGE_UPPER", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    ' GRAPH_RANGE_UPPER gets width 4, wider than the one-character
                    ' GRAPH_RANGE_STYLE flag added just above.
                    pUserMaster.AddTextColumn("GRAPH_RANGE_UPPER", 4)
                End Using
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.17対応分()
    ''' </summary>
    Private Sub VersionUp0_0_17()
        Dim sSql As String = ""
        Try
            'ユーザマスタ
            '集計・比率判定を丸め処理を行うか
            If Not isExistsColumn("INF_MASTER", "SYUKEI_VALUE_ROUND", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    ' SYUKEI_VALUE_ROUND and RATIO_RATE_ROUND are each checked and added on their
                    ' own, both one character wide.
                    pUserMaster.AddTextColumn("SYUKEI_VALUE_ROUND", 1)
                End Using
            End If

            'ユーザマスタ
            '集計・比率判定の丸めレートで1％未満をどう表記するか
            If Not isExistsColumn("INF_MASTER", "RATIO_RATE_ROUND", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("RATIO_RATE_ROUND", 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.18対応分()
    ''' </summary>
    Private Sub VersionUp0_0_18()
        Dim sSql As String = ""
        Try
            ' Raw SQL is used here instead of a DAO, and isExistsColumn receives the mixed-case
            ' names exactly as the ALTER text spells them.
            If Not isExistsColumn("INF_POCT_SETUP", "IDSensorRetainEnable", "") Then
                sSql = "ALTER TABLE INF_POCT_SETUP ADD COLUMN  "
                sSql &= "IDSensorRetainEnable  TEXT(1)"
                DB.ExecuteSQL(sSql, False)
            End If
            If Not isExistsColumn("INF_POCT_SETUP", "IDSensorRetainTime", "") Then
                sSql = "ALTER TABLE INF_POCT_SETUP ADD COLUMN  "
                sSql &= "IDSensorRetainTime  TEXT(2)"
                ' IDSensorRetainTime is two characters wide, while IDSensorRetainEnable above is
                ' one; neither step checks that INF_POCT_SETUP itself exists.
                DB.ExecuteSQL(sSql, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.19対応分()
    ''' </summary>
    Private Sub VersionUp0_0_19()
        Dim sSql As String = ""
        Try
            'ユーザマスタ
            '月間平均グラフ
            If Not isExistsColumn("INF_MASTER", "MONTHLY_AVERAGE_GRAPH", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("MONTHLY_AVERAGE_GRAPH", 1)
                End Using
            End If

            'ユーザマスタ
            '血糖トレンドグラフ比較　各値表示
            If Not isExistsColumn("INF_MASTER", "TRENDGRAPH_HIKAKU_SIMULATION", "") Then
                ' Each of the three INF_MASTER columns is checked and added in its own DAO scope,
                ' so any subset already present is skipped.
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("TRENDGRAPH_HIKAKU_SIMULATION", 1)
                End Using
            End If

            'ユーザマスタ
            '血糖トレンドグラフ比較　各値表示
            If Not isExistsColumn("INF_MASTER", "CV_HIKAKU_DISP", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("CV_HIKAKU_DISP", 1)
                End Using
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.20対応分()
    ''' </summary>
    Private Sub VersionUp0_0_20()
        Dim sSql As String = ""
        Try
            '画面設定詳細
            'TT24時間表記使用
            If Not isExistsColumn("INF_DISPLAY_DETAIL", "TT_24HOUR_FORMAT", "") Then
                Using pDisplayDetail As New DataInfDisplayDetailDao(DB)
                    ' DataInfDisplayDetailDao performs the add for INF_DISPLAY_DETAIL, the table
                    ' named in the guard.
                    pDisplayDetail.AddTextColumn("TT_24HOUR_FORMAT", 1)
                End Using
            End If

            'ユーザーマスタ'            '
            'ロボット・自動測定器からログブックコメント一緒に出力
            If Not isExistsColumn("INF_MASTER", "LOGBOOK_COMMENT_OUTPUT", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    pUserMaster.AddTextColumn("LOGBOOK_COMMENT_OUTPUT", 1)
                End Using
            End If

            'ユーザーマスタ'            '
            'ロボット・自動測定器からログブックコメント一緒に出力
            If Not isExistsColumn("INF_MASTER", "LOGBOOK_LAYOUT_BOTHPRINT", "") Then
                Using pUserMaster As New DataMasterDao(DB)
                    ' LOGBOOK_LAYOUT_BOTHPRINT is guarded separately from LOGBOOK_COMMENT_OUTPUT,
                    ' so one can be added when the other already exists.
                    pUserMaster.AddTextColumn("LOGBOOK_LAYOUT_BOTHPRINT", 1)
                End Using
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.21対応分()
    ''' </summary>
    Private Sub VersionUp0_0_21()
        Dim sSql As String = String.Empty
        Try
            '--Drop
            'インフ患者マスタ
            ' Drop項目
            ' 　備考
            ' 　病棟番号
            '     病号番号
            '----------------------
            Using DbaPatient As DataPatientDao = New DataPatientDao(DB)
                'Drop項目
                If (isExistsColumn("INF_PATIENT", "BYOTO_CODE", "")) Then
                    ' Both drops run before the adds inside one DataPatientDao scope; the adds
                    ' below carry no existence check, so these drops are what remove any existing
                    ' BYOTO_CODE and ROOM_NO before they are created again.
                    DbaPatient.DropColumnByotoCode()
                End If
                If (isExistsColumn("INF_PATIENT", "ROOM_NO", "")) Then
                    DbaPatient.DropColumnRoomNo()
                End If
                '--ADD
                ' 　病棟番号
                '     病号番号
                DbaPatient.AddColumnByotoCode()
                ' If AddColumnByotoCode throws, this call is skipped and ROOM_NO stays dropped
                ' when it existed before.
                DbaPatient.AddColumnRoomNo()
            End Using

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.22対応分()
    ''' </summary>
    Private Sub VersionUp0_0_22()
        Dim sSql As String = String.Empty
        Try
            '画面設定詳細
            'AD総合
            If Not isExistsColumn("INF_DISPLAY_DETAIL", "AD_ALL_ITEM_PRINT", "") Then
                Using pDisplayDetail As New DataInfDisplayDetailDao(DB)
                    ' AD_ALL_ITEM_PRINT is a one-character column added only when
                    ' INF_DISPLAY_DETAIL lacks it.
                    pDisplayDetail.AddTextColumn("AD_ALL_ITEM_PRINT", 1)
                End Using
            End If


        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.23対応分()
    ''' </summary>
    Private Sub VersionUp0_0_23()
        Dim sSql As String = String.Empty
        Try
            '画面表示モードマスタカラム追加(POSITION_SAVE_FLG)
            If Not isExistsColumn("INF_DISPLAY_MODE", "POSITION_SAVE_FLG", "") Then
                ' Two DAO instances are opened, one per column, each only when its column is
                ' missing from INF_DISPLAY_MODE.
                Using DbaMode As New DataInfDisplayModeDao(DB)
                    DbaMode.AddTextColumn("POSITION_SAVE_FLG", 1)
                End Using
            End If

            '画面表示モードマスタカラム追加(SIZE_VARIABLE_FLG)
            If Not isExistsColumn("INF_DISPLAY_MODE", "SIZE_VARIABLE_FLG", "") Then
                Using DbaMode As New DataInfDisplayModeDao(DB)
                    DbaMode.AddTextColumn("SIZE_VARIABLE_FLG", 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.24対応分()
    ''' </summary>
    Private Sub VersionUp0_0_24()
        Dim sSql As String = String.Empty
        Try
            If Not isExistsColumn("DATA_HINKAI", "REGIST_DATE", "") Then
                Using DbaHinkai As New DataHinkaiDao(DB)
                    ' REGIST_DATE is 14 characters wide, the same width this code gives
                    ' LAST_ACCESS_DATETIME and the POCT_ID_RENEWAL_INF date columns.
                    DbaHinkai.AddTextColumn("REGIST_DATE", 14)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 1.0.0.25対応分()
    ''' </summary>
    Private Sub VersionUp0_0_25()
        Dim sSql As String = String.Empty
        Try
            'テーブル作成(データ自動出力設定テーブル)
            If Not isExistsTable("DATA_AUTO_PRINT") Then
                ' MakeDataAutoPrint builds DATA_AUTO_PRINT only when isExistsTable finds no such
                ' table; sSql stays empty throughout this step.
                MakeDataAutoPrint()
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ShowErrMsgBox, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ShowErrMsgBox(Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, sSql)
            Throw
        End Try
    End Sub

#End Region


End Class
