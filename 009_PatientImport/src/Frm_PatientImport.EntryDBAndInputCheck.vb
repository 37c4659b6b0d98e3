' Imports patient records in batches. Each index file in the index folder is paired with a
' same-named CSV in the data folder. Each CSV row is loaded into the shared P_PatientKarte record,
' checked and corrected by CheckInputData, copied into G_PatientInf, and written inside paired
' transactions on the _dbSS and _dbMdb connections. Both files are then moved to OK or NG folders,
' and a line is appended to a daily log. EntryDB sets mstrNow before any row is validated, because
' CheckInputData uses it as the replacement last-access time. The timer buttons start and stop
' Timer1 and switch which settings controls are enabled.
Imports System.Text
Imports System.IO

Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

#Region "■フィールド"

#Region "【定数定義】"

#End Region

#Region "【変数定義】"

    'ShosinDateとMiDateTimeに設定する現在日付


#End Region

#End Region

#Region "■Tableに登録"

    ''' <summary>
    ''' Table への登録
    ''' </summary>
    ''' <param name="strErrorMsg"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EntryDB(ByRef strErrorMsg As String, Optional ByRef e As System.ComponentModel.DoWorkEventArgs = Nothing) As Boolean
        Dim fncRtn As Boolean = False
        Dim strFileNmWithoutExt As String = String.Empty
        Dim strErrorMsgFile As String = String.Empty
        ' Set ByRef by GetKartePatientDataByDataTable. It chooses between updating an existing
        ' karte patient row and inserting a new one.
        Dim blnUpdate As Boolean = False
        ' File-level failure flag, reset for each index file. Any row that sets it sends both the
        ' index file and the CSV to the NG folders.
        Dim blnNG As Boolean = False
        ' Row-level flag, reset at the top of each CSV line. If validation sets it, the row skips
        ' all database work. After the writes, it chooses rollback over commit.
        Dim blnDBError As Boolean = False
        ' Keeps the current index path so the outer Catch can still move that file to the NG
        ' folder.
        Dim strIdxPath As String = String.Empty
        Dim dtPt As DataTable = Nothing
        Dim intCountPt As Integer = 0
        ' True only while both transactions are open, so the outer Catch rolls back only when
        ' there is something to roll back.
        Dim blnBeginTran As Boolean = False
        ' Marks that the NG log was already written for the current file, so the outer Catch does
        ' not write a second entry.
        Dim blnErr As Boolean = False
        ' Highest line index of the current CSV (line count minus one). It is set to -1 when the
        ' CSV is missing, so the logged count comes out as 0.
        Dim MaxCount As Double = 0

        Try

            'index中にファイルがない場合は、おわり
            If My.Computer.FileSystem.GetFiles(mstrIndex).Count = 0 Then
                fncRtn = True
                Exit Try
            End If
            'indexの中にファイルがある場合
            'サービス状態をチェックする
            Using objDbCheck As New DBCheck
                ' The service status is queried only when the check is switched on. A stopped
                ' service sets _IsProcessEnd and ends the run as a success without touching any
                ' files.
                If objDbCheck.IsDBCheckOn = True Then
                    Dim ret As Boolean = objDbCheck.IsDBStatusOn
                    If ret = False Then
                        '停止状態ならおわり
                        _IsProcessEnd = True
                        fncRtn = True
                        Exit Try
                    End If
                End If
            End Using

            'DB接続できなかった場合
            If Common.DBCommon.IsDBConnect(_dbSS) = False OrElse Common.DBCommonKarte.IsDBConnect(_dbMdb) = False Then
                Output_LocalWarnLogMsg("DB is not connected. Stop file information registry process.")
                fncRtn = True
                Exit Try
            End If
            '起動状態なら処理を行う
            Output_LocalWarnLogMsg("Start registry")

            '処理開始時に日付設定
            mstrNow = Format(Now, MC_YYYYMMDDHHMMSS14)

            '入院時削除処理
            DeletePatientInfoNoDataHinkai()

            'ゼロ埋め情報取得
            If SelectZeroInfMasterData(strErrorMsgFile) = False Then
                'データ取得に失敗
                strErrorMsgFile = "Unable to obtain ID zero padding information. Zero padding is not executed."
                Output_LocalLogMsg(strErrorMsgFile)
            End If

            'indexの中にあるファイル数分ループ
            For Each FileName As String In My.Computer.FileSystem.GetFiles(mstrIndex)
                strErrorMsgFile = String.Empty
                blnNG = False
                strIdxPath = FileName
                blnErr = False
                'indexファイルのファイル名を取得(拡張子は取り除いて取得)
                strFileNmWithoutExt = Path.GetFileNameWithoutExtension(FileName)

                ' Ensures the data folder ends in a backslash so that plain concatenation forms a
                ' valid path. The field itself is changed, so this happens only once.
                If Strings.Right(mstrData, 1) <> "\" Then
                    mstrData = mstrData & "\"
                End If

                ' Optional pause before reading each CSV. Thread.Sleep takes milliseconds.
                If mCheckCsvWaitSec > 0 Then
                    System.Threading.Thread.Sleep(mCheckCsvWaitSec)
                End If
                If My.Computer.FileSystem.FileExists(mstrData & strFileNmWithoutExt & MC_EXT_CSV) = True Then
                    ' The whole CSV is read into memory as UTF-8, one array element per line.
                    Dim d As New System.Text.UTF8Encoding(False)
                    Dim Line() As String = IO.File.ReadAllLines(mstrData & strFileNmWithoutExt & MC_EXT_CSV, d)

                    Dim lineCount As Integer = 0
                    Dim Counter As Integer
                    ' UBound of the line array. For example, a three-line file gives 2, so Counter
                    ' runs 0 to 2. An empty file gives -1, and the row loop does not run.
                    MaxCount = UBound(Line)

                    ' Reset for each file. A file with more lines than MC_SPEEDUP_COUNT+1 preloads
                    ' all karte and inf patient rows into DataTables, so the existence check can
                    ' search memory. Preloading also turns off the discharge deletion further
                    ' down.
                    Me._IsUseDataTable = False

                    '指定したファイル件数を超える場合、
                    '患者情報一致チェックの高速化を行う
                    If MaxCount > MC_SPEEDUP_COUNT Then
                        Output_LocalWarnLogMsg("Process speeding-up...")
                        Me._IsUseDataTable = True

                        ' A failed preload marks the file NG, but its rows are still processed.
                        If SelectKartePatientDataAll(strErrorMsgFile) = False Then
                            blnDBError = True
                            blnNG = True
                        End If
                        If SelectInfPatientDataAll(strErrorMsgFile) = False Then
                            blnDBError = True
                            blnNG = True
                        End If

                    End If

                    For Counter = 0 To MaxCount
                        blnDBError = False
                        ' Plain comma split with no quote handling. A field that contains a comma
                        ' shifts every later column.
                        Dim Item() As String = Split(Line(Counter), ",")

                        ' A short row is logged and gets its own NG log entry. It does not set
                        ' blnNG, so the file can still be moved to the OK folder.
                        If Item.Length() < MC_CSV_SPLIT_CNT Then
                            strErrorMsgFile = "File layout is invalid." & Space(1) & Line(Counter)
                            Output_LocalLogMsg(strErrorMsgFile & " FILE:" & strFileNmWithoutExt & "")
                            OutputNGLog(strFileNmWithoutExt)
                        Else

                            'CSVのデータをセットする
                            Call S_Clear_KartePatient()
                            With P_PatientKarte
                                .ID = GetRepStrSplit(Item, CsvLayoutOmron.PatientID)

                                'ゼロ埋め（IDの左側をゼロで埋める）
                                If .ID <> String.Empty Then .ID = .ID.PadLeft(mintIdMaxLenZeroPadding, "0"c)

                                ' NameKana and NM are both filled from the kanji name column.
                                .NameKana = GetRepStrSplit(Item, CsvLayoutOmron.PatientNmKanji)
                                .NM = GetRepStrSplit(Item, CsvLayoutOmron.PatientNmKanji)
                                .Birthday = GetRepStrSplit(Item, CsvLayoutOmron.BirthDay)
                                .Seibetsu = GetRepStrSplit(Item, CsvLayoutOmron.Sex)
                                .Nyuin_Date = GetRepStrSplit(Item, CsvLayoutOmron.EnterDate)
                                .Taiin_Date = GetRepStrSplit(Item, CsvLayoutOmron.LeaveDate)
                                .Byoto_Cd = GetRepStrSplit(Item, CsvLayoutOmron.Ward)

                                '部屋番号
                                'どちらかが空の場合は区切りなしで連結する
                                If GetRepStrSplit(Item, CsvLayoutOmron.RoomNo) = String.Empty OrElse GetRepStrSplit(Item, CsvLayoutOmron.BedNo) = String.Empty Then
                                    .Room_No = GetRepStrSplit(Item, CsvLayoutOmron.RoomNo) & GetRepStrSplit(Item, CsvLayoutOmron.BedNo)
                                Else
                                    If Len(GetRepStrSplit(Item, CsvLayoutOmron.RoomNo) & GetRepStrSplit(Item, CsvLayoutOmron.BedNo)) = MC_MAXLEN_ROOM Then
                                        .Room_No = GetRepStrSplit(Item, CsvLayoutOmron.RoomNo) & GetRepStrSplit(Item, CsvLayoutOmron.BedNo)
                                    Else
                                        .Room_No = GetRepStrSplit(Item, CsvLayoutOmron.RoomNo) & "-" & GetRepStrSplit(Item, CsvLayoutOmron.BedNo)
                                    End If
                                End If

                                '更新時間
                                '变更数据的操作时间（CSV最终访问时间）
                                .Last_Access_Datetime = GetRepStrSplit(Item, CsvLayoutOmron.Last_Access_DateTime)
                            End With

                            'データレイアウトのチェック
                            If CheckInputData(strErrorMsgFile, strFileNmWithoutExt) = False Then
                                blnNG = True
                                blnDBError = True
                            End If


                            ' Copied after validation so the corrected values reach the inf table
                            ' as well: cleared dates and the replaced last-access time.
                            With G_PatientInf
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

                            ' Rows that failed validation get no database work and open no
                            ' transaction.
                            If blnDBError = False Then

                                'データの存在確認
                                If GetKartePatientDataByDataTable(strErrorMsgFile, blnUpdate, P_PatientKarte.ID, strFileNmWithoutExt) = False Then
                                    blnNG = True
                                Else

                                    'トランザクション開始
                                    Me._dbSS.BeginTransaction()
                                    Me._dbMdb.BeginTransaction()
                                    blnBeginTran = True

                                    'データ更新
                                    If blnUpdate = True Then
                                        If UpdateKarte_PatientData(strErrorMsgFile, strFileNmWithoutExt) = False Then
                                            blnNG = True
                                            blnDBError = True
                                        End If 'UpdateKarte_PatientData = False
                                        'データ登録
                                    Else
                                        If InsertKarte_PatientData(strErrorMsgFile, strFileNmWithoutExt) = False Then
                                            blnNG = True
                                            blnDBError = True
                                        End If 'InsertKarte_PatientData = False
                                    End If 'blnUpdate = True

                                    ' Only in registration mode does each row also get an insert
                                    ' into the inf patient table, before the inf update.
                                    If mblnRegistMode Then
                                        '入院時患者情報登録
                                        If InsertInf_PatientData(strErrorMsgFile) = False Then
                                            blnNG = True
                                            blnDBError = True
                                        End If
                                    End If 'mblnRegistMode

                                    '入院時患者情報更新処理
                                    If UpdateInfPatientData(strErrorMsgFile, strFileNmWithoutExt) = False Then
                                        blnNG = True
                                        blnDBError = True
                                    End If

                                    '退院日が設定されている患者の入院時患者情報を削除
                                    '(データテーブルを参照している場合は行わない)
                                    If Me._IsUseDataTable = False Then
                                        If mblnNonDataPatientDelete = True Then
                                            If G_PatientInf.Taiin_Date = String.Empty Then
                                                ' なにもしない
                                            Else
                                                If DeletePatientData(strErrorMsgFile) = False Then
                                                    '削除でエラーが発生した場合
                                                    blnNG = True
                                                    blnDBError = True
                                                End If 'DeletePatientData = False
                                                '退院日時が入っている場合削除ログに記載
                                                AddDeleteInfoLog(G_PatientInf.ID, G_PatientInf.Taiin_Date)
                                            End If
                                        End If
                                    End If

                                    ' Any failed write rolls back both connections. Otherwise both
                                    ' commit, Mdb first and then SS.
                                    If blnDBError = True Then
                                        ' DBエラーが設定されている場合、中止してロールバック
                                        Me._dbMdb.RollbackTransaction()
                                        Me._dbSS.RollbackTransaction()
                                        blnBeginTran = False
                                    Else
                                        ' DBエラーが設定されていない場合、終了してコミット
                                        Me._dbMdb.CommitTransaction()
                                        Me._dbSS.CommitTransaction()
                                        blnBeginTran = False
                                    End If
                                End If 'GetKartePatientDataByDataTable = False
                            End If 'blnDBError = False
                        End If 'Item.Length < MC_CSV_SPLIT_CNT

                        '件数出力
                        If ((Counter) + 1) Mod 10000 = 0 Then
                            Output_LocalWarnLogMsg("Number of process:" & Space(1) & CStr(Counter + 1) & " FILE:" & strFileNmWithoutExt)
                        End If
                    Next 'Counter = 0 To MaxCount

                    ' One bad row sends the whole index/CSV pair to the NG folders. A clean file
                    ' goes to the OK folders and gets a line in the daily OK log.
                    If blnNG Then
                        'I/Fファイル移動
                        Call MoveFile(FileName, mstrIndex_NG & strFileNmWithoutExt & MC_EXT_IDX)
                        Call MoveFile(mstrData & strFileNmWithoutExt & MC_EXT_CSV, mstrData_NG & strFileNmWithoutExt & MC_EXT_CSV)
                        'エラーログ
                        Call OutputNGLog(strFileNmWithoutExt)
                        blnErr = True
                    Else
                        '正常に処理されたらファイル移動
                        Call MoveFile(FileName, mstrIndex_OK & strFileNmWithoutExt & MC_EXT_IDX)
                        Call MoveFile(mstrData & strFileNmWithoutExt & MC_EXT_CSV, mstrData_OK & strFileNmWithoutExt & MC_EXT_CSV)
                        '正常ログ
                        strErrorMsgFile = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" & Space(1) & "FILE:" & strFileNmWithoutExt & ".csv" & vbNewLine
                        ' Appends to a daily file named from the OK log folder, the prefix and the
                        ' current date. WriteAllText with append True creates the file if it is
                        ' missing.
                        Call My.Computer.FileSystem.WriteAllText((mstrLog_OK & mstrLogTopChar & "_" & Format(Now, MC_YYYYMMDD) & "_R_OK.log"), strErrorMsgFile, True)
                    End If
                Else 'If My.Computer.FileSystem.FileExists(mstrData & strFileNmWithoutExt & MC_EXT_CSV) = True
                    ' An index file with no CSV still counts as handled and is moved to the OK
                    ' folder. The logged count is 0.
                    MaxCount = -1
                    'INDEXファイルのみの場合もファイル移動
                    Call MoveFile(FileName, mstrIndex_OK & strFileNmWithoutExt & MC_EXT_IDX)

                    Call Output_LocalLogMsg("Only INDEX file exists. FILE:" & strFileNmWithoutExt & MC_EXT_IDX)

                End If 'If My.Computer.FileSystem.FileExists(mstrData & strFileNmWithoutExt & MC_EXT_CSV) = True
                '処理ファイルとレコード件数を出力する
                Output_LocalWarnLogMsg("Number of process:" & Space(1) & CStr(MaxCount + 1) & " FILE:" & strFileNmWithoutExt)

                ' Cancellation is checked only after a file has been fully processed and moved.
                ' This line dereferences e, so callers that can cancel Worker must pass it. The
                ' result is False.
                If Worker.CancellationPending = True Then
                    e.Cancel = True
                    Output_LocalLogInvestigation("Stop cancellation of asynchronous process.")
                    Output_LocalLogInvestigation("Worker.IsBusy:" & Worker.IsBusy)
                    fncRtn = False
                    Exit Try
                End If

            Next 'FileName In My.Computer.FileSystem.GetFiles(mstrIndex)


            ' Runs once after all files, and only when the discharge-deletion option is on.
            If mblnNonDataPatientDelete = True Then
                '削除情報ログの削除
                DelDeleteInfoLog()
            End If

            fncRtn = True

            ' Releases the preloaded tables. A failure here is only logged and does not change the
            ' True result.
            Try
                'DBから一括取得したレコードをメモリ開放
                If Me._IsUseDataTable = True Then
                    If IsNothing(P_dtPatientKarteAll) = False Then
                        P_dtPatientKarteAll.Clear()
                        P_dtPatientKarteAll = Nothing
                    End If
                    If IsNothing(P_dtPatientInfAll) = False Then
                        P_dtPatientInfAll.Clear()
                        P_dtPatientInfAll = Nothing
                    End If
                End If
            Catch ex As Exception
                Call Output_LocalLogMsg("Error occurred during patient information memory clear process." & ex.Message)
            End Try

            '登録処理終了
            Output_LocalWarnLogMsg("End of registry")
        Catch ex As Exception
            ' Failure path for an exception anywhere in the run. It releases the tables, reports
            ' the message, writes the NG log if not already written, rolls back any open
            ' transaction, and moves the current file pair to NG.
            Output_LocalWarnLogMsg("Unable to register")

            Try
                'DBから一括取得したレコードをメモリ開放
                If Me._IsUseDataTable = True Then
                    If IsNothing(P_dtPatientKarteAll) = False Then
                        P_dtPatientKarteAll.Clear()
                        P_dtPatientKarteAll = Nothing
                    End If
                    If IsNothing(P_dtPatientInfAll) = False Then
                        P_dtPatientInfAll.Clear()
                        P_dtPatientInfAll = Nothing
                    End If
                End If
            Catch ex2 As Exception
                Call Output_LocalLogMsg("Error occurred during patient information memory clear process (2). " & ex2.Message)
            End Try

            ' strErrorMsg is filled only on this path. It names the file being processed when the
            ' exception occurred.
            strErrorMsg = ex.Message & " FILE:" & strFileNmWithoutExt
            'エラーログが未出力の場合は出力
            If blnErr = False Then
                OutputNGLog(strFileNmWithoutExt)
            End If
            'エラーの場合はロールバック
            If blnBeginTran = True Then
                Me._dbMdb.RollbackTransaction()
                Me._dbSS.RollbackTransaction()
            End If
            'I/Fファイル移動
            Call MoveFile(strIdxPath, mstrIndex_NG & strFileNmWithoutExt & MC_EXT_IDX)
            Call MoveFile(mstrData & strFileNmWithoutExt & MC_EXT_CSV, mstrData_NG & strFileNmWithoutExt & MC_EXT_CSV)

        End Try

        Return fncRtn
    End Function 'EntryDB

#End Region

#Region "■エラーログ(OUTPUT)"

    ''' <summary>
    ''' エラーログの出力(Output)
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <remarks></remarks>
    Private Sub OutputNGLog(ByVal strFileName As String)
        ' Appends the timestamp, the file name with ".csv" and the machine name to a daily NG log.
        ' An empty name writes nothing, and write errors are swallowed so logging can never stop
        ' the import.
        Dim strErrorMsg As String
        Try
            'ファイル名がない場合
            If strFileName = String.Empty Then
                '処理を終了する
                Exit Try
            End If
            'エラーログへの出力
            '存在しない場合は作成される
            strErrorMsg = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" & Space(1) & "FILE:" & strFileName & ".csv" & " Term:" & Environment.MachineName & vbNewLine
            Call My.Computer.FileSystem.WriteAllText((mstrLog_NG & mstrLogTopChar & "_" & Format(Now, MC_YYYYMMDD) & "_R_NG.log"), strErrorMsg, True)
        Catch ex As Exception

        End Try
    End Sub 'OutputNGLog

#End Region

#Region "■ファイル移動"

    ''' <summary>
    ''' ファイル移動
    ''' </summary>
    ''' <param name="strSourcePath"></param>
    ''' <param name="strTargetPath"></param>
    ''' <remarks></remarks>
    Private Sub MoveFile(ByVal strSourcePath As String, ByVal strTargetPath As String)
        ' Deletes an existing target first, so a file with a reused name replaces the earlier one.
        ' Errors are only logged, and the caller is not told the move failed.
        Try
            If My.Computer.FileSystem.FileExists(strTargetPath) = True Then
                My.Computer.FileSystem.DeleteFile(strTargetPath)
            End If
            My.Computer.FileSystem.MoveFile(strSourcePath, strTargetPath)
        Catch ex As System.Exception
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Exit Sub
        End Try
    End Sub

#End Region

#Region "●入力チェックエラーメッセージの生成"

    ''' <summary>
    ''' 入力値のチェック結果（NG）1行分のエラーメッセージを作成、複数行の場合は
    ''' 改行区切りしたメッセージ作成する
    ''' </summary>
    ''' <param name="strError">処理済みまでのエラーメッセージ</param>
    ''' <param name="strAddError">追加したエラーメッセージ</param>
    ''' <returns>編集したエラーメッセージを返す。</returns>
    ''' <remarks></remarks>
    Private Function GetCheckInputErrorMsg(ByVal strError As String, ByRef strAddError As String) As String
        ' Joins messages with a newline. For example, "" plus "A" gives "A", and "A" plus "B"
        ' gives "A", a newline, then "B". strAddError is ByRef but is not changed.
        If strError = String.Empty Then
            GetCheckInputErrorMsg = strAddError
        Else
            GetCheckInputErrorMsg = strError & vbNewLine & strAddError
        End If

    End Function

#End Region

#Region "●入力値は日付に変換可能かのチェック"

    ''' <summary>
    ''' 入力値は日付に変換可能かのチェック
    ''' </summary>
    ''' <param name="strDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckDateFormat(ByVal strDate As String) As Boolean
        ' An empty string counts as valid, since dates are optional. An 8-character value is
        ' treated as yyyyMMdd and rewritten as yyyy/MM/dd before IsDate. Other lengths go to
        ' IsDate unchanged, so the current culture decides whether they parse.
        Try
            '空の場合はOKとする
            If strDate = String.Empty Then
                Return True
            End If
            If strDate.Length = 8 Then
                strDate = Mid(strDate, 1, 4) & "/" & Mid(strDate, 5, 2) & "/" & Mid(strDate, 7, 2)
            End If
            If IsDate(strDate) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "●レイアウトチェック"

    ''' <summary>
    ''' 入力値のチェック
    ''' </summary>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckInputData(ByRef strError As String, ByVal strFileName As String) As Boolean
        ' Fails hard (returns False) only for a blank, too long or non-alphanumeric ID. Other
        ' problems add to strError, and invalid or future dates are cleared or replaced in
        ' P_PatientKarte. All messages are logged once at the end.
        Dim strErr As String = ""
        Dim strValue As String
        'エラーデータ文字列初期化
        strError = String.Empty
        Try
            '患者情報のチェック
            With P_PatientKarte
                ' Blank IDs are rejected here. The zero padding in EntryDB skips blank IDs, so
                ' they arrive still blank.
                If .ID = String.Empty Then
                    strError = "For the blank CSV patient ID Registration exempt"
                    Output_LocalLogMsg(strError & " FILE:[" & strFileName & "]")
                    Return False
                End If
                'IDの桁数チェック
                If Len(.ID) > mstrIdMaxLen Then
                    strError = GetCheckInputErrorMsg(strError, "CSV patient ID exceeds " & mstrIdMaxLen & "digits and is not registered.:[" & .ID & "]")
                    Output_LocalLogMsg(strError & " FILE:[" & strFileName & "]")
                    Return False
                End If
                'ID 1byte alphanumeric チェック
                If Not System.Text.RegularExpressions.Regex.IsMatch(.ID, "^[A-Za-z0-9]+$") Then
                    strError = GetCheckInputErrorMsg(strError, "CSV patient ID is not one-byte alphanumeric characters and is not registered.:[" & .ID & "]")
                    Output_LocalLogMsg(strError & " FILE:[" & strFileName & "]")
                    Return False
                End If

                strValue = " Patient ID:[" & .ID & "]"
                ' Only a message is added here. The name is not shortened by this method.
                If Len(.NM) > MC_MAXLEN_NAME Then
                    strError = GetCheckInputErrorMsg(strError, "CSV patient name exceeds " & MC_MAXLEN_NAME & "characters and is cut off for registry:[" & .NM & "]" & strValue)
                End If
                ' An unparseable birthday is cleared, so it is stored empty rather than rejected.
                If CheckDateFormat(.Birthday) = False Then
                    strError = GetCheckInputErrorMsg(strError, "CSV date of birth is invalid:[" & .Birthday & "]" & strValue)
                    .Birthday = ""
                End If
                If .Birthday <> "" Then
                    Dim strB As String = .Birthday
                    If strB.Length = 8 Then
                        strB = Mid(strB, 1, 4) & "/" & Mid(strB, 5, 2) & "/" & Mid(strB, 7, 2)
                    End If
                    Try
                        ' Both sides are formatted with the same format, so only the date part is
                        ' compared. A birthday of today passes.
                        If Format(CDate(strB), MC_YYYYMMDD) > Format(Now, MC_YYYYMMDD) Then
                            strError = GetCheckInputErrorMsg(strError, "CSV date of birth is a future date:[" & .Birthday & "]" & strValue)
                            .Birthday = ""
                        End If
                    Catch ex As Exception
                        strError = GetCheckInputErrorMsg(strError, "CSV date of birth is invalid:[" & .Birthday & "]" & strValue)
                        .Birthday = ""
                    End Try
                End If
                ' Only codes 1, 2 and 3 pass. Any other value, including blank, is logged but kept
                ' as is.
                If .Seibetsu <> "1" AndAlso .Seibetsu <> "2" AndAlso .Seibetsu <> "3" Then
                    strError = GetCheckInputErrorMsg(strError, "CSV sex is except (1:Male, 2:Female, 3:Other):[" & .Seibetsu & "]" & strValue)
                End If
                If CheckDateFormat(.Nyuin_Date) = False Then
                    strError = GetCheckInputErrorMsg(strError, "CSV admission date is invalid:[" & .Nyuin_Date & "]" & strValue)
                    .Nyuin_Date = ""
                End If
                If .Nyuin_Date <> "" Then
                    Dim strB As String = .Nyuin_Date
                    If strB.Length = 8 Then
                        strB = Mid(strB, 1, 4) & "/" & Mid(strB, 5, 2) & "/" & Mid(strB, 7, 2)
                    End If
                    Try
                        If Format(CDate(strB), MC_YYYYMMDD) > Format(Now, MC_YYYYMMDD) Then
                            strError = GetCheckInputErrorMsg(strError, "CSV admission date is a future date:[" & .Nyuin_Date & "]" & strValue)
                            .Nyuin_Date = ""
                        End If
                    Catch ex As Exception
                        strError = GetCheckInputErrorMsg(strError, "CSV admission date is invalid:[" & .Nyuin_Date & "]" & strValue)
                        .Nyuin_Date = ""
                    End Try
                End If
                ' The discharge date gets a format check only, with no future-date check.
                If CheckDateFormat(.Taiin_Date) = False Then
                    strError = GetCheckInputErrorMsg(strError, "CSV discharge date is invalid:[" & .Taiin_Date & "]" & strValue)
                    .Taiin_Date = ""
                End If
                If Len(.Byoto_Cd) > MC_MAXLEN_BYOTO Then
                    strError = GetCheckInputErrorMsg(strError, "CSV ward exceeds " & MC_MAXLEN_BYOTO & " characters and is cut off for registry:[" & .Byoto_Cd & "]" & strValue)
                End If
                If Len(.Room_No) > MC_MAXLEN_ROOM Then
                    strError = GetCheckInputErrorMsg(strError, "CSV room number + CSV bed number exceeds " & MC_MAXLEN_ROOM & " characters and is cut off for registry:[" & .Room_No & "]" & strValue)
                End If
                ' Any value that Date.Parse rejects lands in the Catch. It logs the exception text
                ' and the same replacement message, then substitutes mstrNow.
                If .Last_Access_Datetime <> String.Empty Then
                    Try
                        Dim dat As Date = Date.Parse(.Last_Access_Datetime)
                        If .Last_Access_Datetime <> "" Then
                            ' A future last-access time is compared to the second and replaced
                            ' with the run's start time.
                            If Format(CDate(.Last_Access_Datetime), MC_YYYYMMDDHHMMSS14) > Format(Now, MC_YYYYMMDDHHMMSS14) Then
                                strError = GetCheckInputErrorMsg(strError, "CSV final access date is a future date and changed to the current date:[" & .Last_Access_Datetime & "]" & strValue)
                                .Last_Access_Datetime = mstrNow
                            End If
                        End If
                    Catch ex As Exception
                        strError = GetCheckInputErrorMsg(strError, ex.Message & strValue)
                        strError = GetCheckInputErrorMsg(strError, "CSV final access date is a future date and changed to the current date:[" & .Last_Access_Datetime & "]" & strValue)
                        .Last_Access_Datetime = mstrNow
                    End Try
                End If
                '最終アクセス日時が空欄であったとき
                If .Last_Access_Datetime = String.Empty Then
                    .Last_Access_Datetime = mstrNow
                End If
            End With
            ' All soft problems for the row are logged together, followed by the file name.
            If strError <> String.Empty Then
                Output_LocalLogMsg(strError & " FILE:" & strFileName & "")
            End If
            ' True even when messages were recorded, so the row is still written with its
            ' corrected values.
            Return True

        Catch ex As System.Exception
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "■コントロールイベントメソッド"

#Region "●【ボタン押下】タイマー開始ボタン"

    ''' <summary>
    ''' 【ボタン押下】タイマー開始ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cmd_TimerSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd_TimerSet.Click
        Try
            Call Output_LocalLogInvestigation("Press start button")
            ' ChekTimerInterval validates the entered interval first. The IsNumeric test below
            ' then guards the conversion.
            If ChekTimerInterval() = False Then
                Exit Sub
            End If
            If IsNumeric(Txt_TimerInterval.Text) = True Then
                'timerをセットする
                Timer1.Enabled = False
                ' The textbox holds seconds and the timer needs milliseconds, so "30" becomes
                ' 30000. The timer is disabled before the change so it restarts cleanly with the
                ' new interval.
                Timer1.Interval = CDbl(Txt_TimerInterval.Text) * 1000
                Timer1.Enabled = True
                'setボタン部分を不可にする
                Txt_TimerInterval.Enabled = False
                Cmd_TimerStop.Enabled = True
                Cmd_TimerSet.Enabled = False
            End If
        Catch ex As System.Exception
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Exit Sub
        End Try
    End Sub

#End Region

#Region "●【ボタン押下】タイマー停止ボタン"

    ''' <summary>
    ''' 【ボタン押下】タイマー停止ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cmd_TimerStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd_TimerStop.Click
        Try
            Call Output_LocalLogInvestigation("Press stop button")
            'timerをとめる
            Timer1.Enabled = False
            'setボタン部分を可能にする
            Txt_TimerInterval.Enabled = True
            ' Stopping re-enables Save as well as the interval input, so the settings can be
            ' edited and stored again.
            Cmd_Save.Enabled = True
            Cmd_TimerSet.Enabled = True
            Cmd_TimerStop.Enabled = False
        Catch ex As System.Exception
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Exit Sub
        End Try
    End Sub

#End Region

#End Region

End Class
