' Checks the environment and loads the import settings before the patient import runs. It returns
' False at the first failure, with the reason in strErrorMsg. CheckBeforeEntryDB refuses a second
' running instance and requires both config files. It then reads the timer, ID length, log prefix
' and link data from the config and database, and picks the CSV folder by link mode. In link mode
' it calls CheckExistsDirectory to build the working subfolders under the read folder. Other
' options are read into form fields, and a key missing from PatientImport.config is added there
' with its default. isLoad marks a startup call, which changes error text and some defaults.
Imports LogLib.LogFileCtrl
Imports System.Data.OleDb

Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

#Region "メンバー"

#End Region

#Region "定数"

    '2007/05/09 測定のない退院患者 処理操作
    '2007/05/09 測定のない退院患者処理 追加 Start
    '2007/05/09 測定のない退院患者処理 追加 End

    '2007/09/25 個別対応 退院患者情報のDBからの取得 追加 Start
    '2007/09/25 個別対応 退院患者情報のDBからの取得 追加 End

#End Region

#Region "チェック処理 CheckBeforeEntryDB"

    ''' <summary>
    ''' 処理前チェック
    ''' </summary>
    ''' <param name="strErrorMsg">(OUT)エラーメッセージ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckBeforeEntryDB(ByRef strErrorMsg As String, ByVal isLoad As Boolean) As Boolean

        ' Any exception not handled inside, such as a failed string-to-number conversion below,
        ' ends up in the Catch at the bottom and makes the check fail.
        Try

            'strErrorMsg逓増用文字宣言
            Dim strErrMsg As String = String.Empty
            ' Suffix added to every fatal message below. It stays empty unless isLoad is True, so
            ' a check during a running session reports only the cause.
            Dim strErrMsgCS As String = ""
            Dim strRegistMode As String   '2007/05/08 サーバ登録モード 追加
            Dim strNonDataPatientDelete As String    '2007/05/09 測定のない退院患者処理 追加
            Dim strDeleteDayCount As String  '2007/05/09 測定のない退院患者処理 追加
            Dim strTimerCheckCount As String '2007/05/09 Timerチェック回数 追加
            '2007/05/11 片付け漏れログ出力フラグ 追加 Start
            Dim strTempCheckOutput As String
            '2007/05/11 片付け漏れログ出力フラグ 追加 End

            '2007/05/15 csv待機時間を秒で 追加 Start
            Dim strCheckCsvWaitSec As String
            '2007/05/15 csv待機時間を秒で 追加 End

            If isLoad Then
                ' On a startup call, every error message ends with this note, for example "Setting
                ' file (SMBG.config) does not exist. Stop program startup.".
                strErrMsgCS = ". Stop program startup."
            End If

            '=====2015/05/11 STARTプロセスが多重に起動されていないかチェック.
            Dim program_multiple_check As System.Diagnostics.Process() = _
                         System.Diagnostics.Process.GetProcessesByName( _
                         System.Diagnostics.Process.GetCurrentProcess().ProcessName)

            ' GetProcessesByName also returns the current process, so a count above one means
            ' another instance with the same process name is already running.
            If program_multiple_check.Length > 1 Then
                strErrorMsg = "Multiple startup is not allowed."
                Return False
            End If
            '=====2015/05/11 ENDプロセスが多重に起動されていないかチェック.

            'コンフィグファイルの存在チェック
            If Common.XML.IsExistConfig = False Then
                ' Both config files must exist before any value is read from them, because every
                ' later step reads one of them.
                strErrorMsg = "Setting file (SMBG.config) does not exist" & strErrMsgCS
                Return False
            End If

            '施設オプション情報ファイルの存在チェック
            If Common.XML.IsExistPatientImport = False Then
                strErrorMsg = "Setting file (PatientImport.config) does not exist" & strErrMsgCS
                Return False
            End If

            'PatientImport.config
            'タイマー値取得
            mstrTimer = MC_TIMER
            ' The value read here replaces the default set just above. An empty result, whether
            ' the key is missing or blank, brings the default back and logs it.
            mstrTimer = Common.XML.GetValueByPatientImport("csv", "Timer")
            If mstrTimer = String.Empty Then
                mstrTimer = MC_TIMER
                Output_LocalLogMsg("Unable to obtain timer. Use initial values." & Space(1) & "PatientImport.config/csv/Timer" & Space(1) & MC_TIMER)
            End If

            'ID最大桁数取得
            mstrIdMaxLen = MC_MAXLEN_PID
            ' Same pattern as the timer: the default is restored and logged when the key gives an
            ' empty string. The value is kept as a string and not checked as a number here.
            mstrIdMaxLen = Common.XML.GetValueByPatientImport("csv", "IdMaxLen")
            If mstrIdMaxLen = String.Empty Then
                mstrIdMaxLen = MC_MAXLEN_PID
                Output_LocalLogMsg("Unable to obtain the maximum digit number of patient ID. Use initial values." & Space(1) & "PatientImport.config/csv/IdMaxLen" & Space(1) & MC_MAXLEN_PID)
            End If

            'ログ先頭文字取得
            mstrLogTopChar = MC_LOG_TOP_CHAR
            ' Here the log line is written before the default is restored, so it names the
            ' constant MC_LOG_TOP_CHAR rather than the field.
            mstrLogTopChar = Common.XML.GetValueByPatientImport("csv", "LogTopChar")
            If mstrLogTopChar = String.Empty Then
                Output_LocalLogMsg("Unable to obtain PatientImport.config/csv/LogTopChar. Use initial values." & Space(1) & "PatientImport.config/csv/LogTopChar" & Space(1) & MC_LOG_TOP_CHAR)
                mstrLogTopChar = MC_LOG_TOP_CHAR
            End If

            ' This inner Try covers only the two lookups, so an exception in either returns its
            ' own message without the suffix or prefix used below.
            Try

                'パスと名前取得(施設オプション情報ファイルをもとにADOコネクションの開設処理)
                mstrMdb = String.Empty
                ' strErrorMsg is passed ByRef, so any detail the lookup writes there is kept and
                ' placed after the fixed prefix. mstrMdb is cleared just before this call.
                If SelectInfKarteOptionData(strErrorMsg) = False Then
                    strErrorMsg = "Patient attribute link information does not exist." & strErrMsgCS & Space(1) & strErrorMsg
                    Return False
                End If

                '==========2007/08/31====================start
                'M_MASTERテーブルの「SQL」指定のサーバ情報を取得する
                If SelectInfMasterData(strErrorMsg) = False Then
                    ' Runs only when the first lookup succeeded. Its own detail text is appended
                    ' in the same way.
                    strErrorMsg = "Unable to obtain Omron server link data." & strErrMsgCS & Space(1) & strErrorMsg
                    Return False
                End If
                '==========2007/08/31====================end

            Catch ex As Exception
                ' An exception from either lookup ends the check. Its message is returned in
                ' strErrorMsg.
                strErrorMsg = ex.Message
                Return False
            End Try

            ' Whatever mstrMdb holds after the lookups becomes the database path that is checked
            ' below.
            mstrDBPath = mstrMdb
            'If「患者情報DB」リンク指定時([patientinfolink]=1)の場合
            'PatientInfo.mdbパス情報の取得は行わない
            '===2008/01/12 DYマスタ連携指定時はチェックしない
            If mstrKnjDyType <> "1" Then
                '--------------------
                If mstrPatientInfoLink = "1" Then
                    'Start 処理前のDBファイルの存在チェック
                    If Not System.IO.File.Exists(mstrDBPath) Then
                        ' The file is required only when patient info linking is "1" and
                        ' mstrKnjDyType is not "1". In every other combination a missing file is
                        ' not checked here.
                        strErrorMsg = "Database file does not exist." & strErrMsgCS & Space(1) & mstrDBPath
                        Return False
                    End If
                End If
            End If
            'オムロンリンク時はCSVチェックがSavePathで無く,ReadPath
            If mstrOmronLink = "1" Then

                ' Link mode reads ReadPath, not SavePath. It also builds subfolders under it,
                ' while the other mode only checks that SavePath exists.
                mstrCsvSavePathOmron = Common.XML.GetValueByPatientImport("csv", "ReadPath")
                If mstrCsvSavePathOmron = String.Empty Then
                    ' An empty ReadPath is fatal. The message names the config key so the missing
                    ' setting can be found.
                    strErrorMsg = "Unable to obtain CSV import destination folder for link." & strErrMsgCS & Space(1) & "PatientImport.config/csv/ReadPath"
                    Return False
                End If

                'CSV読込先フォルダパスの存在チェック
                If My.Computer.FileSystem.DirectoryExists(mstrCsvSavePathOmron) = False Then
                    ' The read folder must already exist. Unlike the subfolders created next, it
                    ' is never created here.
                    strErrorMsg = "CSV import destination folder pass for link is invalid." & strErrMsgCS & Space(1) & mstrCsvSavePathOmron
                    Return False
                End If

                'ディレクトリの存在チェック　※存在しない場合->作成
                If CheckExistsDirectory(strErrorMsg) = False Then
                    ' The detail from CheckExistsDirectory is usually the exception message from
                    ' creating a folder, and it is placed after this prefix.
                    strErrorMsg = "CSV import destination folder pass is invalid." & strErrMsgCS & Space(1) & strErrorMsg
                    Return False
                End If

            Else

                'CSV読込先フォルダパス
                mstrCsvSavePath = Common.XML.GetValueByPatientImport("csv", "SavePath")
                If mstrCsvSavePath = String.Empty Then
                    ' Non-link mode needs SavePath set. An empty value stops the check with the
                    ' key named in the message.
                    strErrorMsg = "Unable to obtain CSV import destination folder for link." & strErrMsgCS & Space(1) & "PatientImport.config/csv/SavePath"
                    Return False
                End If

                'CSV読込先フォルダパスの存在チェック
                If My.Computer.FileSystem.DirectoryExists(mstrCsvSavePath) = False Then
                    ' Only existence is checked in non-link mode. No subfolders are created under
                    ' SavePath.
                    strErrorMsg = "CSV import destination folder pass for link is invalid." & strErrMsgCS & Space(1) & mstrCsvSavePath
                    Return False
                End If

            End If

            'Warnログ処理の追加(プロジェクトで新規) 07/05/11
            mstrWarnLog = Common.XML.GetValueByPatientImport("csv", "WarnLog")
            ' The default is applied only on a startup call. On any other call an empty value
            ' leaves mstrWarnLog as the empty string just read.
            If mstrWarnLog = String.Empty Then
                If isLoad Then
                    mstrWarnLog = MC_WARNLOG_OFF
                    Output_LocalLogMsg("Unable to obtain PatientImport.config csv/WarnLog. Use initial values.:" & mstrWarnLog)
                End If
            End If

            '処理高速化フラグオプション追加 07/07/25
            mstrOptimization = Common.XML.GetValueByPatientImport("csv", "Optimization")
            ' As with WarnLog, the off default is set only when isLoad is True.
            If mstrOptimization = String.Empty Then
                If isLoad Then
                    mstrOptimization = MC_OPTIMIZATION_OFF
                    Output_LocalLogMsg("Unable to obtain PatientImport.config csv/Optimization. Use initial values.:" & mstrOptimization)
                End If
            End If

            '処理高速化開始時間 07/07/25
            mstrOptimizationTime = Common.XML.GetValueByPatientImport("csv", "OptimizationTime")
            ' The start time falls back to its default only on startup and is not checked for
            ' format here.
            If mstrOptimizationTime = String.Empty Then
                If isLoad Then
                    mstrOptimizationTime = MC_OPTIMIZATION_TIME
                    Output_LocalLogMsg("Unable to obtain PatientImport.config csv/OptimizationTime. Use initial values.:" & mstrOptimizationTime)
                End If
            End If

            '2007/05/08 サーバ登録モード 追加 Start
            strRegistMode = String.Empty
            ' Flag options follow one rule. A value present is converted with CType, so
            ' "True"/"False" work and an unconvertible value throws to the outer Catch, failing
            ' the whole check. An empty value sets the default.
            strRegistMode = Common.XML.GetValueByPatientImport("csv", MC_REGIST_MODE)
            If strRegistMode = String.Empty Then
                mblnRegistMode = False

                ' A key that is missing is added to PatientImport.config with the default written
                ' as its value, so later reads find it. A key that is present but blank is left
                ' unchanged and only logged.
                If Common.XML.IsExistKeyPatientImport("csv", MC_REGIST_MODE) = False Then
                    Common.XML.SetKeyBySettingConfigPatientImport("csv", MC_REGIST_MODE)
                    Common.XML.SetValueBySettingConfigPatientImport("csv", MC_REGIST_MODE, mblnRegistMode)

                    Output_LocalLogMsg("Registry mode(RegistMode) does not exist. Use initial values." & Space(1) & "PatientImport.config csv/RegistMode" & ":" & mblnRegistMode)
                Else
                    Output_LocalLogMsg("Unable to obtain registry mode(RegistMode). Use initial values." & Space(1) & "PatientImport.config csv/RegistMode" & ":" & mblnRegistMode)
                End If
            Else
                ' For example, "True" gives True. A value such as "yes" raises an exception, so
                ' the check returns False with that message.
                mblnRegistMode = CType(strRegistMode, Boolean)
            End If
            '2007/05/08 サーバ登録モード 追加 End

            '2007/05/09 測定のない退院患者処理 追加 Start
            strNonDataPatientDelete = String.Empty
            ' Same read, default and write-back pattern as RegistMode, with a default of False.
            strNonDataPatientDelete = Common.XML.GetValueByPatientImport("csv", MC_NONDATA_PATIENT_DELETE)
            If strNonDataPatientDelete = String.Empty Then
                mblnNonDataPatientDelete = False

                If Common.XML.IsExistKeyPatientImport("csv", MC_NONDATA_PATIENT_DELETE) = False Then
                    Common.XML.SetKeyBySettingConfigPatientImport("csv", MC_NONDATA_PATIENT_DELETE)
                    Common.XML.SetValueBySettingConfigPatientImport("csv", MC_NONDATA_PATIENT_DELETE, mblnNonDataPatientDelete)

                    Output_LocalLogMsg("Delete mode(NonDataPatientDelete) for unmeasured and discharged patient information does not exist. Use initial values." & Space(1) & "PatientImport.config csv/NonDataPatientDelete" & ":" & mblnNonDataPatientDelete)
                Else
                    Output_LocalLogMsg("Unable to obtain delete mode (NonDataPatientDelete) for unmeasured and discharged patient information . Use initial values." & Space(1) & "PatientImport.config csv/NonDataPatientDelete" & ":" & mblnNonDataPatientDelete)
                End If
            Else
                ' Converted with CType, so a value that can't be read as Boolean makes the whole
                ' check fail through the outer Catch.
                mblnNonDataPatientDelete = CType(strNonDataPatientDelete, Boolean)
            End If

            strDeleteDayCount = String.Empty
            ' Number of days, read as an integer. The default comes from a string constant
            ' converted with CType.
            strDeleteDayCount = Common.XML.GetValueByPatientImport("csv", MC_DELETE_DAY_COUNT)
            If strDeleteDayCount = String.Empty Then
                mintDeleteDayCount = CType(MC_DEF_DELETE_DELETE_DAY_COUNT, Integer)

                If Common.XML.IsExistKeyPatientImport("csv", MC_DELETE_DAY_COUNT) = False Then
                    Common.XML.SetKeyBySettingConfigPatientImport("csv", MC_DELETE_DAY_COUNT)
                    ' The default is written back as the integer already converted, so the config
                    ' then holds its digits.
                    Common.XML.SetValueBySettingConfigPatientImport("csv", MC_DELETE_DAY_COUNT, mintDeleteDayCount)

                    Output_LocalLogMsg("Days (DeleteDayCount) to delete does not exist. Use initial values." & Space(1) & "PatientImport.config csv/DeleteDayCount" & ":" & mintDeleteDayCount)
                Else
                    Output_LocalLogMsg("Unable to obtain days(DeleteDayCount) to delete. Use initial values." & Space(1) & "PatientImport.config csv/DeleteDayCount" & ":" & mintDeleteDayCount)
                End If
            Else
                ' A non-numeric value such as "ten" throws here and ends the check through the
                ' outer Catch.
                mintDeleteDayCount = CType(strDeleteDayCount, Integer)
            End If
            '2007/05/09 測定のない退院患者処理 追加 End

            '2007/05/09 Timerチェック回数 追加 Start
            strTimerCheckCount = String.Empty
            ' Same integer pattern as DeleteDayCount, for the timer check count.
            strTimerCheckCount = Common.XML.GetValueByPatientImport("csv", MC_TIMER_CHECK_COUNT)
            If strTimerCheckCount = String.Empty Then
                mintTimerCheckCount = CType(MC_DEF_TIMER_CHECK_COUNT, Integer)

                If Common.XML.IsExistKeyPatientImport("csv", MC_TIMER_CHECK_COUNT) = False Then
                    Common.XML.SetKeyBySettingConfigPatientImport("csv", MC_TIMER_CHECK_COUNT)
                    Common.XML.SetValueBySettingConfigPatientImport("csv", MC_TIMER_CHECK_COUNT, mintTimerCheckCount)

                    Output_LocalLogMsg("Timer check count(TimerCheckCount) does not exist. Use initial values." & Space(1) & "PatientImport.config csv/TimerCheckCount" & ":" & mintTimerCheckCount)
                Else
                    Output_LocalLogMsg("Unable to obtain timer check count(TimerCheckCount). Use initial values." & Space(1) & "PatientImport.config csv/TimerCheckCount" & ":" & mintTimerCheckCount)
                End If
            Else
                ' As with DeleteDayCount, a non-numeric value fails the whole check, not just this
                ' setting.
                mintTimerCheckCount = CType(strTimerCheckCount, Integer)
            End If
            '2007/05/09 Timerチェック回数 追加 End

            '2007/05/11 片付け漏れログ出力フラグ 追加 Start
            strTempCheckOutput = String.Empty
            ' This option is kept as a string and not converted, so any non-empty value is
            ' accepted as it stands.
            strTempCheckOutput = Common.XML.GetValueByPatientImport("csv", MC_TEMP_CHECK_OUTPUT)
            If strTempCheckOutput = String.Empty Then
                mstrTempCheckOutput = MC_DEF_TEMP_CHECK_OUTPUT

                If Common.XML.IsExistKeyPatientImport("csv", MC_TEMP_CHECK_OUTPUT) = False Then
                    Common.XML.SetKeyBySettingConfigPatientImport("csv", MC_TEMP_CHECK_OUTPUT)
                    Common.XML.SetValueBySettingConfigPatientImport("csv", MC_TEMP_CHECK_OUTPUT, mstrTempCheckOutput)

                    Output_LocalLogMsg("Log output flag(TempCheckOutput) for search does not exist. Use initial values." & Space(1) & "PatientImport.config csv/TempCheckOutput" & ":" & mstrTempCheckOutput)
                Else
                    Output_LocalLogMsg("Unable to obtain log output flag(TempCheckOutput) for search. Use initial values." & Space(1) & "PatientImport.config csv/TempCheckOutput" & ":" & mstrTempCheckOutput)
                End If
            Else
                ' Stored unchanged. It is compared with MC_TEMP_CHECK_OUTPUT_ON just below.
                mstrTempCheckOutput = strTempCheckOutput
            End If

            ' The checkbox is only ever ticked here, on startup when the setting equals the on
            ' constant. A later call never clears it.
            If isLoad Then
                If mstrTempCheckOutput = MC_TEMP_CHECK_OUTPUT_ON Then
                    If chkTempCheckOutput.Checked = False Then
                        chkTempCheckOutput.Checked = True
                    End If
                End If
            End If
            '2007/05/11 片付け漏れログ出力フラグ 追加 End

            '2007/05/15 csv待機時間を秒で 追加 Start
            strCheckCsvWaitSec = String.Empty
            ' The config gives the wait in seconds. A parsed value is stored in milliseconds, so 5
            ' becomes 5000.
            strCheckCsvWaitSec = Common.XML.GetValueByPatientImport("csv", MC_CHECK_CSV_WAIT_SEC)
            If strCheckCsvWaitSec = String.Empty Then
                mCheckCsvWaitSec = CType(MC_DEF_CHECK_CSV_WAIT_SEC, Integer)

                ' Unlike the other options, adding a missing key here writes no log line. Only a
                ' key that is present but blank is logged.
                If Common.XML.IsExistKeyPatientImport("csv", MC_CHECK_CSV_WAIT_SEC) = False Then
                    Common.XML.SetKeyBySettingConfigPatientImport("csv", MC_CHECK_CSV_WAIT_SEC)
                    Common.XML.SetValueBySettingConfigPatientImport("csv", MC_CHECK_CSV_WAIT_SEC, mCheckCsvWaitSec)
                Else
                    Output_LocalLogMsg("Unable to obtain csv standby time (CheckCsvWaitSec). Use initial values." & Space(1) & "PatientImport.config csv/CheckCsvWaitSec" & ":" & mCheckCsvWaitSec)
                End If
            Else
                ' Here a bad value is caught locally and falls back to the default, so this option
                ' can't fail the check the way the integer options above can.
                Try
                    mCheckCsvWaitSec = CType(strCheckCsvWaitSec, Integer) * 1000
                Catch ex As Exception
                    mCheckCsvWaitSec = CType(MC_DEF_CHECK_CSV_WAIT_SEC, Integer)
                End Try
            End If
            '2007/05/15 csv待機時間を秒で 追加 End

            Return True

        Catch ex As Exception
            ' Any exception not handled above ends up here. Its message is returned to the caller
            ' and also written to the local log with this method's name.
            strErrorMsg = ex.Message
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Builds each working subfolder path by joining ReadPath with a relative value from the
    ''' config, and creates any folder that doesn't exist. Each full path is stored in its own field
    ''' for later use. Joining is plain concatenation, so "C:\csv\" &amp; "INDEX" gives
    ''' "C:\csv\INDEX", while a ReadPath with no trailing separator joins straight onto the name.
    ''' The method runs only in link mode, after ReadPath has been checked as existing.
    ''' </summary>
    Private Function CheckExistsDirectory(ByRef strErrorMsg As String) As Boolean

        ' Any failure to create a folder stops the remaining ones. The exception message is
        ' returned and logged.
        Try

            '存在するか否か判断 -> フォルダを作成 -> なければ新規作成

            'Start INDEX
            mstrIndex = Common.XML.GetValueByPatientImport("csv", "IndexPath")
            ' mstrCsvSavePathOmron has already been checked as non-empty, so the joined path is
            ' never empty even when IndexPath is missing. A missing key then points at ReadPath
            ' itself.
            mstrIndex = mstrCsvSavePathOmron & mstrIndex
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrIndex) = False Then
                ' Directory.CreateDirectory also creates any missing parent folders. It does
                ' nothing for a folder that already exists.
                System.IO.Directory.CreateDirectory(mstrIndex)
                Output_LocalLogMsg("Create INDEX folder" & Space(1) & mstrIndex)
            End If

            'Start INDEX_OK
            mstrIndex_OK = Common.XML.GetValueByPatientImport("csv", "IndexOkPath")
            ' Same join as INDEX. A missing IndexOkPath gives ReadPath alone.
            mstrIndex_OK = mstrCsvSavePathOmron & mstrIndex_OK
            If mstrIndex_OK = String.Empty OrElse System.IO.Directory.Exists(mstrIndex_OK) = False Then
                System.IO.Directory.CreateDirectory(mstrIndex_OK)
                Output_LocalLogMsg("Create OK_INDEX folder" & Space(1) & mstrIndex_OK)
            End If

            'Start INDEX_NG
            mstrIndex_NG = Common.XML.GetValueByPatientImport("csv", "IndexNgPath")
            ' Joined in the same way. The folder is created when it doesn't exist yet.
            mstrIndex_NG = mstrCsvSavePathOmron & mstrIndex_NG
            If mstrIndex_OK = String.Empty OrElse System.IO.Directory.Exists(mstrIndex_NG) = False Then
                System.IO.Directory.CreateDirectory(mstrIndex_NG)
                Output_LocalLogMsg("Create NG_INDEX folder" & Space(1) & mstrIndex_NG)
            End If

            'Start DATA
            mstrData = Common.XML.GetValueByPatientImport("csv", "DataPath")
            ' The DATA folders are built the same way, each checked for existence before it is
            ' created.
            mstrData = mstrCsvSavePathOmron & mstrData
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrData) = False Then
                System.IO.Directory.CreateDirectory(mstrData)
                Output_LocalLogMsg("Create DATA folder" & Space(1) & mstrData)
            End If

            'Start DATA_OK
            mstrData_OK = Common.XML.GetValueByPatientImport("csv", "DataOkPath")
            ' Same join and create step as DATA.
            mstrData_OK = mstrCsvSavePathOmron & mstrData_OK
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrData_OK) = False Then
                System.IO.Directory.CreateDirectory(mstrData_OK)
                Output_LocalLogMsg("Create OK_DATA folder" & Space(1) & mstrData_OK)
            End If

            'Start DATA_NG
            mstrData_NG = Common.XML.GetValueByPatientImport("csv", "DataNgPath")
            ' Same join and create step as DATA.
            mstrData_NG = mstrCsvSavePathOmron & mstrData_NG
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrData_NG) = False Then
                System.IO.Directory.CreateDirectory(mstrData_NG)
                Output_LocalLogMsg("Create NG_DATA folder" & Space(1) & mstrData_NG)
            End If

            'Start LOG
            mstrLog = Common.XML.GetValueByPatientImport("csv", "LogPath")
            ' The LOG folders follow the same steps as the INDEX and DATA ones.
            mstrLog = mstrCsvSavePathOmron & mstrLog
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrLog) = False Then
                System.IO.Directory.CreateDirectory(mstrLog)
                Output_LocalLogMsg("Create LOG folder" & Space(1) & mstrLog)
            End If

            'Start LOG_OK
            mstrLog_OK = Common.XML.GetValueByPatientImport("csv", "LogOkPath")
            ' Same join and create step as LOG.
            mstrLog_OK = mstrCsvSavePathOmron & mstrLog_OK
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrLog_OK) = False Then
                System.IO.Directory.CreateDirectory(mstrLog_OK)
                Output_LocalLogMsg("Create OK_LOG folder" & Space(1) & mstrLog_OK)
            End If

            'Start LOG_NG
            mstrLog_NG = Common.XML.GetValueByPatientImport("csv", "LogNgPath")
            ' Same join and create step as LOG.
            mstrLog_NG = mstrCsvSavePathOmron & mstrLog_NG
            If mstrIndex = String.Empty OrElse System.IO.Directory.Exists(mstrLog_NG) = False Then
                System.IO.Directory.CreateDirectory(mstrLog_NG)
                Output_LocalLogMsg("Create NG_LOG folder" & Space(1) & mstrLog_NG)
            End If

            ' All of the folder paths are now stored in their fields.
            Return True

        Catch ex As Exception
            ' The caller places this message after its own "folder pass is invalid" text.
            strErrorMsg = ex.Message
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
            Return False
        End Try

    End Function
#End Region

End Class
