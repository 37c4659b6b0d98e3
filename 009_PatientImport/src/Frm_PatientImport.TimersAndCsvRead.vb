' Watches a folder for patient CSV files on a timer and imports each row into two databases,
' behind a settings form that hides to the tray. Timer1 starts the background Worker.
' S_Csv2PatientTbl lists the folder's .csv files, checks each name, passes good files to
' F_Read_LineInput_Conv, and then moves every file under Log\yyyyMM with an Err or Log prefix.
' F_Read_LineInput_Conv fills P_PatientKarte for each row, copies it into G_PatientInf, and writes
' it inside one transaction per row on _dbSS and _dbMdb. TimerOptimization calls DataBaseCompact
' at a set minute when no import is running, and it switches Timer1 back on. Cmd_Save_Click sets
' P_CsvSavePath, the two mode flags and the timer interval, which are shared state that the import
' reads.
Option Strict Off
Option Explicit On

Imports System.Text
Imports LogLib
Imports PatientImport.Common
Imports PatientImport.Common.XML

Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

    '自動処理患者情報インポート処理中のログメッセージ頭文字：固定値
    '格納ディレクトリ監視間隔値の最大値：固定値
    '日時書式（14桁）：固定値
    '患者情報登録モード判定：固定値
    'データなし患者情報を削除する判定：固定値

#Region "Designer Variables"
#End Region

    ''' <summary>
    ''' 保存ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cmd_Save_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs _
            ) Handles Cmd_Save.Click

        ' Saving runs in a fixed order: the interval check, the folder checks, then four config
        ' writes (Timer, the folder key, registration mode, non-data delete). Any failure stops
        ' the save at once, and keys written before it stay written.
        Try
            Output_LocalLogInvestigation("Press save button")

            ' Check validation
            If ChekTimerInterval() = False Then
                Exit Sub
            End If

            ' SAVEパスが入力されていない場合はエラー
            If Trim(Txt_Path.Text) = "" Then
                ' A path of only spaces counts as blank, and the save stops before anything is
                ' written.
                MessageBox.Show("Select folder.", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Txt_Path.Focus()
                Exit Sub
            End If

            ' SAVEパスの末尾が区切り文字であるか確認
            If Strings.Right(Txt_Path.Text, 1) = "\" Then
                ' The stored path always ends in a backslash because file names and "Log\" are
                ' appended to P_CsvSavePath directly elsewhere, so "C:\in" becomes "C:\in\".
                P_CsvSavePath = Txt_Path.Text
            Else
                P_CsvSavePath = Txt_Path.Text & "\"
            End If

            ' SAVEパスが存在しない場合はエラー
            If PF_CheckFolder(P_CsvSavePath & "") = 0 Then
                ' A result of 0 from PF_CheckFolder is taken to mean the folder is missing.
                MessageBox.Show("Folder does not exist.", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Txt_Path.Focus()
                Exit Sub
            End If

            Dim strKey As String = String.Empty
            Dim strValue As String

            ' Timerインターバルを更新
            strValue = Txt_TimerInterval.Text
            ' Timer is stored in seconds, as typed. Timer1 takes milliseconds, so the text is
            ' multiplied by 1000 below, and "30" becomes 30000.
            If SetValueBySettingConfigPatientImport("csv", "Timer", strValue) = False Then
                MessageBox.Show("config file update error", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Timerインターバルをここのタイマーにも反映
            Timer1.Interval = CLng(Txt_TimerInterval.Text * 1000)

            ' データ取込元/格納先パスを更新
            If mstrOmronLink = "1" Then
                ' The folder goes to the ReadPath key when the link flag read here is "1", and to
                ' SavePath for any other value.
                strKey = "ReadPath"
            Else
                strKey = "SavePath"
            End If
            strValue = P_CsvSavePath
            If SetValueBySettingConfigPatientImport("csv", strKey, strValue) = False Then
                MessageBox.Show("config file update error", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Update Registration mode
            strValue = chkRegistMode.Checked
            ' Checked is a Boolean, so with Option Strict Off the stored text is "True" or
            ' "False". These two keys are looked up and added when absent before being written,
            ' while Timer and the folder key are written without that check.
            If IsExistKeyPatientImport("csv", MC_REGIST_MODE) = False Then
                SetKeyBySettingConfigPatientImport("csv", MC_REGIST_MODE)
            End If
            If SetValueBySettingConfigPatientImport("csv", MC_REGIST_MODE, strValue) = False Then
                MessageBox.Show("config file update error", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Update Delete Non-Data Patient
            strValue = chkNonDataPatientDelete.Checked
            If IsExistKeyPatientImport("csv", MC_NONDATA_PATIENT_DELETE) = False Then
                SetKeyBySettingConfigPatientImport("csv", MC_NONDATA_PATIENT_DELETE)
            End If
            If SetValueBySettingConfigPatientImport("csv", MC_NONDATA_PATIENT_DELETE, strValue) = False Then
                MessageBox.Show("config file update error", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Update local variables
            mblnRegistMode = chkRegistMode.Checked
            ' The in-memory flags change only after all four writes succeed, so a failed save
            ' leaves the running import on its old settings.
            mblnNonDataPatientDelete = chkNonDataPatientDelete.Checked

            MessageBox.Show("It is saved.", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' An exception is only logged, and the user sees no message.
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts the interval text only as a number from MC_MINLEN_TIMER to MC_MAXLEN_TIMER, both
    ''' inclusive. On any failure it warns the user, focuses the box and returns False.
    ''' </summary>
    Private Function ChekTimerInterval() As Boolean

        Try
            ' Check validation
            If IsNumeric(Txt_TimerInterval.Text) = False Then
                MessageBox.Show("Please enter a numeric value.", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Txt_TimerInterval.Focus()

                Return False
            End If
            ' CInt rounds, so "10.6" passes IsNumeric and is range-checked as 11. A value too
            ' large for Integer throws and lands in the Catch, which returns False.
            If CInt(Txt_TimerInterval.Text) < MC_MINLEN_TIMER Or CInt(Txt_TimerInterval.Text) > MC_MAXLEN_TIMER Then
                MessageBox.Show("Enter the value from " & MC_MINLEN_TIMER & " to " & MC_MAXLEN_TIMER & ".", GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Txt_TimerInterval.Focus()
                Return False
            End If
            Return True

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' SAVEパスの選択ボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cmd_SelectFolder_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs _
            ) Handles Cmd_SelectFolder.Click

        Try

            ' The dialog opens at the stored folder. Picking one only fills Txt_Path, and nothing
            ' is stored until Save.
            Dim strInitDirPath As String = P_CsvSavePath

            ' Display select folder
            Dim folder As New FolderBrowserDialog
            folder.Description = "Select folder."
            folder.SelectedPath = strInitDirPath
            If folder.ShowDialog() = DialogResult.OK Then
                ' A backslash is appended here, and Save keeps a trailing one as it is.
                Txt_Path.Text = folder.SelectedPath & "\"
            End If
            folder.Dispose()
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cmd_Close_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs _
            ) Handles Cmd_Close.Click

        Try
            ' Closing only hides the form to the tray, and both timers keep running. The taskbar
            ' button goes first, as in Load.
            Me.ShowInTaskbar = False
            Me.WindowState = FormWindowState.Minimized
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 終了ボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EndToolStripMenuItem_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles EndToolStripMenuItem.Click

        ' DefaultButton2 makes No the default, so pressing Enter leaves the program running, and
        ' only Yes closes the form.
        Try

            '終了確認
            If MsgBox("Are you sure to quit?", CInt(MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo), GC_ExeTitle) = MsgBoxResult.Yes Then
                Me.Close()
            End If
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 設定変更ボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 設定変更ToolStripMenuItem_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs _
            )

        Try
            ' Restores in the reverse order of Cmd_Close_Click: the window first, then the taskbar
            ' button.
            Me.WindowState = FormWindowState.Normal
            Me.ShowInTaskbar = True
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 終了ボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 終了ToolStripMenuItem1_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles EndToolStripMenuItem1.Click

        ' Same confirmation as the other quit item, with No as the default.
        Try
            '終了確認
            If MsgBox("Are you sure to quit?", CInt(MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo), GC_ExeTitle) = MsgBoxResult.Yes Then
                Me.Close()
            End If
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 通知領域アイコンのダブルクリックイベント時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NotifyIcon1_MouseDoubleClick( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles NotifyIcon1.MouseDoubleClick

        Try
            ' Same restore as the settings menu item: the window first, then the taskbar button.
            Me.WindowState = FormWindowState.Normal
            Me.ShowInTaskbar = True
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' タイマーイベント時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Timer1_Tick( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles Timer1.Tick

        Dim strLog As String = String.Empty

        ' Each tick either starts a new import pass or, while one is still running, counts ticks
        ' to decide when to ask it to stop.
        Try
            Output_LocalLogInvestigation("Start timer.")
            Output_LocalLogInvestigation("Worker.IsBusy:" & Worker.IsBusy)
            ' Timer1Count resets only when a pass starts, and the equality test means cancellation
            ' is asked for at most once per pass. With mintTimerCheckCount 3, the starting tick
            ' leaves the count at 1. The next busy ticks see 1 and 2, and the third busy tick sees
            ' 3 and cancels. Later ticks see 4 and up and do nothing.
            If (Not Worker.IsBusy) Then
                Timer1Count = 0
                Worker.RunWorkerAsync()
            ElseIf Timer1Count = mintTimerCheckCount Then
                ' CancelAsync only sets CancellationPending, so the running work stops only where
                ' it checks that flag. isDoWork is cleared here right away, not when the work
                ' ends.
                Worker.CancelAsync()
                Output_LocalLogInvestigation("Start cancellation of asynchronous process.")
                isDoWork = False
            End If
            Timer1Count += 1
            Output_LocalLogInvestigation("End timer.:" & Timer1Count)
        Catch ex As Exception
            Output_LocalLogMsg("Timer execution process" & Space(1) & strLog)
        End Try
    End Sub

    ''' <summary>
    ''' 最適化タイマー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimerOptimization_Tick( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles TimerOptimization.Tick

        ' Compaction needs one of the three "on" values in mstrOptimization and the current "HHmm"
        ' to match mstrOptimizationTime.
        Try
            '共有サーバー参照の場合、最適化を実行しない
            If mstrKnjDyType = "1" Then
                ' Returning here also skips the Timer1 restart further down.
                Return
            End If
            ' If the worker is busy at the set minute, or mIsStartOptimization is True,
            ' mIsOptimization marks compaction as pending. The first later tick that finds both
            ' clear runs it. For example, with "0300" set and an import running from 03:00 to
            ' 03:06, compaction runs on the first tick after the import ends.
            If mstrOptimization = MC_OPTIMIZATION_ON Or mstrOptimization = MC_OPTIMIZATION_ON1 Or mstrOptimization = MC_OPTIMIZATION_ON2 Then
                '時刻の比較
                If Now.ToString("HHmm") = mstrOptimizationTime Then
                    '取込処理中でない
                    If Not Worker.IsBusy AndAlso Not mIsStartOptimization Then
                        'データベース圧縮機能実行
                        DataBaseCompact(mstrDBPath)
                        mIsOptimization = False
                    Else
                        'データベース圧縮機能未実行を表す
                        mIsOptimization = True
                    End If
                Else
                    'データベース圧縮機能が未実行である
                    If mIsOptimization Then
                        '取込処理中でない
                        If Not Worker.IsBusy AndAlso Not mIsStartOptimization Then
                            'データベース圧縮機能実行
                            DataBaseCompact(mstrDBPath)
                            mIsOptimization = False
                        End If
                    End If
                End If
            End If
            ' Timer1 is turned back on whenever it is off while the Stop button is enabled, so the
            ' button's state decides whether import polling should be running.
            If (Cmd_TimerStop.Enabled = True) Then
                If Not Timer1.Enabled Then
                    Output_LocalLogInvestigation("Timer1.Enabled:" & Timer1.Enabled)
                    Timer1.Enabled = True
                    Output_LocalLogInvestigation("Update timer.")
                End If
            End If
            ' Forces a full garbage collection on every tick of this timer.
            System.GC.Collect()
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 実行処理本体
    ''' </summary>
    ''' <param name="strErrorMsg">エラーメッセージ</param>
    ''' <remarks></remarks>

    Sub S_Csv2PatientTbl(ByRef strErrorMsg As String)

        Dim lngCnt As Long
        Dim strPath As String
        Dim strNowFiles As String = ""              'SAVEフォルダCSVファイルFILE名
        Dim lngCsvFileCnt As Long = 0                'SAVEフォルダCSVファイル数
        Dim arrTmp As String()                  '配列一時保存用
        Dim strFileNm As String
        Dim IsError As Boolean

        Dim lngErrCnt As Long                 'エラーファイル数

        strErrorMsg = String.Empty
        ' Dir with a pattern starts a listing, and Dir() with no arguments continues it until it
        ' returns "". The names are collected into one "|"-joined string before any file is
        ' touched, and lngCsvFileCnt counts them.
        Try
            'SAVEフォルダ内のCSVファイルを処理する
            strPath = Dir(P_CsvSavePath & "*.csv")
            Do Until strPath = ""
                strNowFiles = strNowFiles & strPath & "|"
                lngCsvFileCnt = lngCsvFileCnt + 1
                strPath = Dir()
            Loop

            ' The trailing "|" leaves an empty last element. "a.csv|b.csv|" splits into three
            ' elements with UBound 2, so the loop runs from 0 to 1. With no files the string is
            ' "", Split gives one empty element with UBound 0, and neither the DB check nor the
            ' loop runs.
            arrTmp = Split(strNowFiles, "|")
            If UBound(arrTmp) >= 1 Then
                ' The DB check runs only when files are waiting. If the check is on and the status
                ' is not, _IsProcessEnd is set and the pass ends with every file left in the
                ' folder. Using still disposes db on Exit Sub.
                Using db As New DBCheck
                    If db.IsDBCheckOn() AndAlso Not db.IsDBStatusOn Then
                        _IsProcessEnd = True
                        Exit Sub
                    End If
                End Using
            End If

            For lngCnt = 0 To UBound(arrTmp) - 1

                strFileNm = arrTmp(lngCnt)
                ' A blank name ends the whole pass, not just this entry.
                If Trim(strFileNm) = "" Then
                    Exit Sub
                End If

                IsError = False

                ' A file is accepted only when its first five characters equal MC_LOG_TOP_CHAR and
                ' the last 14 characters of its name form a date and time. Any exception in these
                ' checks counts as a name error.
                Try
                    ' CSV file name check
                    If Strings.Left(strFileNm, 5) <> MC_LOG_TOP_CHAR Then
                        IsError = True
                    End If

                    ' CSV file date validity check
                    If IsError = False Then
                        Dim strFileNameDateTime As String = System.IO.Path.GetFileNameWithoutExtension(strFileNm)
                        ' The last 14 characters are converted to Long and formatted as
                        ' "0000/00/00 00:00:00", so 12345678901234 becomes "1234/56/78 90:12:34",
                        ' which IsDate rejects. Letters make CType throw, and the Catch turns that
                        ' into a name error.
                        If Not IsDate(Format(CType(Strings.Right(strFileNameDateTime, 14), Long), "0000/00/00 00:00:00")) Then
                            IsError = True
                        End If
                    End If

                Catch ex As Exception
                    IsError = True
                End Try

                ' Every file is moved out of the watched folder. Name errors and content errors
                ' get the Err prefix and imported files get Log, so a file is normally not read
                ' again on the next pass.
                If IsError Then
                    Output_LocalLogMsg("CSV import file name error:[file name:" & strFileNm & "]")
                    lngErrCnt = lngErrCnt + 1

                    ' Move error CSV file
                    S_ErrorCsvMoveFile(strFileNm)
                ElseIf Not F_Read_LineInput_Conv(P_CsvSavePath & strFileNm, Lst_Log) Then
                    ' A content error here means F_Read_LineInput_Conv returned False, which may
                    ' come after some of its rows were already committed.
                    Output_LocalLogMsg("CSV file content error:[file name:" & strFileNm & "]")
                    lngErrCnt = lngErrCnt + 1

                    ' Move error CSV file
                    S_ErrorCsvMoveFile(strFileNm)
                Else
                    ' Move successful CSV file
                    S_NormalCsvMoveFile(strFileNm)
                End If
            Next
        Catch ex As Exception
            ' An exception ends the pass, and strErrorMsg carries the message back to the caller.
            ' Files not yet reached stay for the next pass. An exception from the file read in
            ' F_Read_LineInput_Conv also lands here.
            strErrorMsg = ex.Message
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 実行処理・CSVファイルエラー時の処理
    ''' </summary>
    ''' <param name="S_FileNm"></param>
    ''' <remarks></remarks>
    Private Sub S_ErrorCsvMoveFile(ByVal S_FileNm As String)

        Dim strErrpath As String

        ' Creates Log\ and Log\yyyyMM\ under the folder when missing, and deletes any earlier file
        ' with the same target name. It then moves the file there as "Err" plus its name, so X.csv
        ' becomes Log\<month>\ErrX.csv.
        Try
            '指定されたフォルダーが存在しない場合処理
            If PF_CheckFolder(P_CsvSavePath & "Log\") = 0 Then
                MkDir(P_CsvSavePath & "Log\")
            End If
            If PF_CheckFolder(P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\") = 0 Then
                MkDir(P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\")
            End If

            ' Delete existing files
            PS_Kill(P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\Err" & S_FileNm)

            'CSVファイル移動
            strErrpath = P_CsvSavePath & "" & S_FileNm
            PF_MoveFile(strErrpath, P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\Err" & S_FileNm)
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 実行処理・成功処理
    ''' </summary>
    ''' <param name="S_FileNm"></param>
    ''' <remarks></remarks>
    Private Sub S_NormalCsvMoveFile(ByVal S_FileNm As String)

        Dim strErrpath As String

        ' Same steps as the error mover but with the prefix "Log", so an imported copy and a
        ' rejected copy of one name can sit in the same month folder.
        Try
            '指定されたフォルダーが存在しない場合処理
            If PF_CheckFolder(P_CsvSavePath & "Log\") = 0 Then
                MkDir(P_CsvSavePath & "Log\")
            End If
            If PF_CheckFolder(P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\") = 0 Then
                MkDir(P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\")
            End If

            ' Delete existing files
            PS_Kill(P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\Log" & S_FileNm)

            'CSVファイル移動
            strErrpath = P_CsvSavePath & "" & S_FileNm
            PF_MoveFile(strErrpath, P_CsvSavePath & "Log\" & Format(Now(), "yyyyMM") & "\Log" & S_FileNm)

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 患者テーブルレコード作成
    ''' </summary>
    ''' <param name="strTxtPath"></param>
    ''' <param name="pListBoxObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function F_Read_LineInput_Conv( _
        ByVal strTxtPath As String, _
        ByVal pListBoxObject As ListBox _
        ) As Boolean

        Dim pIsExistOrNot As Boolean = False
        Dim IsError As Boolean = False
        Dim IsFileNmError As Boolean = False
        Dim IsNowTransaction As Boolean  'トランザクション中（SQL）

        Dim lngRecCnt As Double
        Dim arrTmp() As String  'CSVファイルを行ごとに格納する配列
        Dim strFileNm As String = String.Empty
        Dim strErrorMsg As String = String.Empty

        IsNowTransaction = False
        Dim cstrDelimiter As String = ","
        F_Read_LineInput_Conv = False

        'ファイル名（拡張子抜き）取得
        strFileNm = System.IO.Path.GetFileNameWithoutExtension(strTxtPath)

        Dim arrStr() As String

        'CSVファイルを読み込む
        Dim cTxtEncode As System.Text.Encoding

        ' Lines are decoded as UTF-8. This read sits outside the Try, so an unreadable file throws
        ' into the handler in S_Csv2PatientTbl instead of returning False.
        cTxtEncode = New System.Text.UTF8Encoding(False)
        arrTmp = System.IO.File.ReadAllLines(strTxtPath, cTxtEncode)

        ' UBound gives the last row index. An empty file gives -1, so the row loop runs zero
        ' times. lngRecCnt is a Double but only ever holds this whole number.
        lngRecCnt = UBound(arrTmp)
        Dim intForIdx As Integer

        ' mstrNow is set once per file, so every row of one file shares the same timestamp in
        ' MC_YYYYMMDDHHMMSS14 form.
        Try
            '現在日付取得
            mstrNow = Format(Now(), MC_YYYYMMDDHHMMSS14)

            '情報削除処理
            DeletePatientInfoNoDataHinkai()

            ' A failed zero-padding lookup is logged and the import goes on.
            If Not SelectZeroInfMasterData(strErrorMsg) Then
                strErrorMsg = "Unable to obtain ID zero padding information. Zero padding is not executed."
                Output_LocalLogMsg(strErrorMsg)
            End If

            ' Cleared so the lookup's message is not logged later as if it came from the first
            ' row.
            strErrorMsg = String.Empty
            ' Every line is treated as a data row, with no header skip, so a header line goes
            ' through the same checks as a patient.
            For intForIdx = 0 To CInt(lngRecCnt)
                ' Fields are split at every comma, and GetRepStrSplit then strips quotes and
                ' spaces from each one.
                arrStr = Split(arrTmp(intForIdx), ",")

                ' IsFileNmError is per row and decides whether this row is written. IsError is
                ' never reset inside the loop, so it records any failed row in the file.
                IsFileNmError = False

                ' Clear data
                S_Clear_KartePatient()

                ' S_Clear_KartePatient has just rebuilt both records, so no field carries over
                ' from the previous row.
                With P_PatientKarte
                    .ID = GetRepStrSplit(arrStr, CsvLayout.PatientID)
                    ' With a width of 8, "123" becomes "00000123". An ID already as long or
                    ' longer, a blank ID, or a width of 0, leaves the ID unchanged.
                    If .ID <> String.Empty Then .ID = .ID.PadLeft(mintIdMaxLenZeroPadding, "0"c)
                    .NameKana = GetRepStrSplit(arrStr, CsvLayout.PatientNmKanji)
                    .NM = GetRepStrSplit(arrStr, CsvLayout.PatientNmKanji)
                    .Birthday = GetRepStrSplit(arrStr, CsvLayout.BirthDay)
                    .Seibetsu = GetRepStrSplit(arrStr, CsvLayout.Sex)
                    .Nyuin_Date = GetRepStrSplit(arrStr, CsvLayout.EnterDate)
                    .Taiin_Date = GetRepStrSplit(arrStr, CsvLayout.LeaveDate)
                    .Byoto_Cd = GetRepStrSplit(arrStr, CsvLayout.Ward)
                    '病室と部屋番号は組み合わせを表記
                    If Not Trim(GetRepStrSplit(arrStr, CsvLayout.RoomNo)) = String.Empty AndAlso Not Trim(GetRepStrSplit(arrStr, CsvLayout.BedNo)) = String.Empty Then
                        ' When room and bed are both present, their combined length decides how
                        ' they are joined. If it equals MC_MAXLEN_ROOM they are run together, and
                        ' otherwise a "-" goes between them. If MC_MAXLEN_ROOM were 5, "301" and
                        ' "12" would give "30112", and "301" and "2" would give "301-2". With
                        ' either one blank the two are simply concatenated, so "301" and "" give
                        ' "301".
                        If Len(Trim(GetRepStrSplit(arrStr, CsvLayout.RoomNo)) & Trim(GetRepStrSplit(arrStr, CsvLayout.BedNo))) = MC_MAXLEN_ROOM Then
                            .Room_No = GetRepStrSplit(arrStr, CsvLayout.RoomNo) + GetRepStrSplit(arrStr, CsvLayout.BedNo)
                        Else
                            .Room_No = GetRepStrSplit(arrStr, CsvLayout.RoomNo) + "-" + GetRepStrSplit(arrStr, CsvLayout.BedNo)
                        End If
                    Else
                        .Room_No = GetRepStrSplit(arrStr, CsvLayout.RoomNo) + GetRepStrSplit(arrStr, CsvLayout.BedNo)
                    End If
                    .Last_Access_Datetime = GetRepStrSplit(arrStr, CsvLayout.Last_Access_DateTime)
                End With

                ' A failed check skips this row and marks the file as failed. A passing check may
                ' still leave a message in strErrorMsg, which is logged below.
                If CheckInputData(strErrorMsg, strFileNm) = False Then
                    IsError = True
                    IsFileNmError = True
                End If

                ' Add patient info to global setting
                With G_PatientInf
                    ' G_PatientInf is the copy read below for the discharge-date test and the
                    ' delete log.
                    .ID = P_PatientKarte.ID
                    .NameKana = P_PatientKarte.NameKana
                    .NM = P_PatientKarte.NM
                    .Birthday = P_PatientKarte.Birthday
                    .Seibetsu = P_PatientKarte.Seibetsu
                    .Nyuin_Date = P_PatientKarte.Nyuin_Date
                    .Taiin_Date = P_PatientKarte.Taiin_Date
                    .Byoto_Cd = P_PatientKarte.Byoto_Cd
                    .Room_No = P_PatientKarte.Room_No
                    .Last_Access_Datetime = P_PatientKarte.Last_Access_Datetime
                End With

                If IsFileNmError = False Then
                    If strErrorMsg <> String.Empty Then
                        Output_LocalLogMsg(strErrorMsg)
                    End If

                    ' Check if a record already exists
                    If SelectKarte_PatientData(strErrorMsg, pIsExistOrNot, strFileNm) = False Then
                        ' A failed lookup skips this row without opening a transaction and without
                        ' setting IsError.
                        IsFileNmError = True
                    Else
                        ' Both databases share one unit of work per row. _dbSS opens first and
                        ' _dbMdb second, and the commit and rollback below run in the reverse
                        ' order.
                        _dbSS.BeginTransaction()
                        _dbMdb.BeginTransaction()
                        IsNowTransaction = True

                        ' pIsExistOrNot, set by the lookup above, chooses an update for a known
                        ' patient and an insert for a new one.
                        If pIsExistOrNot = True Then
                            ' If yes it update that patient record
                            If UpdateKarte_PatientData(strErrorMsg, strFileNm) = False Then
                                IsError = True
                                IsFileNmError = True
                            End If
                        ElseIf InsertKarte_PatientData(strErrorMsg, strFileNm) = False Then
                            ' If not found, create a new patient record
                            IsError = True
                            IsFileNmError = True
                        End If

                        ' Add new record to Inf table from patient info recieved
                        If mblnRegistMode = True AndAlso InsertInf_PatientData(strErrorMsg) = False Then
                            ' The Inf insert runs only in registration mode, because AndAlso skips
                            ' the call when the flag is False.
                            IsError = True
                            IsFileNmError = True
                        End If

                        ' The Inf update runs for every row that is written, whatever the mode.
                        If UpdateInf_PatientData(strErrorMsg, strFileNm) = False Then
                            IsError = True
                            IsFileNmError = True
                        End If

                        ' Deletion runs only when the option is on and the row carries a
                        ' Taiin_Date. AddDeleteInfoLog is called even when DeletePatientData
                        ' failed.
                        If mblnNonDataPatientDelete AndAlso G_PatientInf.Taiin_Date <> String.Empty Then
                            ' データなし患者情報削除
                            If DeletePatientData(strErrorMsg) = False Then
                                IsError = True
                                IsFileNmError = True
                            End If

                            'データなし患者情報削除ログ追加
                            AddDeleteInfoLog(G_PatientInf.ID, G_PatientInf.Taiin_Date)
                        End If

                        ' A failure in any write step undoes the whole row on both databases,
                        ' while earlier rows of the file keep their own commits.
                        If IsFileNmError = True Then
                            ' If there is UPSERT error, rollback to workable state
                            _dbMdb.RollbackTransaction()
                            _dbSS.RollbackTransaction()
                            IsNowTransaction = False
                        Else
                            ' Else commit changes
                            _dbMdb.CommitTransaction()
                            _dbSS.CommitTransaction()
                            IsNowTransaction = False
                        End If
                    End If
                End If

                ' DelDeleteInfoLog runs after every row whenever the option is on, whether or not
                ' that row was written.
                If mblnNonDataPatientDelete = True Then
                    'データなし患者情報削除ログを削除
                    DelDeleteInfoLog()
                End If

                ' This stays True only while every finished row has passed its check and
                ' committed. A file with no lines, a failed row, or a failure before the first row
                ' ends is filed as a content error.
                F_Read_LineInput_Conv = Not IsError

            Next

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
            ' The flag limits rollback to an exception raised while this row's transaction is
            ' open.
            If IsNowTransaction = True Then
                _dbMdb.RollbackTransaction()
                _dbSS.RollbackTransaction()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 分割指定文字列の取得
    ''' </summary>
    ''' <param name="strSplit">str()</param>
    ''' <param name="prmIndex">int</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRepStrSplit(ByVal strSplit() As String, ByVal prmIndex As Integer) As String

        ' An index past the end of the row throws, and the Catch logs it and returns String.Empty,
        ' so a short row yields empty fields plus one log line per missing field. Every double
        ' quote is removed, not only the outer ones, and then spaces are trimmed, so ' "AB" '
        ' becomes 'AB'.
        Try
            Dim TmpString As String = String.Empty
            If Not strSplit(prmIndex) Is Nothing Then
                TmpString = Replace(strSplit(prmIndex), Chr(34), "")
            End If
            If TmpString Is Nothing Then
                TmpString = String.Empty
            End If

            TmpString = Trim(TmpString)

            Return TmpString

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' 患者情報をクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub S_Clear_KartePatient()

        ' Both records are replaced with new instances and every field is set to "", so the row
        ' code and CheckInputData start from empty strings, not Nothing.
        Try
            G_PatientInf = New TypePatientInf
            With G_PatientInf
                .ID = String.Empty
                .NameKana = String.Empty
                .NM = String.Empty
                .Birthday = String.Empty
                .Seibetsu = String.Empty
                .Nyuin_Date = String.Empty
                .Taiin_Date = String.Empty
                .Byoto_Cd = String.Empty
                .Room_No = String.Empty
                .Last_Access_Datetime = String.Empty
            End With

            P_PatientKarte = New TypePatientKarte
            With P_PatientKarte
                .ID = String.Empty
                .NameKana = String.Empty
                .NM = String.Empty
                .Birthday = String.Empty
                .Seibetsu = String.Empty
                .Nyuin_Date = String.Empty
                .Taiin_Date = String.Empty
                .Byoto_Cd = String.Empty
                .Room_No = String.Empty
                .Last_Access_Datetime = String.Empty
            End With

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
        End Try

    End Sub

End Class
