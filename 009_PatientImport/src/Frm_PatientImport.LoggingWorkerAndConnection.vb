' Runs the CSV patient import on a background worker, writes the form's local log files, and holds
' the database connection and maintenance actions. The Execute button confirms with the user and
' starts Worker. Worker_DoWork reconnects and reads the link flags that SelectInfMasterData fills,
' which decide whether the import runs and whether EntryDB or S_Csv2PatientTbl handles it. It
' opens the shared connections _dbMdb and _dbSS around the import, and Worker_RunWorkerCompleted
' resets IsCmd_ExecuteStart and isDoWork. Each log writer ends by calling
' Output_LocalLogInvestigationAll, and the investigation writers and the error fallback pass their
' file or textbox writes to the UI thread with BeginInvoke.
Imports PatientImport.Common

Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

#Region "Constants"

#End Region

#Region "Variables"

#End Region

#Region "Declare Subs,Functions"

    ''' <summary>
    ''' Starts a manual import only after IsBusyWorker passes and the user confirms. The flag set
    ''' before RunWorkerAsync is what lets Worker_DoWork show the completion message for this run.
    ''' </summary>
    Private Sub Cmd_Execute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Cmd_Execute.Click

        '処理結果
        Dim strErr As String = String.Empty

        ' IsBusyWorker already shows its own message when the worker is busy, so this handler just
        ' returns.
        If IsBusyWorker("Import") = False Then
            Exit Sub
        End If

        Try
            ' A second IsBusy check guards RunWorkerAsync, which throws InvalidOperationException
            ' when the worker is already running.
            If Worker.IsBusy = False Then

                'インポートしますか？
                Dim kkSql As String = "Are you sure to import CSV?"
                ' DefaultButton2 makes No the default button, so pressing Enter cancels the
                ' import.
                Dim kkb As Boolean = (MsgBoxResult.Yes = MsgBox(kkSql, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, GC_ExeTitle))
                If kkb = False Then
                    Exit Sub
                End If

                ' Set on the UI thread before the worker starts, so Worker_DoWork sees True when
                ' it decides whether to show the completion message.
                IsCmd_ExecuteStart = True

                ' バックグラウンド処理を実行する
                Worker.RunWorkerAsync()

            End If

        Catch ex As Exception
            '処理に失敗しました
            Output_LocalLogMsg("Run button press process" & Err.Number & ":" & Err.Description _
                               & Space(1) & strErr)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one line to a monthly file at the executable folder plus MC_LOCAL_LOG, then a yyyy
    ''' folder, then a file named yyyyMM plus MC_EXT_LOG. It also forwards the text to the daily
    ''' warn log when mstrWarnLog matches one of three ON values, and to TempAll.log. Any failure is
    ''' sent to the error textbox through AddErrorTotxtErrorLog instead of being raised to the
    ''' caller.
    ''' </summary>
    Public Sub Output_LocalLogMsg(ByVal strText As String)

        Try

            Dim strLogFullPath As String
            ' The path is built by plain string joining, so MC_LOCAL_LOG has to supply its own
            ' separators for the year folder to be appended correctly.
            Dim logFolder As String = IO.Path.GetDirectoryName( _
                                        System.Reflection.Assembly.GetExecutingAssembly().Location) _
                                        & MC_LOCAL_LOG

            ' Each entry has the form "[timestamp] text Term:machine name", so lines from
            ' different terminals that share a folder can be told apart.
            Dim strLog As String = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" _
                                    & Space(1) & strText & " Term:" & _
                                    System.Environment.MachineName
            ' CR-LF pairs become spaces so one message stays on one physical line. A lone CR or LF
            ' is left unchanged.
            strLog = Replace(strLog, vbCrLf, " ")

            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            ' Now is read a second time here, after the timestamp was formatted, to choose the
            ' folder and the file.
            Dim dtNow As Date = Now
            logFolder = logFolder & dtNow.ToString("yyyy") & "\"
            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            ' One file per month inside the year folder.
            strLogFullPath = logFolder & dtNow.ToString("yyyyMM") & MC_EXT_LOG

            '1行書き込む（書き込むファイルが既に存在している場合は、追記する）
            Using objStreamWriter = New System.IO.StreamWriter(strLogFullPath, True, _
                                                                    System.Text.Encoding.UTF8)
                ' Opened in append mode with UTF-8. The Using block closes the file after each
                ' line, so it is not held open between calls.
                objStreamWriter.WriteLine(strLog)
            End Using

            ' Or evaluates all three comparisons. Any match sends the same text to the daily warn
            ' log.
            If mstrWarnLog = MC_WARNLOG_ON Or _
               mstrWarnLog = MC_WARNLOG_ON1 Or _
               mstrWarnLog = MC_WARNLOG_ON2 Then
                ' Output_LocalWarnLogMsg also calls Output_LocalLogInvestigationAll itself. When
                ' warn logging is on, one message therefore produces two TempAll entries.
                Output_LocalWarnLogMsg(strText)
            End If

            Output_LocalLogInvestigationAll(strText)

        Catch ex As Exception
            ' Reached on I/O failures such as a folder that cannot be created. The text and error
            ' go to txtErrorLog on the UI thread.
            AddErrorTotxtErrorLog(strText, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes to a daily file named MC_WARNLOG_TOP plus the two-digit day of month, inside the year
    ''' folder. The same name recurs in each month of a year, so the date at the start of the first
    ''' line decides whether the existing file is stale and must be emptied before appending.
    ''' </summary>
    Public Sub Output_LocalWarnLogMsg(ByVal strText As String)

        ' Only the file write depends on this setting. The investigation log call at the end runs
        ' either way.
        If mstrWarnLog = MC_WARNLOG_ON Or _
           mstrWarnLog = MC_WARNLOG_ON1 Or _
           mstrWarnLog = MC_WARNLOG_ON2 Then

            Dim strLogFullPath As String
            Dim logFolder As String = IO.Path.GetDirectoryName( _
                                           System.Reflection.Assembly.GetExecutingAssembly().Location) _
                                           & MC_LOCAL_LOG

            Dim strLog As String = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" _
                                    & Space(1) & strText & " Term:" & _
                                    System.Environment.MachineName
            strLog = Replace(strLog, vbCrLf, " ")

            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            Dim dtNow As Date = Now
            logFolder = logFolder & dtNow.ToString("yyyy") & "\"
            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            ' From here on, a runtime error in the read, truncate or write is passed over and
            ' execution continues. A warn log failure therefore does not reach callers such as
            ' DataBaseCompact.
            On Error Resume Next       '無視して処理を継続させる

            ' Because only dd is used, the 5th of any two months in the same year maps to the same
            ' file. That reuse is why the stale-date check follows.
            strLogFullPath = logFolder & MC_WARNLOG_TOP & dtNow.ToString("dd") & MC_EXT_LOG
            If My.Computer.FileSystem.FileExists(strLogFullPath) Then

                Dim logs As String() = IO.File.ReadAllLines(strLogFullPath)
                ' Compares the first 11 characters of the first line with "[" plus today's
                ' yyyy/MM/dd. On a mismatch, the file is treated as left over from an earlier
                ' month.
                If Not (Microsoft.VisualBasic.Left(logs(0), 11) = ("[" & Format(Now, "yyyy/MM/dd"))) Then
                    ' Opening with append False and closing at once truncates the file to zero
                    ' length, so today's entries start fresh.
                    Dim objStreamWriter2 = New System.IO.StreamWriter(strLogFullPath, False, _
                                                                            System.Text.Encoding.UTF8)
                    objStreamWriter2.Close()
                End If
            End If

            '1行書き込む（書き込むファイルが既に存在している場合は、追記する）
            Dim objStreamWriter = New System.IO.StreamWriter(strLogFullPath, True, _
                                                                    System.Text.Encoding.UTF8)
            ' Not wrapped in Using. Under On Error Resume Next, a failed WriteLine still goes on
            ' to Close.
            objStreamWriter.WriteLine(strLog)
            objStreamWriter.Close()

        End If

        ' Runs even when warn logging is off, so each warn call at least reaches TempAll.log when
        ' mstrTempCheckOutput is on.
        Output_LocalLogInvestigationAll(strText)
    End Sub

    ''' <summary>
    ''' Active only when mstrTempCheckOutput equals MC_TEMP_CHECK_OUTPUT_ON. It builds a line
    ''' without the Term suffix, queues its append to Temp.log on the UI thread, and sends the same
    ''' text to TempAll.log. The file append happens after this method returns, so Worker_DoWork can
    ''' call it without writing the file on the worker thread.
    ''' </summary>
    Public Sub Output_LocalLogInvestigation(ByVal strText As String)

        Dim strLog As String
        Dim strFullPath As String
        Try

            If mstrTempCheckOutput <> MC_TEMP_CHECK_OUTPUT_ON Then
                Exit Sub
            End If

            Dim logFolder As String = IO.Path.GetDirectoryName( _
                                                System.Reflection.Assembly.GetExecutingAssembly().Location) _
                                                & MC_LOCAL_LOG

            ' Unlike Output_LocalLogMsg, CR-LF is not flattened, so multi-line text becomes
            ' several physical lines in Temp.log.
            strLog = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" _
                                    & Space(1) & strText

            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            Dim dtNow As Date = Now
            logFolder = logFolder & dtNow.ToString("yyyy") & "\"

            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            ' One Temp.log per year folder, not split by month.
            strFullPath = logFolder & "Temp.log"

            ' BeginInvoke needs the form's window handle. Posted calls run on the UI thread in the
            ' order they were posted, so lines keep their sequence.
            Me.BeginInvoke(New D_AddtxtActivity(AddressOf AddtxtActivity), strFullPath, strLog)

            Output_LocalLogInvestigationAll(strText)

        Catch ex As Exception
            AddErrorTotxtErrorLog(strText, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as Output_LocalLogInvestigation but targets TempAll.log. Every logging method
    ''' reaches it, so with mstrTempCheckOutput on it collects all messages in one file per year.
    ''' </summary>
    Public Sub Output_LocalLogInvestigationAll(ByVal strText As String)

        Dim strLog As String
        Dim strFullPath As String
        Try
            If mstrTempCheckOutput <> MC_TEMP_CHECK_OUTPUT_ON Then
                Exit Sub
            End If

            Dim logFolder As String = IO.Path.GetDirectoryName( _
                                                System.Reflection.Assembly.GetExecutingAssembly().Location) _
                                                & MC_LOCAL_LOG

            strLog = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" _
                                    & Space(1) & strText

            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            Dim dtNow As Date = Now
            logFolder = logFolder & dtNow.ToString("yyyy") & "\"
            If Not IO.Directory.Exists(logFolder) Then
                Call IO.Directory.CreateDirectory(logFolder)
            End If

            strFullPath = logFolder & "TempAll.log"

            ' Posted through AddtxtActivityAll, which simply forwards to AddtxtActivity.
            Me.BeginInvoke(New D_AddtxtActivity(AddressOf AddtxtActivityAll), strFullPath, strLog)

        Catch ex As Exception
            AddErrorTotxtErrorLog(strText, ex.Message)
        End Try

    End Sub

    Public Sub AddErrorTotxtErrorLog(strText As String, exMessage As String)
        ' Moves the failure report to the UI thread, because txtErrorLog can only be changed
        ' there. exMessage comes first to match the parameter order of D_AddErrortoTXT.
        Me.BeginInvoke(New D_AddErrortoTXT(AddressOf AddErrorTotxttxtError), exMessage, Me, strText)
    End Sub

    ''' <summary>
    ''' One signature serves both investigation writers, so a single delegate type can wrap
    ''' AddtxtActivity and AddtxtActivityAll.
    ''' </summary>
    Public Delegate Sub D_AddtxtActivity(ByVal strFullPath As String, ByVal strLog As String)
    ''' <summary>
    ''' Carries the form instance so the target appends to that form's txtErrorLog.
    ''' </summary>
    Public Delegate Sub D_AddErrortoTXT(ByVal exMessage As String, ByVal frm As Frm_PatientImport, ByVal strText As String)

    ''' <summary>
    ''' 調査用ログ(Temp.log)に1行追記する（UIスレッドで実行）
    ''' </summary>
    Public Sub AddtxtActivity(ByVal strFullPath As String, ByVal strLog As String)
        Try
            Using sw As New System.IO.StreamWriter(strFullPath, True, System.Text.Encoding.UTF8)
                sw.WriteLine(strLog)
            End Using
        Catch ex As Exception
            ' This already runs on the UI thread, so a failed append is written straight to the
            ' textbox instead of going back through the logging methods, which would post another
            ' write.
            AddErrorTotxttxtError(ex.Message, Me, strLog)
        End Try
    End Sub

    ''' <summary>
    ''' 調査用ログ(TempAll.log)に1行追記する（UIスレッドで実行）
    ''' </summary>
    Public Sub AddtxtActivityAll(ByVal strFullPath As String, ByVal strLog As String)
        AddtxtActivity(strFullPath, strLog)
    End Sub

    ''' <summary>
    ''' ログ出力に失敗した内容をエラーログ欄(txtErrorLog)に追記する（UIスレッドで実行）
    ''' </summary>
    Public Sub AddErrorTotxttxtError(ByVal exMessage As String, ByVal frm As Frm_PatientImport, ByVal strText As String)
        ' The timestamp is the time the UI thread handles the call, not the time of the failure.
        ' Each entry ends with CR-LF so entries stack line by line.
        frm.txtErrorLog.AppendText("[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" & Space(1) & strText & Space(1) & exMessage & vbCrLf)
    End Sub

    ''' <summary>
    ''' Returns at most iLength leading characters. For example, ("ABCDE", 3) gives "ABC" and ("AB",
    ''' 3) gives "AB". A negative length makes Substring throw.
    ''' </summary>
    Public Function LeftVB6(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            LeftVB6 = stTarget.Substring(0, iLength)
        Else
            LeftVB6 = stTarget
        End If
    End Function

    ''' <summary>
    ''' Counts UTF-8 bytes, not characters. For example, three ASCII letters give 3, while three
    ''' common Japanese characters give 9. Nothing gives 0.
    ''' </summary>
    Public Shared Function GetByteCount(ByVal StringValue As String) As Integer

        If IsNothing(StringValue) Then
            Return 0
        End If

        Dim ts As System.Text.Encoding = System.Text.Encoding.UTF8
        Return ts.GetByteCount(StringValue)
    End Function

    ''' <summary>
    ''' 文字列型をNULL変換する
    ''' </summary>
    ''' <param name="Value">変換対象の値</param>
    Public Shared Function NullConvert(ByVal Value As Object) As Object

        ' Nothing and DBNull.Value both become an empty string. Any other value, including
        ' non-strings, comes back unchanged.
        If IsNothing(Value) OrElse IsDBNull(Value) Then
            Return ""
        Else
            Return Value
        End If

    End Function

    ''' <summary>
    ''' NULL変換を行わないNULL変換
    ''' </summary>
    ''' <param name="Value">変換対象の値</param>
    Public Shared Function NullConvertNothing(ByVal Value As Object) As Object

        ' Collapses DBNull.Value into Nothing so callers test a single null marker.
        If IsNothing(Value) OrElse IsDBNull(Value) Then
            Return Nothing
        Else
            Return Value
        End If

    End Function

#End Region

#Region "Event Preocess"
    ''' <summary>
    ''' Runs on the worker thread. A run that reaches the end closes both connections. On an
    ''' exception, the catch closes them and rethrows, so Worker_RunWorkerCompleted receives the
    ''' error in e.Error.
    ''' </summary>
    Private Sub Worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles Worker.DoWork
        Try
            Dim strErr As String = String.Empty

            ' Stays True until Worker_RunWorkerCompleted clears it, including after the early
            ' exits below.
            isDoWork = True

            Output_LocalLogInvestigation("Start asynchronous process.")

            ' 再接続処理
            If Not ReConnect() Then
                ' This method has not opened either connection yet, so leaving here skips the
                ' disconnect calls without leaving anything open.
                Exit Sub
            End If

            'MEQNET対応 Add.sta 2013/12/04
            If Me.mstrPatientInfoLink <> "1" Then
                '患者DB連携をしない場合は処理しない
                Exit Sub
            End If

            ' Both helpers create and connect only when their field is Nothing, so a connection
            ' still set is reused rather than opened twice.
            ConnectKarteMdb()
            ConnectDb()

            ' Either import path reports failure through a non-empty strErr. On failure,
            ' IsCmd_ExecuteStart is cleared in RunWorkerCompleted, so a later run does not show
            ' the completion message.
            If Me.mstrOmronLink = "1" Then
                'Omron(KTMG)専用
                Call Me.EntryDB(strErr, e)
                ' A non-empty strErr means the import reported a failure. It is logged and no
                ' completion box appears.
                If Not strErr = String.Empty Then
                    Call Output_LocalLogMsg(strErr)
                Else
                    If IsCmd_ExecuteStart Then
                        ' This MsgBox is shown from the worker thread and blocks it, so the
                        ' disconnects below wait until the user closes the box.
                        MsgBox("Import of CSV file is completed.", MsgBoxStyle.Information, GC_ExeTitle)
                        IsCmd_ExecuteStart = False
                    End If
                End If

            Else
                'MEQNET対応 Add.end 2013/12/04
                Call S_Csv2PatientTbl(strErr)
                If Not strErr = String.Empty Then
                    Call Output_LocalLogMsg(strErr)
                Else
                    If IsCmd_ExecuteStart Then
                        MsgBox("Import of CSV file is completed.", MsgBoxStyle.Information, GC_ExeTitle)
                        IsCmd_ExecuteStart = False
                    End If
                End If

                'MEQNET対応 Add.sta 2013/12/04
            End If


            'MEQNET対応 Add.end 2013/12/04

            DisConnectKarteMdb()
            DisConnectDb()

            Output_LocalLogInvestigation("Stop asynchronous process.")

        Catch ex As Exception
            Output_LocalLogInvestigation("Asynchronous process error(Worker_DoWork)")
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            DisConnectKarteMdb()                        'この関数(スレッドProc)はForm画面で起動しているため、エラー発生時は切断して強制終了する
            DisConnectDb()                              'この関数(スレッドProc)はForm画面で起動しているため、エラー発生時は切断して強制終了する
            ' Rethrowing lets BackgroundWorker capture the exception and pass it to
            ' Worker_RunWorkerCompleted as e.Error.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends, whether it returned or threw. Resetting both flags
    ''' here covers every exit path of DoWork.
    ''' </summary>
    Private Sub Worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles Worker.RunWorkerCompleted

        If e.Error IsNot Nothing Then
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & e.Error.Message)
            Output_LocalLogInvestigation("Asynchronous process error(Worker_RunWorkerCompleted):" & e.Error.Message)
        Else
            Output_LocalLogInvestigation("Asynchronous process is completed.(Worker_RunWorkerCompleted)")
        End If

        IsCmd_ExecuteStart = False
        isDoWork = False
    End Sub

    ''' <summary>
    ''' Refused while an import is running and when mstrTableName is MC_EASCKJ_EATBKJ. Otherwise it
    ''' asks the user, with No as default, and empties the configured table.
    ''' </summary>
    Private Sub btnDelPatient_Click(sender As Object, e As EventArgs) Handles btnDelPatient.Click

        '非同期処理が行われている場合はInsert処理を行わない
        If IsBusyWorker(btnDelPatient.Text) = False Then
            Exit Sub
        End If

        If Me.mstrTableName = Frm_PatientImport.MC_EASCKJ_EATBKJ Then
            MsgBox("Patient information cannot be deleted when referring to EASCKJ_EATBKJ.", MsgBoxStyle.Information, GC_ExeTitle)
            Exit Sub
        End If

        'Yes ... 実行、No ... 終了
        If MsgBoxResult.Yes = MsgBox("Are you sure to delete all patient information?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, GC_ExeTitle) Then

            Dim blnUserResult As Boolean
            blnUserResult = DeleteKartePatientData()

            If blnUserResult = True Then
                MsgBox("Patient information is all deleted.", MsgBoxStyle.Information, GC_ExeTitle)
            Else
                MsgBox("Unable to delete patient information.", MsgBoxStyle.Exclamation, GC_ExeTitle)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, with No as default, then empties MC_INF_MEAS_USER through
    ''' DeleteKarteUserData, which returns True on success.
    ''' </summary>
    Private Sub btnDelUser_Click(sender As Object, e As EventArgs) Handles btnDelUser.Click
        'Yes ... 実行、No ... 終了
        If MsgBoxResult.Yes = MsgBox("Are you sure to delete all HCP information?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, GC_ExeTitle) Then

            Dim blnUserResult As Boolean
            blnUserResult = DeleteKarteUserData()

            If blnUserResult = True Then
                MsgBox("HCP information is all deleted.", MsgBoxStyle.Information, GC_ExeTitle)
            Else
                MsgBox("Unable to delete HCP information.", MsgBoxStyle.Exclamation, GC_ExeTitle)
            End If


        End If
    End Sub
#End Region

#Region "ConnectDB"

    ''' <summary>
    ''' Creates and connects _dbMdb only when it is Nothing, using mstrMdb and the record from
    ''' GetInfkarteOptionRec. Errors are logged and rethrown so the catch in Worker_DoWork closes
    ''' both connections.
    ''' </summary>
    Private Sub ConnectKarteMdb()

        Try
            If _dbMdb Is Nothing Then
                _dbMdb = New DBCommonKarte
                _dbMdb.SetMdb(Me.mstrMdb)

                _dbMdb.Connect(GetInfkarteOptionRec())
            End If

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Throw ex                                                        'この関数(スレッドProc)内で起動しているため、エラー発生時はThrowする
        End Try

    End Sub

    ''' <summary>
    ''' Connects only when _dbSS is Nothing, so repeated calls reuse the connection.
    ''' </summary>
    Private Sub ConnectDb()
        Try
            If _dbSS Is Nothing Then
                _dbSS = New DBCommon

                _dbSS.SetMdb("")
                _dbSS.Connect()
            End If

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Throw ex                                                        'この関数(スレッドProc)はForm画面で起動しているため、エラー発生時はThrowする
        End Try
    End Sub

    ''' <summary>
    ''' Clears _dbMdb after disconnecting so the next ConnectKarteMdb builds a new object. If
    ''' Disconnect throws, the field keeps the old object.
    ''' </summary>
    Private Sub DisConnectKarteMdb()

        Try

            If _dbMdb IsNot Nothing Then
                _dbMdb.Disconnect()
            End If

            _dbMdb = Nothing


        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Throw ex                                                        'この関数(スレッドProc)はForm画面で起動しているため、エラー発生時はThrowする
        End Try

    End Sub
    ''' <summary>
    ''' Same steps as DisConnectKarteMdb, for _dbSS. Setting the field to Nothing is what lets
    ''' ConnectDb open a new connection later.
    ''' </summary>
    Private Sub DisConnectDb()

        Try

            If _dbSS IsNot Nothing Then
                _dbSS.Disconnect()
            End If

            _dbSS = Nothing


        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Throw ex                                                        'この関数(スレッドProc)はForm画面で起動しているため、エラー発生時はThrowする
        End Try

    End Sub

#End Region

#Region "Optimzation"

    ''' <summary>
    ''' Compacts the Access file in three steps. It copies the live database to
    ''' CompactedPIBackup.mdb, compacts that copy into CompactedPI.mdb, then copies the result over
    ''' the original and deletes CompactedPI.mdb. The uncompacted backup stays beside the database
    ''' until the next run removes it. Progress and errors go to the warn log.
    ''' </summary>
    Private Function DataBaseCompact(prmMainDbPath As String) As Boolean
        '戻り値
        Dim rtFlag As Boolean = False
        mIsStartOptimization = True
        Output_LocalWarnLogMsg("Start optimization process.")
        '引数の判定
        If prmMainDbPath Is Nothing OrElse prmMainDbPath = String.Empty Then
            Output_LocalWarnLogMsg("パスが空白またはNothingのため起動中止" & prmMainDbPath)
            Return rtFlag
        End If


        ' Both work files sit in the database's own folder. Leftovers from a previous run are
        ' removed first.
        Dim filePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(prmMainDbPath), "CompactedPI.mdb")        'マスターと同じ場所で一つ起動
        Dim filePath2 As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(prmMainDbPath), "CompactedPIBackup.mdb")  'マスターと同じ場所で一つ起動

        ' Each delete has its own Try, so a locked leftover is only logged. If the backup copy is
        ' left over, the File.Copy below, which does not overwrite, then fails and the run returns
        ' False.
        Try
            If IO.File.Exists(filePath) Then            '前回の一時ファイル消して
                IO.File.Delete(filePath)
            End If
        Catch ex As Exception
            'ファイルの削除に失敗する場合
            Output_LocalWarnLogMsg("Delete the previous MDB file(File.Delete(" + filePath + ")) msg=" + ex.Message)
        End Try
        Try
            If IO.File.Exists(filePath2) Then          'データベースのバックアップファイル（Compact前は圧縮が掛からないのでサイズ大）を削除
                IO.File.Delete(filePath2)
            End If
        Catch ex As Exception
            'ファイルの削除に失敗する場合
            Output_LocalWarnLogMsg("Delete the previous MDB file(work file)(File.Delete(" + filePath2 + ")) msg=" + ex.Message)
        End Try


        Try
            ' ファイルをコピー
            IO.File.Copy(prmMainDbPath, filePath2)

            '22:55 2015/08/05(古いバージョンのJRO「System.Runtime.InteropServices.COMException PROGID:'JRO.JetEngine' と CLSID:'{18343062-7F31-46E0-9314-A4A19432CE69}' によって示されるコンポーネントが見つかりませんでした」対応)
            'JRO.JetEngineの呼び出し方変更
            ' The class JRO.JetEngine carries the CLSID DE88C160-FF2C-11D1-BB6F-00C04FAE22DA and is made
            ' directly: by CLSID Mono gives System.__ComObject, whose activation aborts the runtime.
            Dim Jro As New JRO.JetEngine

            ' Jet 4.0 OLE DB provider for .mdb files, shared by both connection strings.
            Dim prov As String = "Provider=Microsoft.Jet.OLEDB.4.0;"

            'パスワードの設定があればパスワード文字列を作成しておく
            Dim pass As String = DBCommon.GetPassWordString() 'パスワード

            Dim con As String     'コネクションストリング
            Dim conc As String    'コネクションストリング

            ' conc names the source (the backup copy) and con names the destination for
            ' CompactDatabase.
            conc = prov & "Data Source=" & filePath2
            con = prov & "Data Source=" & filePath

            'データベースにパスワードがあるかを確認しCompactする時となる
            If DBCommon.ChekcPasswordDB(conc) Then
                conc += DBCommon.GetPassWordString()      'パスワード
                con += DBCommon.GetPassWordString()       'パスワード
            End If

            ' Compacts from the copy, so the live file is untouched until the compacted result is
            ' copied over it with overwrite True.
            Jro.CompactDatabase(conc, con)
            ' ファイルをコピー
            IO.File.Copy(filePath, prmMainDbPath, True)

            ' Only the compacted work file is removed here. The backup copy is kept.
            IO.File.Delete(filePath)

            Output_LocalWarnLogMsg("End optimization process.")
            mIsStartOptimization = False
            rtFlag = True

        Catch ex As Exception

            ' Depending on which step failed, the original is either unchanged or already
            ' replaced. The failure is written to both the warn log and the main log.
            Output_LocalWarnLogMsg("Unable to process optimization.")

            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            mIsStartOptimization = False
            rtFlag = False
        End Try

        Return rtFlag

    End Function

    ''' <summary>
    ''' Checks run in order: Access only (mstrKnjDyType "1" is rejected), no import running,
    ''' database file present, no optimization in progress, then user confirmation with No as
    ''' default.
    ''' </summary>
    Private Sub btnOptimization_Click(sender As Object, e As EventArgs) Handles btnOptimization.Click
        Dim strTitle As String = btnOptimization.Text

        If mstrKnjDyType = "1" Then
            MsgBox("Optimization is valid for Access only.", MsgBoxStyle.Exclamation, GC_ExeTitle)
            Exit Sub
        End If

        '非同期処理が行われている場合はInsert処理を行わない
        If IsBusyWorker(strTitle) = False Then
            Exit Sub
        End If

        If System.IO.File.Exists(mstrDBPath) = False Then
            MsgBox("Database file does not exist. Stop startup:" & mstrDBPath, MsgBoxStyle.Exclamation, GC_ExeTitle)
            Exit Sub
        End If
        If mIsStartOptimization Then
            MsgBox("Optimization is processing. Stop startup.", MsgBoxStyle.Exclamation, GC_ExeTitle)
            Exit Sub
        End If

        'Yes ... 実行、No ... 終了
        If MsgBoxResult.Yes = MsgBox("Are you sure to " & strTitle & "?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, GC_ExeTitle) Then

            ' File.Exists returns False for a Nothing or empty path, so this case has already been
            ' stopped by the existence check above.
            If mstrDBPath Is Nothing OrElse mstrDBPath = String.Empty Then
                MsgBox("DB pass is blank or Nothing. Stop startup." & mstrDBPath, MsgBoxStyle.Exclamation, GC_ExeTitle)
                Exit Sub
            End If

            ' Runs on the UI thread, so the form does not respond until the compaction and file
            ' copies finish.
            If DataBaseCompact(mstrDBPath) Then
                MsgBox(strTitle & " succeeded", MsgBoxStyle.Information, GC_ExeTitle)
            Else
                MsgBox(strTitle & " error", MsgBoxStyle.Exclamation, GC_ExeTitle)
            End If


        End If
    End Sub

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Returns True when the worker is idle, meaning the caller may proceed. When busy, it shows a
    ''' message naming prmProc and returns False. If the IsBusy check itself throws, the error is
    ''' logged and False is returned.
    ''' </summary>
    Private Function IsBusyWorker(prmProc As String) As Boolean

        Dim rnVal As Boolean = False

        'BackgroundWorkerの中身が動いていればFalseを返して処理中止
        Try
            If Me.Worker.IsBusy Then
                MsgBox("Import is processing. " & prmProc & " cannot be executed." & vbCrLf & "Please try again later.", MsgBoxStyle.Exclamation, GC_ExeTitle)

                Return rnVal
            End If

            rnVal = True

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
        End Try

        IsBusyWorker = rnVal

    End Function

    ''' <summary>
    ''' Uses its own DBCommonKarte, connected with GetInfkarteOptionRec2, rather than the shared
    ''' _dbMdb, and pauses Timer1 for the duration. Finally restarts the timer and disconnects on
    ''' both success and failure.
    ''' </summary>
    Private Function DeleteKartePatientData() As Boolean

        Dim strSQL As String = String.Empty

        Dim funDBKarte As DBCommonKarte
        funDBKarte = New DBCommonKarte

        Try
            Me.Timer1.Stop()

            funDBKarte.SetMdb(mstrMdb)
            funDBKarte.Connect(GetInfkarteOptionRec2())
            funDBKarte.BeginTransaction()

            ' One statement removes every row of the configured table inside the transaction, so a
            ' failure rolls back to the full table.
            strSQL = "DELETE FROM " & Me.mstrTableName
            funDBKarte.ExecuteSQL(strSQL, False)

            funDBKarte.CommitTransaction()

            Return True
        Catch ex As Exception
            funDBKarte.RollbackTransaction()

            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Return False
        Finally
            ' Timer1 is started here whether or not it was running before the call.
            Timer1.Start()
            If Not funDBKarte Is Nothing Then
                funDBKarte.Disconnect()
            End If
            funDBKarte = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Same sequence as DeleteKartePatientData, but the target is always MC_INF_MEAS_USER.
    ''' </summary>
    Private Function DeleteKarteUserData() As Boolean

        Dim strSQL As String = String.Empty

        Dim funDBKarte As DBCommonKarte
        funDBKarte = New DBCommonKarte

        Try
            Me.Timer1.Stop()

            funDBKarte.SetMdb(mstrMdb)
            funDBKarte.Connect(GetInfkarteOptionRec2())
            funDBKarte.BeginTransaction()

            strSQL = "DELETE FROM " & MC_INF_MEAS_USER
            funDBKarte.ExecuteSQL(strSQL, False)

            funDBKarte.CommitTransaction()

            Return True
        Catch ex As Exception
            funDBKarte.RollbackTransaction()

            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Return False
        Finally
            Timer1.Start()
            If Not funDBKarte Is Nothing Then
                funDBKarte.Disconnect()
            End If
            funDBKarte = Nothing
        End Try

    End Function
#End Region

#Region "SelectDB"

    ''' <summary>
    ''' Loads mstrOmronLink and mstrPatientInfoLink from the first INF_MASTER row, and Worker_DoWork
    ''' uses them to decide whether and how to import. An empty table makes Rows(0) throw, which
    ''' lands in the Catch.
    ''' </summary>
    Public Function SelectInfMasterData(ByRef strError As String) As Boolean

        Dim strSQL As String = String.Empty

        Try
            Call ConnectDb()

            'INF_MASTERのDataTableを取得
            strSQL = " SELECT * FROM INF_MASTER"

            ' NullConvert turns a DBNull column into "", so a missing flag compares as not "1".
            ' The query runs once per column read.
            Me.mstrOmronLink = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0).Item("OMRON_SC_SYSTEM"))
            Me.mstrPatientInfoLink = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0).Item("PATIENT_INFO_LINK"))

            Return True

        Catch ex As Exception
            strError = "SelectInfMasterData err. ConnStr=" & _dbSS.GetConnectionString() & " msg=" & ex.Message

            strError = ex.Message

            'ロックコンフリクトエラーは追い払う
            If Not DBCommon.IsDBConnect(_dbSS) Then
                Output_LocalLogMsg(strError)
                Return True
            End If

            Output_LocalLogMsg(strError)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Loads mstrMdb, mstrTableName and mstrKnjDyType from the INF_KARTE_OPTION row whose TERM_ID
    ''' equals this computer's name. With no such row, strError names the computer and False is
    ''' returned. mstrKnjDyType "1" later blocks optimization.
    ''' </summary>
    Public Function SelectInfKarteOptionData(ByRef strError As String) As Boolean

        Dim strSQL As String = String.Empty

        Try
            Call ConnectDb()

            'INF_KARTE_OPTIONのDataTableを取得
            strSQL = "SELECT * FROM INF_KARTE_OPTION WHERE TERM_ID='" & System.Environment.MachineName & "'"

            ' The row-count test and each column read rerun the query, so four queries in total
            ' when a row exists.
            If _dbSS.GetDataTable(strSQL, False).Rows.Count > 0 Then
                Me.mstrMdb = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0).Item("KNJ_DBPATH"))
                Me.mstrTableName = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0).Item("KNJ_TBL_NAME"))
                Me.mstrKnjDyType = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0).Item("KNJ_DBTYPE"))
            Else
                strError = "Computer name" & Space(1) & System.Environment.MachineName
                Return False
            End If

            Return True

        Catch ex As Exception

            strError = "SelectInfKarteOptionData err. msg=" & ex.Message

            'ロックコンフリクトエラーは追い払う
            If Not DBCommon.IsDBConnect(_dbSS) Then
                Output_LocalLogMsg(strError)
                Return True
            End If

            Output_LocalLogMsg(strError)

            Return False

        End Try

    End Function

#End Region

End Class
