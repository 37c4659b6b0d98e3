' Upgrades the database schema step by step for versions 0.0.48 through 0.0.63, each step a
' private Sub of the partial DBVersionUp class that adds TEXT columns, resizes one column or
' creates a table. Nearly every step first asks isExistsColumn or isExistsTable and changes the
' schema only when the target is missing, so a step run against an already upgraded database
' issues no DDL for that target. Columns are added in one of two ways: through a table-specific
' DAO's AddTextColumn, or by building an ALTER TABLE ... ADD COLUMN statement and passing it to
' DB.ExecuteSQL. Step 0.0.50 shares the IsSetInitData_DBVersionUp0_0_50Flg field with
' SetInitData_DBVersionUp0_0_50Flg, which must set it before KARTE_OPTION is added, and then seeds
' INF_KARTE_OPTION through SetInitData_DBVersionUp0_0_50. Every VersionUp step logs, shows a
' dialog and rethrows on failure, while the Make* table builders at the end have no handler at
' all.
Imports LogLib
Partial Public Class DBVersionUp
    Implements IDisposable

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_48()

        ' sql only receives text in steps that build DDL by hand; here the DAO adds the columns,
        ' so on failure the dialog is shown without a statement.
        Dim sql As String = ""

        Try
            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            ' INF_CONFIG
            targetTblNm = "INF_CONFIG"

            ' DISP_LB_CURB_STEPS
            targetColumnNm = "DISP_LB_CURB_STEPS"
            ' Each of the four DISP_LB_ columns is guarded on its own, so if the step fails part
            ' way and is run again, it resumes at the first column still missing from INF_CONFIG.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                ' No table name is passed to AddTextColumn, so the DAO type opened here must match
                ' the table checked by isExistsColumn; pairing them wrongly would check one table
                ' and alter another. Using disposes the DAO even when AddTextColumn throws.
                Using dao As New Common.DataConfigDao(Me.DB)
                    ' The second argument is the same number the hand-built statements put inside
                    ' TEXT(n), here 1.
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' DISP_LB_INSULIN
            targetColumnNm = "DISP_LB_INSULIN"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataConfigDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' DISP_LB_STEP
            targetColumnNm = "DISP_LB_STEP"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataConfigDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' DISP_LB_CALORIE
            targetColumnNm = "DISP_LB_CALORIE"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataConfigDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

        Catch ex As Exception
            ' Shared failure path: the message goes to the action log under the error event ID,
            ' then the dialog shows the current method's name, the message and the last SQL text.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            ' A bare Throw rethrows the same exception with its stack trace; without it the caller
            ' would not learn that this step failed.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_49()

        Dim sql As String = ""

        Try
            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            ' INF_ENVIRONMENT
            targetTblNm = "INF_ENVIRONMENT"

            ' PRINT_GRAY_SCALE
            targetColumnNm = "PRINT_GRAY_SCALE"
            ' PRINT_GRAY_SCALE is added to INF_ENVIRONMENT through DataEnvironmentDao with length
            ' 1; step 0.0.60 uses the same DAO for SHORT_CUT_INF.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataEnvironmentDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_50()

        Dim sql As String = ""

        Try
            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            ' INF_KARTE_OPTION
            targetTblNm = "INF_KARTE_OPTION"

            ' KARTE_OPTION
            targetColumnNm = "KARTE_OPTION"
            ' Seven columns go onto INF_KARTE_OPTION, each checked separately: four one-character
            ' flag columns, then three path columns of length 255.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' CSV_OUTPUT_FLG
            targetColumnNm = "CSV_OUTPUT_FLG"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' CSV_OUTPUT_FLG2
            targetColumnNm = "CSV_OUTPUT_FLG2"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' HL7_OUTPUT_FLG
            targetColumnNm = "HL7_OUTPUT_FLG"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' CSV_SAVE_PATH 
            targetColumnNm = "CSV_SAVE_PATH"
            ' Path columns get 255 instead of 1, so stored paths are limited to 255 characters.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 255)
                End Using
            End If

            ' CSV_SAVE_PATH2 
            targetColumnNm = "CSV_SAVE_PATH2"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 255)
                End Using
            End If

            ' HL7_SAVE_PATH 
            targetColumnNm = "HL7_SAVE_PATH"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 255)
                End Using
            End If

            ' Seeding runs only after all seven columns exist, because
            ' SetInitData_DBVersionUp0_0_50 writes KarteOption, the CSV and HL7 flags and the save
            ' paths into them. The flag is True only when SetInitData_DBVersionUp0_0_50Flg found
            ' KARTE_OPTION missing before this step ran; otherwise it keeps whatever value it
            ' already had and existing rows are not reseeded here.
            If IsSetInitData_DBVersionUp0_0_50Flg Then
                '初期データセット(INF_KARTE_OPTION)
                SetInitData_DBVersionUp0_0_50()
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' 初期データセットフラグ判定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitData_DBVersionUp0_0_50Flg()

        Dim sql As String = String.Empty

        Try
            Dim targetTblNm As String
            Dim targetColumnNm As String

            targetTblNm = ""
            targetColumnNm = ""

            ' KARTE_OPTION is the first column VersionUp0_0_50 adds, so its absence marks a
            ' database that has not yet been through that step.
            targetTblNm = "INF_KARTE_OPTION"
            targetColumnNm = "KARTE_OPTION"

            ' This check must run before VersionUp0_0_50: once that step adds KARTE_OPTION, the
            ' test is False, the flag is never set and seeding is skipped. The method only ever
            ' sets the flag to True and never clears it.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                '初期データセットフラグON
                IsSetInitData_DBVersionUp0_0_50Flg = True
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_51()

        Dim sql As String = ""

        Try
            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            ' INF_AUTO_PRINT
            targetTblNm = "INF_AUTO_PRINT"

            ' PDF_DATE_FOLDER
            targetColumnNm = "PDF_DATE_FOLDER"
            ' PDF_DATE_FOLDER, XPS_DATE_FOLDER and JPEG_DATE_FOLDER are added to INF_AUTO_PRINT as
            ' one-character columns through DataAutoPrintDao, each guarded independently.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataAutoPrintDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' XPS_DATE_FOLDER
            targetColumnNm = "XPS_DATE_FOLDER"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataAutoPrintDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

            ' JPEG_DATE_FOLDER
            targetColumnNm = "JPEG_DATE_FOLDER"
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataAutoPrintDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_52()

        Dim sql As String = ""
        Try

            ' DATA_TARGET
            ' 項目データタイプ変更
            ' TARGET_VAL
            ' TEXT(255) -> TEXT(512)

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "DATA_TARGET"
            targetColumnNm = "TARGET_VAL"
            ' targetDefalt is a String, so the integer 255 is stored as the text "255" and
            ' concatenated into the length of the type below.
            targetDefalt = 255

            ' 存在チェック
            ' テーブルがないならスキップ
            ' テーブルはあっても項目がなければスキップ
            If Not Me.isExistsTable(targetTblNm) OrElse Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                ' OrElse short-circuits, so isExistsColumn is asked only when DATA_TARGET exists;
                ' if the table or the column is missing, the step ends here without running any
                ' DDL.
                Exit Sub
            End If

            ' Traced: ALTER TABLE DATA_TARGET ALTER COLUMN TARGET_VAL TEXT(255). Unlike the ADD
            ' COLUMN steps, this runs whenever the column exists, so repeating the step reissues
            ' the same ALTER.
            sql = "ALTER TABLE " & targetTblNm & " ALTER COLUMN " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"
            DB.ExecuteSQL(sql, False)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_53()

        Dim sql As String = ""
        Try

            ' INF_DISPLAY_MODE 
            ' MINIMIZE_START_FLG 追加
            ' FOREGROUND_FLG 追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "INF_DISPLAY_MODE"
            targetColumnNm = "MINIMIZE_START_FLG"
            ' The integer 1 becomes the string "1", which is the length written inside TEXT(n).
            targetDefalt = 1

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then

                ' The statement is rebuilt from scratch rather than appended to. Traced for this
                ' column: ALTER TABLE INF_DISPLAY_MODE ADD COLUMN   MINIMIZE_START_FLG TEXT(1),
                ' where the extra spaces are ignored by SQL.
                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"

                ' sql keeps this statement after success, so if the FOREGROUND_FLG check below
                ' throws, the dialog still shows this first statement.
                DB.ExecuteSQL(sql, False)

            End If

            ' targetTblNm is not reassigned, so FOREGROUND_FLG also goes onto INF_DISPLAY_MODE
            ' with TEXT(1).
            targetColumnNm = "FOREGROUND_FLG"
            targetDefalt = 1

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then

                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"

                DB.ExecuteSQL(sql, False)

            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_54()

        Dim sql As String = ""

        Try
            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            ' INF_MASTER
            targetTblNm = "INF_MASTER"

            ' USE_CAPTURE
            targetColumnNm = "USE_CAPTURE"
            targetDefalt = 1
            ' USE_CAPTURE goes onto INF_MASTER through DataMasterDao, the same DAO
            ' SetInitData_DBVersionUp0_0_50 uses to read INF_MASTER.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataMasterDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_55()

        Dim sql As String = ""
        Try

            ' INF_KARTE_OPTION
            '　HIDDEN_KNJ_DB_INFO　追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "INF_KARTE_OPTION"
            targetColumnNm = "HIDDEN_KNJ_DB_INFO"
            targetDefalt = 1

            ' HIDDEN_KNJ_DB_INFO joins the INF_KARTE_OPTION columns added in step 0.0.50, again as
            ' a one-character column through DataInfKarteOptionDao.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, 1)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_56()

        Dim sql As String = ""
        Try

            ' INF_CSV
            '　CSV_PID_FOLDER　追加
            '　CSV_DATE_FOLDER　追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "INF_CSV"
            targetColumnNm = "CSV_PID_FOLDER"
            targetDefalt = 1

            ' DDL is built by hand here instead of through a DAO. Traced: ALTER TABLE INF_CSV ADD
            ' COLUMN   CSV_PID_FOLDER TEXT(1), then the same form for CSV_DATE_FOLDER below.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"
                DB.ExecuteSQL(sql, False)
            End If

            ' The table stays INF_CSV; only the column name changes, and the length is set to 1
            ' again.
            targetColumnNm = "CSV_DATE_FOLDER"
            targetDefalt = 1

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"
                DB.ExecuteSQL(sql, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_57()

        Dim sql As String = ""
        Try

            ' C48_INFO
            '　C48項目を数値項へ変更

            Dim targtTblNm As String
            targtTblNm = ""

            targtTblNm = "T_C48_INFO"

            ' There is no existence check in this step; the whole change to T_C48_INFO is left to
            ' ChangeTc48ColumnFloat. sql stays empty, so if that call throws, the dialog shows
            ' only this method's name and the message.
            Me.ChangeTc48ColumnFloat(targtTblNm)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_58()

        Dim sql As String = ""
        Try

            ' INF_KARTE_OPTION
            '　KRT_QUERY_OPTION　追加
            '　QUERY_OUTPUT_PATH　追加
            '　QUERY_WAIT_SEC　追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "INF_KARTE_OPTION"
            targetColumnNm = "KRT_QUERY_OPTION"
            ' From here on the length is passed through targetDefalt rather than as a literal: 1
            ' for KRT_QUERY_OPTION, 255 for QUERY_OUTPUT_PATH and 2 for QUERY_WAIT_SEC, each held
            ' as text in the String variable.
            targetDefalt = 1

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, targetDefalt)
                End Using
            End If

            targetColumnNm = "QUERY_OUTPUT_PATH"
            targetDefalt = 255

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, targetDefalt)
                End Using
            End If

            ' QUERY_WAIT_SEC is a text column of length 2, so any value stored in it holds at most
            ' two characters.
            targetColumnNm = "QUERY_WAIT_SEC"
            targetDefalt = 2

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataInfKarteOptionDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, targetDefalt)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_59()

        Dim sql As String = ""
        Try

            ' DATA_HINKAI
            '　GLUCOSE_COMMENT　追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "DATA_HINKAI"
            targetColumnNm = "GLUCOSE_COMMENT"
            targetDefalt = 255

            ' GLUCOSE_COMMENT is added to DATA_HINKAI with length 255 through DataHinkaiDao, only
            ' when the column is absent.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataHinkaiDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, targetDefalt)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_60()

        Dim sql As String = ""
        Try

            ' INF_ENVIRONMENT
            '　SHORT_CUT_INF　追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "INF_ENVIRONMENT"
            targetColumnNm = "SHORT_CUT_INF"
            targetDefalt = 50

            ' SHORT_CUT_INF goes onto INF_ENVIRONMENT with the length 50 taken from targetDefalt.
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                Using dao As New Common.DataEnvironmentDao(Me.DB)
                    dao.AddTextColumn(targetColumnNm, targetDefalt)
                End Using
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_61()

        Dim sql As String = ""
        Try

            ' INF_COMM_SETTING
            '　SMBG_NFC　追加
            ' WORK_METER_SETUP
            '　METER_SETTING_1840_3　追加

            Dim dbTypeText As String = "TEXT"

            Dim targetTblNm As String
            Dim targetColumnNm As String
            Dim targetDefalt As String

            targetTblNm = ""
            targetColumnNm = ""
            targetDefalt = ""

            targetTblNm = "INF_COMM_SETTING"
            targetColumnNm = "SMBG_NFC"
            targetDefalt = 1

            ' Traced: ALTER TABLE INF_COMM_SETTING ADD COLUMN   SMBG_NFC TEXT(1).
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"
                DB.ExecuteSQL(sql, False)
            End If

            ' The table name changes here too, so the second guard checks WORK_METER_SETUP rather
            ' than INF_COMM_SETTING. Traced: ALTER TABLE WORK_METER_SETUP ADD COLUMN
            ' METER_SETTING_1840_3 TEXT(2).
            targetTblNm = "WORK_METER_SETUP"
            targetColumnNm = "METER_SETTING_1840_3"
            targetDefalt = 2

            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & targetDefalt & ")"
                DB.ExecuteSQL(sql, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_62()

        Dim sql As String = ""

        Try
            Dim dbTypeText As String = "TEXT"
            Dim targetTblNm As String = ""

            ' INF_PATIENT_AUTO_PRINT
            targetTblNm = "INF_PATIENT_AUTO_PRINT"

            ' The whole table is created in one statement, and only when it is absent; a table
            ' that already exists is left untouched even if its columns differ.
            If Not Me.isExistsTable(targetTblNm) Then
                sql = "CREATE TABLE " & targetTblNm & "( "
                sql &= "  PATIENT_ID " & dbTypeText & "(15) "
                sql &= " ,USE_UNIQUE_AUTO_PRINT " & dbTypeText & "(1) "
                sql &= " ,AUTO_PRINT_TARGET " & dbTypeText & "(50) "
                sql &= " ,AUTO_PDF_TARGET " & dbTypeText & "(50) "
                sql &= " ,AUTO_XPS_TARGET " & dbTypeText & "(50) "
                sql &= " ,AUTO_JPEG_TARGET " & dbTypeText & "(50) "
                ' The constraint name is derived from the table name, giving
                ' PK_INF_PATIENT_AUTO_PRINT. PATIENT_ID, TEXT(15), is the only key column, so the
                ' table holds at most one row per patient ID.
                sql &= " ,CONSTRAINT PK_" & targetTblNm & " PRIMARY KEY (PATIENT_ID)"
                sql &= " )"
                ' sql still holds the full CREATE TABLE text when this runs, so a failure shows
                ' that statement in the dialog.
                DB.ExecuteSQL(sql, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try


    End Sub

    ''' <summary>
    ''' バージョンにおけるアップデート処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VersionUp0_0_63()
        Dim sql As String = ""
        Dim targetTblNm As String = ""
        Dim targetColumnNm As String = ""
        Dim defVal As String = ""
        Try
            Dim dbTypeText As String = "TEXT"

            ' INF_KARTE_OPTION
            targetTblNm = "INF_KARTE_OPTION"

            ' 送信設定 ソケットPOCT測定結果表示
            targetColumnNm = "SOCKET_POCT_SEND"
            ' defVal is a String, so 1 becomes "1". Traced: ALTER TABLE INF_KARTE_OPTION ADD
            ' COLUMN   SOCKET_POCT_SEND TEXT(1).
            defVal = 1
            If Not Me.isExistsColumn(targetTblNm, targetColumnNm, "") Then
                sql = "ALTER TABLE " & targetTblNm & " ADD COLUMN "
                sql = sql & "  " & targetColumnNm & " " & dbTypeText & "(" & defVal & ")"
                DB.ExecuteSQL(sql, False)
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub


    ''' <summary>
    ''' バージョンアップ_0.0.50
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitData_DBVersionUp0_0_50()

        Dim sql As String = String.Empty
        Dim targetTblNm As String = ""

        Try

            ' This instance is used only when the terminal has no stored row; otherwise it is
            ' replaced by the stored record.
            Dim infKarteOpData As New Common.DataInfKarteOptionDao.InfkarteOption

            '初期データセット(INF_KARTE_OPTION)
            Using infKarteOpDao As New Common.DataInfKarteOptionDao(DB)

                'ロード
                infKarteOpDao.LoadByTemId(System.Environment.MachineName)

                ' The row is keyed by System.Environment.MachineName, so seeding is per terminal.
                ' A missing row gets a fresh record; an existing row is kept, and only the fields
                ' below are overwritten.
                If infKarteOpDao.GetRecord Is Nothing Then

                    '初期データセットセット
                    infKarteOpData.TermId = System.Environment.MachineName
                    ' Every text field starts empty and KnjDbtype starts at 0, so a new record
                    ' carries only TermId until the copies below fill in the karte, CSV and HL7
                    ' values.
                    infKarteOpData.KnjDbPath = String.Empty
                    infKarteOpData.KnjTblName = String.Empty
                    infKarteOpData.KnjDbtype = 0
                    infKarteOpData.KnjServer = String.Empty
                    infKarteOpData.KnjDbname = String.Empty
                    infKarteOpData.KnjUser = String.Empty
                    infKarteOpData.KnjPass = String.Empty
                    infKarteOpData.CsvSavePath = String.Empty
                    infKarteOpData.CsvSavePath2 = String.Empty
                    infKarteOpData.KarteOption = String.Empty
                    infKarteOpData.CsvOutputFlg = String.Empty
                    infKarteOpData.CsvOutputFlg2 = String.Empty
                    infKarteOpData.Hl7OutputFlg = String.Empty
                    infKarteOpData.hl7SavePath = String.Empty

                Else

                    infKarteOpData = infKarteOpDao.GetRecord()

                End If

                'MASTER取得(INF_MASTER)
                Using masterDao As New Common.DataMasterDao(DB)
                    ' Only the first INF_MASTER row (index 0) is used. With no rows, KarteOption,
                    ' the three output flags and hl7SavePath keep their empty or stored values.
                    masterDao.Load()
                    If masterDao.GetRecordCount > 0 Then
                        Dim masterData As Common.DataMasterDao.DataMaster = masterDao.GetRecord(0)
                        infKarteOpData.KarteOption = masterData.KarteOption
                        infKarteOpData.CsvOutputFlg = masterData.CsvOutputFlg
                        infKarteOpData.CsvOutputFlg2 = masterData.CsvOutputFlg2
                        infKarteOpData.Hl7OutputFlg = masterData.Hl7OutputFlg
                        infKarteOpData.hl7SavePath = masterData.Hl7SavePath
                    End If
                End Using

                Using envDao As New Common.DataEnvironmentDao(DB)
                    ' The environment row for this machine is read after the master row, so its
                    ' Hl7SavePath overwrites the one just taken from INF_MASTER whenever both rows
                    ' exist. CsvSavePath and CsvSavePath2 come only from here.
                    envDao.LoadByTermId(System.Environment.MachineName)
                    If envDao.GetRecordCount > 0 Then
                        Dim envData As Common.DataEnvironmentDao.DataEnvironment = envDao.GetRecord(0)
                        'INF_CSV設定情報のコピー
                        infKarteOpData.CsvSavePath = envData.CsvSavePath
                        infKarteOpData.CsvSavePath2 = envData.CsvSavePath2
                        infKarteOpData.hl7SavePath = envData.Hl7SavePath
                    End If
                End Using

                ' The merged record is handed to the DAO and written by Regist while infKarteOpDao
                ' is still open; the master and environment DAOs have already been disposed by
                ' this point.
                infKarteOpDao.setRecord(infKarteOpData)
                infKarteOpDao.Regist()

            End Using

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ErrLogWEventLogEntryError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Me.ShowErrMsgBox(System.Reflection.MethodInfo.GetCurrentMethod.Name _
                              , ex.Message _
                              , sql)

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeDataAutoPrint()

        ' There is no existence check and no Try block, so if DATA_AUTO_PRINT already exists or
        ' ExecuteSQL fails, the exception goes straight to the caller without the logging and
        ' dialog that the VersionUp steps give.
        Dim sql As String = ""
        ' DATA_AUTO_PRINT
        sql = "CREATE TABLE DATA_AUTO_PRINT( "
        sql &= "  TERM_ID         TEXT(15) "
        sql &= " ,REGIST_DATETIME TEXT(14) "
        sql &= " ,PATIENT_ID      TEXT(15) "
        sql &= " ,START_DATE      TEXT(8) "
        sql &= " ,END_DATE        TEXT(8) "
        ' The key spans TERM_ID, REGIST_DATETIME and PATIENT_ID, so one patient may have many rows
        ' as long as the terminal or the registration value differs.
        sql &= " ,CONSTRAINT PK_DATA_AUTO_PRINT PRIMARY KEY (TERM_ID, REGIST_DATETIME, PATIENT_ID)"
        sql &= " )"

        DB.ExecuteSQL(sql, False)

    End Sub


    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeMstProtokol()

        ' This follows the same unguarded pattern as MakeDataAutoPrint. The table is MST_PROTOCOL,
        ' but its key constraint is named PK_PROTOCOL_NO, and anything that refers to the
        ' constraint must use that name.
        Dim sql As String = ""
        ' MST_PROTOCOL
        sql = "CREATE TABLE MST_PROTOCOL( "
        sql &= "  PROTOCOL_ID TEXT(15) "
        sql &= " ,REMARKS     TEXT(100) "
        sql &= " ,REGIST_DATE TEXT(8) "
        sql &= " ,CONSTRAINT PK_PROTOCOL_NO PRIMARY KEY (PROTOCOL_ID)"
        sql &= " )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeInfReportFIleName()

        ' The DDL is built with &= from an empty string, using nvarchar types where the other
        ' builders use TEXT.
        Dim sql As String = ""

        sql &= "CREATE TABLE INF_REPORT_FILE_NAME ("
        sql &= "  FILE_TYPE              nvarchar(1) "
        sql &= "  ,FILE_NM_1             nvarchar(1) "
        sql &= "  ,FILE_NM_SEP_1         nvarchar(1) "
        sql &= "  ,FILE_NM_2             nvarchar(1) "
        sql &= "  ,FILE_NM_SEP_2         nvarchar(1) "
        sql &= "  ,FILE_NM_3             nvarchar(1) "
        sql &= "  ,FILE_NM_SEP_3         nvarchar(1) "
        sql &= "  ,FILE_NM_4             nvarchar(1) "
        sql &= "  ,FILE_NM_SEP_4         nvarchar(1) "
        sql &= "  ,FILE_NM_5             nvarchar(1) "
        sql &= "  ,DATE_TIME_FORMAT      nvarchar(30) "
        sql &= "  ,FILE_NM_TEXT1         nvarchar(100) "
        sql &= "  ,FILE_NM_TEXT2         nvarchar(100) "
        sql &= "  ,FILE_NM_TEXT3         nvarchar(100) "
        sql &= "  ,FILE_NM_TEXT4         nvarchar(100) "
        ' FILE_TYPE is one character and the only key, so there is at most one row per file type.
        ' FILE_NM_1 to FILE_NM_5 alternate with the four FILE_NM_SEP_ columns, giving nine
        ' one-character slots before the format and the four 100-character text columns.
        sql &= "  ,CONSTRAINT PK_INF_REPORT_FILE_NAME PRIMARY KEY (FILE_TYPE)"
        sql &= "  )"

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakePoctIdRenewalInf()

        ' This is an unguarded CREATE TABLE keyed on SERIAL_NO, so there is one row per serial
        ' number, with USER_UP_DATE and PATIENT_UP_DATE as eight-character text columns.
        Dim sql As String = ""

        sql &= "CREATE TABLE POCT_ID_RENEWAL_INF ("
        sql &= "   SERIAL_NO      TEXT(20) "
        sql &= "  ,USER_UP_DATE        TEXT(8) "
        sql &= "  ,PATIENT_UP_DATE  TEXT(8) "
        ' The key constraint is named PrimaryKey, the same name MakePoctPname uses for
        ' METER_POCT_PNAME.
        sql &= ", CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO)"
        sql &= " )"

        DB.ExecuteSQL(sql, False)

    End Sub
    ''' <summary>
    ''' Creates METER_POCT_PNAME with no existence check or error handling, one row per SERIAL_NO.
    ''' It holds eight four-character MEAS_TIMEBLOCK columns and two LONG limit columns, which are
    ''' the only numeric columns in the DDL of this file.
    ''' </summary>
    Private Sub MakePoctPname()

        Dim sql As String = ""
        sql &= "CREATE TABLE METER_POCT_PNAME ("
        sql &= "   SERIAL_NO      TEXT(20) "
        sql &= "  ,SYNC_ID        TEXT(15) "
        sql &= "  ,PATIENT_KANA      TEXT(100) "
        sql &= "  ,PNAME_DISPLAY        TEXT(1) "
        sql &= "  ,ID_TYPE  TEXT(1) "
        sql &= "  ,MEAS_TIMEBLOCK1  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK2  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK3  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK4  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK5  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK6  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK7  TEXT(4) "
        sql &= "  ,MEAS_TIMEBLOCK8  TEXT(4) "
        sql &= "  ,TARGET_LOWER_LIMIT  LONG "
        sql &= "  ,TARGET_UPPER_LIMIT  LONG "
        sql &= ", CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO)"
        sql &= " )"

        ' Any failure here reaches the caller unlogged, as in the other Make* builders.
        DB.ExecuteSQL(sql, False)

    End Sub
End Class
