' Exports blood-glucose measurement rows to CSV files and imports patient CSV files, choosing its
' work from the command line. The constructor reads the arguments into FormMode and path fields,
' and Form1_Load connects the database, loads the master records and then branches by mode. In
' Auto mode the unsent rows are read through DAOs and written to a .tmp file, which becomes a .csv
' in the save directory, or in PoctUnsendDir when that fails; the rows are then marked sent, and
' an optional second file is made for unregistered orders. The writers depend on state set earlier
' in Form1_Load: mstrCsvSavePath, mstrTypeCode, DataMasterRec, POCTMasterRec and mInitUserId.
' Every step reports through Output_LocalLogMsg, which writes a monthly log and can also write a
' daily warn log.
Imports System.IO

Public Class mainForm
    ''' <summary>
    ''' DBクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public DB As Common.DBCommon
    ''' <summary>
    ''' 設定画面
    ''' </summary>
    ''' <remarks></remarks>
    Private SettingForm As SettingForm
#Region "定数"
    ''' <summary>
    ''' 起動モード
    ''' </summary>
    ''' <remarks></remarks>
    Public FormMode As Mode = Mode.Manual
    ''' <summary>
    ''' Prefix of every generated CSV name: "GDATA_" followed by a 14-digit timestamp.
    ''' GetUniqueFileName rebuilds names from the same prefix.
    ''' </summary>
    Private Const MC_LOG_TOP_CHAR As String = "GDATA"
    ''' <summary>
    ''' Stamp format used at the start of each log line. The warn log compares the first 11
    ''' characters of its first line, "[" plus the date, to decide whether the file is from an
    ''' earlier day.
    ''' </summary>
    Public Const MC_YYYYMMDDHHMMSS As String = "yyyy/MM/dd HH:mm:ss"
    ''' <summary>
    ''' This format must stay exactly 14 characters long, because GetUniqueFileName takes the last
    ''' 14 characters of a file name and parses them back into a time.
    ''' </summary>
    Public Const MC_YYYYMMDDHHMMSS2 As String = "yyyyMMddHHmmss"
    ''' <summary>
    ''' The leading and trailing backslashes let this be appended straight to the assembly
    ''' directory. The logging code removes the last character again to test and create the folder
    ''' itself.
    ''' </summary>
    Public Const MC_LOG_DIR As String = "\MeasExportLog\"
    ''' <summary>
    ''' Default value for the type-code column of each CSV row. CheckBeforeCreateCSVFile replaces it
    ''' when MeasExport.config holds a value.
    ''' </summary>
    Private Const MC_TYPE_CODE As String = "PG-7320"
    ''' <summary>
    ''' Written as the HiLo column for every row when POCTMasterRec.HiloUseKbn is "1".
    ''' </summary>
    Private Const MC_DEF_HILO_USE_KBN As String = "0"
    ''' <summary>
    ''' Warn log files are named with this prefix plus the two-digit day of the month, for example
    ''' Warn_05.log.
    ''' </summary>
    Private Const MC_WARNLOG_TOP As String = "Warn_"
    Private Const MC_WARNLOG_ON As String = "ON"
    Private Const MC_WARNLOG_OFF As String = "OFF"
    ''' <summary>
    ''' Rows are written under this extension first, then copied to the .csv extension.
    ''' </summary>
    Private Const MC_EXT_TMP As String = ".tmp"
    Private Const MC_EXT_CSV As String = ".csv"
    Public Const MC_EXT_LOG As String = ".log"


    ' CSV保存先
    Private mstrCsvSavePath As String
#End Region

#Region "定数(アクセス元のAccessと連動)"
    ' 機種名称コードのキー名
    Private Const MC_TYPECODE As String = "TypeCode"
    ' 機種名称コード.値
    Private mstrTypeCode As String
    ''' <summary>
    ''' 初期ユーザID
    ''' </summary>
    ''' <remarks></remarks>
    Private mInitUserId As String
#End Region

#Region "引数用の定数"
    ''' <summary>
    ''' 起動引数の位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MC_SERIALNO As Integer = 1            '機器識別番号 = シリアルNo
    ''' <summary>
    ''' The positions count from 1 because element 0 of GetCommandLineArgs is the executable path.
    ''' Auto mode needs elements 1 to 3; elements 4 and 5 are optional.
    ''' </summary>
    Private Const MC_STARTDATE As Integer = 2           '開始日付
    Private Const MC_ENDDATE As Integer = 3             '終了日付
    Private Const MC_ORDER_NOREGIST_KARTESEND As Integer = 4  '未登録オーダ自動カルテ送信対象設定値
    Private Const MC_ORDER_NO As Integer = 5            'オーダーNo
#End Region

#Region "引数用の変数"
    ''' <summary>
    ''' 起動引数の値
    ''' </summary>
    ''' <remarks></remarks>
    Private mstrSerialNo As String                    '機器識別コード
    Private mstrStartDate As String                   '期間（開始）
    Private mstrEndDate As String                     '期間（終了）
    ''' <summary>
    ''' Only the value "1" makes CreateCSVFile go on to write the unregistered-order CSV.
    ''' </summary>
    Private mstrOrderNoregistKarteSend As String      '未登録オーダ自動カルテ送信対象設定値
    ''' <summary>
    ''' Passed to DataOrderUnRegistDao.GetHinkaiNotSend as an extra filter. It stays Nothing when
    ''' fewer than six arguments are given.
    ''' </summary>
    Private mstrOrderNo As String                     'オーダーNo

    ''' <summary>
    ''' Set only in Auto mode. CopyFilefromTmpToCsv places a second copy of each finished .csv here.
    ''' </summary>
    Private LocalDir As String                      'ローカルディレクトリ
#End Region


#Region "グローバル変数"
    ''' <summary>
    ''' メインフォーム
    ''' </summary>
    ''' <remarks></remarks>
    Private Patientid As String = ""          '患者ID
    ''' <summary>
    ''' Both stay "" unless the period option is chosen in btnOutPut_Click. They are handed to
    ''' CsvExport as they stand.
    ''' </summary>
    Private StDateTime As String = ""        '開始タイムスタンプ
    Private EdDateTime As String = ""        '終了タイムスタンプ
    Private Glucose As Integer              'Glucose
#End Region

    ''' <summary>
    ''' PoctUnsendフォルダのディレクト
    ''' </summary>
    ''' <remarks></remarks>
    Private PoctUnsendDir As String

    ''' <summary>
    ''' ACCESSより取得するマスタレコード
    ''' </summary>
    ''' <remarks></remarks>
    Private DataMasterRec As Common.DataMasterDao.DataMaster

    ''' <summary>
    ''' ACCESSより取得するINF_POCT_MSTレコード
    ''' </summary>
    ''' <remarks></remarks>
    Private POCTMasterRec As Common.DataInfPOCTMasterDao.Record

    ''' <summary>
    ''' Passed to CsvExport.SettingRead and CsvExport.FileExport. When False, a successful export
    ''' shows a message and closes the form.
    ''' </summary>
    Private _IsBgm As Boolean = False
    ''' <summary>
    ''' Starting folder for the import file dialog, filled by InitForm.
    ''' </summary>
    Private InitSavePath As String

    ''' <summary>
    ''' Decides FormMode from the arguments. "set" opens the settings dialog only. "/i" or "/e"
    ''' followed by a patient ID opens Import or Export. Any other first argument starts an
    ''' unattended Auto run. With no arguments the mode stays Manual.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Try
            InitializeComponent()
            ' コマンドラインパラメータを取得
            Dim prms() As String = System.Environment.GetCommandLineArgs()

            ' Length 1 means only the executable path is present, so FormMode keeps its Manual
            ' default.
            If (prms.Length > 1) Then

                If (prms(1) = "set") Then

                    ' The main form is minimized, hidden and left out of the taskbar, so only the
                    ' SettingForm opened in Form1_Load is seen.
                    FormMode = Mode.Setting
                    Me.WindowState = FormWindowState.Minimized
                    Me.Hide()
                    Me.ShowInTaskbar = False

                ElseIf (prms(1) = "/i") Then

                    ' "/i" without a patient ID makes prms(2) throw. The catch below logs the
                    ' error, and FormMode stays Manual.
                    Patientid = prms(2)
                    FormMode = Mode.Import
                    Me.WindowState = FormWindowState.Normal

                ElseIf (prms(1) = "/e") Then

                    Patientid = prms(2)
                    FormMode = Mode.Export
                    Me.WindowState = FormWindowState.Normal

                Else
                    ' 起動引数がある場合は自動実行
                    mstrStartDate = prms(MC_STARTDATE)
                    mstrEndDate = prms(MC_ENDDATE)
                    mstrSerialNo = prms(MC_SERIALNO)

                    ' ver.3.0.1追加 START
                    If (prms.Length > MC_ORDER_NOREGIST_KARTESEND) Then
                        ' Length > 4 guarantees that index 4 exists. For example, the executable
                        ' plus four arguments gives this value but no order number.
                        mstrOrderNoregistKarteSend = prms(MC_ORDER_NOREGIST_KARTESEND)
                    End If

                    If (prms.Length > MC_ORDER_NO) Then
                        mstrOrderNo = prms(MC_ORDER_NO)
                    End If
                    ' ver.3.0.1追加 END

                    FormMode = Mode.Auto                    '自動実行とする
                    Me.WindowState = FormWindowState.Minimized  '最小化表示とする


                    ' ローカルCSVファイル出力先ディレクトリ
                    PoctUnsendDir = AppDomain.CurrentDomain.BaseDirectory + "PoctUnsend\"

                    ' ローカルCSVファイル出力先が存在しない場合は作成する
                    If (Directory.Exists(PoctUnsendDir) = False) Then
                        Directory.CreateDirectory(PoctUnsendDir)
                    End If

                    ' ローカルログ出力
                    LocalDir = AppDomain.CurrentDomain.BaseDirectory + "MeasExportLog\"

                    '' ローカルログ出力パスが存在しない場合は作成する
                    If (Directory.Exists(LocalDir) = False) Then
                        Directory.CreateDirectory(LocalDir)
                    End If

                End If

            End If

        Catch ex As Exception
            ' Errors here are only logged. The form is still constructed and Form1_Load runs with
            ' whatever mode was reached.
            Output_LocalLogMsg("New Error:" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' DB and master records are loaded first in every mode, so a database failure logs the error
    ''' and closes the form before any mode-specific work.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            DB = New Common.DBCommon
            DB.Connect()

            Using dao As New Common.DataMasterDao
                dao.Load()

                ' DataMasterRec stays Nothing when the table is empty. Both CSV writers read its
                ' BarCordId, so exporting needs at least one row here.
                If (dao.GetRecordCount() > 0) Then
                    DataMasterRec = dao.GetRecord(0)
                End If
            End Using

            ' ユーザID取得
            mInitUserId = "MEQNET"
            Using dao As New Common.DataInfPOCTMasterDao
                dao.load()

                POCTMasterRec = dao.GetRecord(0)
                ' POCTMasterRec is kept for later use. The writers read HiloUseKbn from it, and
                ' getConvPatientIdDigit reads the patient ID digit settings.
                mInitUserId = POCTMasterRec.InitUserId
            End Using

            Select Case FormMode
                Case Mode.Setting
                    SettingForm = New SettingForm
                    SettingForm.TabControl1.TabPages.RemoveAt(0)

                    SettingForm.ShowDialog()
                    ' The settings dialog is the whole of this mode: the hidden main form closes with it.
                    Me.Close()

                Case Mode.Auto

                    ' Auto order: restore the warn log switch, resolve the save directory, load
                    ' the type code, write the CSVs, close. The warn switch comes first so that
                    ' warn lines written during export follow the saved setting.
                    Dim strErrorMsg As String

                    Try
                        ' Warnログ出力設定を取得
                        chkWarnLog.Checked = (My.Settings.WARN_LOG = "1")
                    Catch ex As Exception
                        chkWarnLog.Checked = False
                    End Try


                    ' ver 3.0 add start
                    mstrCsvSavePath = SQL.GetCsvSaveDirectory2()

                    ' If the directory cannot be created, later writes go to PoctUnsendDir. The
                    ' writers then treat that equality as the fallback case.
                    Try
                        If (Directory.Exists(mstrCsvSavePath) = False) Then
                            'ディレクトリが存在しない場合には、作成する
                            Directory.CreateDirectory(mstrCsvSavePath)
                        End If
                    Catch ex As Exception
                        'CSVファイル保存先のパスが変わっていて、保存できなかった場合、Unsendに出力する
                        mstrCsvSavePath = PoctUnsendDir
                    End Try
                    ' ver 3.0 add end


                    'CSVファイル出力前チェック　Ver3.0.1追加
                    Call CheckBeforeCreateCSVFile()


                    ' CheckBeforeCreateCSVFile has just set mstrTypeCode, which is written into
                    ' every row. CreateCSVFile must run after it.
                    strErrorMsg = String.Empty
                    ' 未送信データをCSV出力する
                    If (CreateCSVFile(strErrorMsg) = False) Then
                        ' CreateCSVFile returns False only when an exception escapes it. Errors
                        ' inside it that only set bError are already logged there, and those runs
                        ' return True.
                        Call Output_LocalLogMsg(strErrorMsg)
                    End If
                    ' Closing the hidden form ends the unattended run.
                    Me.Close()

                Case Mode.Import
                    ' InitForm sets the controls and the dialog folder before the tab pages are
                    ' trimmed.
                    InitForm()
                    TabImport.Select()
                    ' The Import page is made the shown one before the page in front of it goes (Mono
                    ' leaves a page that was never selected hidden).
                    TabControl1.SelectedTab = TabImport
                    TabControl1.TabPages.RemoveAt(0)

                Case Mode.Export
                    InitForm()
                    TabExport.Select()
                    ' Export mode removes the page at index 1, where Import mode removes the one
                    ' at index 0.
                    TabControl1.TabPages.RemoveAt(1)

                Case Else

            End Select

        Catch ex As Exception
            ' Any exception during loading closes the form in every mode.
            Output_LocalLogMsg("Form1_Load Error:" + ex.Message)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' フォームの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitForm()
        Try
            ' Choosing "all" first makes SetTermEnable disable both date pickers.
            rdoAll.Checked = True
            ' The period and the output button stay off in the designer until a patient's mode sets them up.
            GroupBox1.Enabled = True
            btnOutPut.Enabled = True
            ' Both pickers start at the current date and time. CheckWrite compares their full
            ' values.
            dtStDate.Value = Now()
            dtEdDate.Value = Now()

            SetTermEnable()

            ' Seeds the folder of the file dialog used by Cmd_SelectFolder_Click.
            InitSavePath = SQL.GetCsvSaveDirectory2()


        Catch ex As Exception
            Output_LocalLogMsg("InitForm Error:" + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 期間指定の有効無効を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTermEnable()
        ' The pickers can be changed only while the period option is selected. InitForm calls
        ' this, and so does each click on either option.
        dtStDate.Enabled = rdoTerm.Checked
        dtEdDate.Enabled = rdoTerm.Checked
    End Sub


    ''' <summary>
    ''' CSVファイル出力（自動実行）
    ''' </summary>
    ''' <param name="prmPatientId"></param>
    ''' <param name="StartDateTime"></param>
    ''' <param name="EndDateTime"></param>
    ''' <remarks></remarks>
    Private Sub FileAutoExport(ByVal prmPatientId As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal Glucose As Integer)

        ' The Finally block ends the process with exit code 0 after Me.Close, whether or not the
        ' steps before it throw.
        Try
            FileExport(prmPatientId, StDateTime, EdDateTime, Glucose)

            DB.Disconnect()
            ' DB is cleared after disconnecting so that it is not used again before the process
            ' exits.
            DB = Nothing

            Me.Close()

        Finally
            System.Environment.Exit(0)
        End Try

    End Sub

    ''' <summary>
    ''' CSVファイル出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FileExport(ByVal prmPatientId As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal prmGlucose As Integer)

        Try

            ' The period handed to CsvExport comes from the fields StDateTime and EdDateTime,
            ' which btnOutPut_Click fills. The StartDateTime and EndDateTime parameters are not
            ' read.
            Dim csvExport As New CsvExport(prmPatientId, StDateTime, EdDateTime, prmGlucose)
            ' SettingRead is called before FileExport on the same instance.
            csvExport.SettingRead(_IsBgm)

            ' If FileExport returns False, nothing is shown and the form stays open here.
            ' btnOutPut_Click closes it afterwards anyway.
            If (csvExport.FileExport(_IsBgm)) Then
                If _IsBgm = False Then
                    MessageBox.Show("CSV file is created.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()

                End If

            End If


        Catch ex As Exception
            ' Export exceptions are shown to the user, not written to the local log.
            MessageBox.Show("FileExport Error: " & ex.Message)
        End Try

    End Sub


    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Of the five Mode values, this hides the form for Auto and Setting. Those two run without
        ' their own window.
        If ((Me.FormMode <> Mode.Manual) And (Me.FormMode <> Mode.Import) And (Me.FormMode <> Mode.Export)) Then
            Me.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' One handler serves both radio buttons, so either click updates the pickers.
    ''' </summary>
    Private Sub rdoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoAll.Click, rdoTerm.Click

        Call SetTermEnable()

    End Sub

    Private Sub btnOutPut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutPut.Click

        If (CheckWrite() = False) Then
            Exit Sub
        End If

        ' The period is built only for the period option. For example, choosing a start date and
        ' an end date gives the start date plus "0000" and the end date plus "2359", which covers
        ' both whole days.
        If (rdoTerm.Checked = True) Then
            StDateTime = dtStDate.Value.ToString("yyyyMMdd") & "0000"
            EdDateTime = dtEdDate.Value.ToString("yyyyMMdd") & "2359"
        End If

        ' When "all" is chosen, StDateTime and EdDateTime are still "" from their initializers.
        FileExport(Patientid, StDateTime, EdDateTime, Glucose)

        ' The form closes whether or not the export succeeded.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks in order: the save directory is set, the directory exists, and the period is not
    ''' reversed. It stops at the first failure and moves focus to the control the user must fix.
    ''' </summary>
    Private Function CheckWrite() As Boolean

        Dim bRtn As Boolean = False

        Try
            Dim SavePath As String = SQL.GetCsvSaveDirectory2()
            If SavePath = "" Then
                MessageBox.Show("Output destination pass is not set. Set the output destination.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)      '全部あってもだめ？
                BtnSetting2.Focus()
                Return False

            End If

            If (System.IO.Directory.Exists(SavePath) = False) Then
                MessageBox.Show("Output destination pass does not exist. Reset the output destination.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)      '全部あってもだめ？
                BtnSetting2.Focus()
                Return False
            End If

            ' 「終了日付≧開始日付」となっているかチェックする。
            ' もし不正な場合、お知らせダイアログを表示し、処理を中止する。
            ' 　お知らせ：「開始日付と終了日付の設定が不正です。」
            If rdoTerm.Checked = True Then
                ' Compares whole DateTime values, so the time part that each picker keeps also
                ' counts.
                If dtEdDate.Value < dtStDate.Value Then
                    MessageBox.Show("Period setting is invalid.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    dtStDate.Focus()
                    Return False
                End If
            End If

            bRtn = True

        Catch ex As Exception
            ' An exception returns False after showing its message.
            MessageBox.Show("CheckAll Error " & ex.Message)
            bRtn = False
        End Try

        Return bRtn

    End Function


    Private Sub Cmd_SelectFolder_Click(sender As Object, e As EventArgs) Handles Cmd_SelectFolder.Click


        ' Chooses the file that BtnReadFile_Click imports. It only fills Txt_Path and enables the
        ' read button.
        Dim objDialog As OpenFileDialog = New OpenFileDialog

        ' Starts in the save directory loaded by InitForm, or in C:\ when that is empty.
        If InitSavePath <> "" Then
            objDialog.InitialDirectory = InitSavePath
        Else
            objDialog.InitialDirectory = "C:\"
        End If

        'ファイルの種類を設定
        objDialog.Filter = "CSV fie(*.csv)|*.csv"

        'ファイルの種類ボックスの初期表示を「csv」の表示となっている項目の番号にする
        objDialog.FilterIndex = 2

        'ダイアログボックスのタイトルを設定
        objDialog.Title = "Select a file to open."

        'ダイアログボックスを閉じる前にカレントディレクトリを復元する
        objDialog.RestoreDirectory = True

        '指定するファイルが存在しないときエラーメッセージを表示する
        objDialog.CheckFileExists = True

        'ユーザーが存在しないパスを指定したときエラーメッセージを表示
        objDialog.CheckPathExists = True

        'ファイルダイアログを表示し、「開く」ボタンをクリックしたときの処理

        If objDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            'ファイル名を表示
            Txt_Path.Text = objDialog.FileName

        End If

        ' Cancelling the dialog keeps any earlier path. The button state always follows whatever
        ' text remains.
        If Txt_Path.Text = "" Then
            BtnReadFile.Enabled = False
        Else
            BtnReadFile.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' ファイル読み込みボタンイベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnReadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReadFile.Click

        ' checkRead shows its own messages, so this handler just stops when it returns False.
        If checkRead() = False Then
            Exit Sub
        End If

        Dim fileImport As New CsvImport(Patientid, Txt_Path.Text)
        Dim errorMsg As String = ""

        ' The form stays open when LoadData fails, so the user can pick another file.
        If fileImport.LoadData(errorMsg) = False Then
            'ファイルインポートをした時にエラーメッセージが発生した場合
            MessageBox.Show(errorMsg, "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' False here means some rows could not be registered. The form closes in both cases.
        Dim bret As Boolean = fileImport.Import()

        If bret = True Then
            MessageBox.Show("Process is successfully completed.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            MessageBox.Show("Unregistered data exists. Check log information. ", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Besides the import file, this also checks that the CSV save directory is set and exists,
    ''' focusing the matching button. Exceptions return False with no message.
    ''' </summary>
    Private Function checkRead() As Boolean

        Dim bRtn As Boolean = False

        Try
            Dim sSavePath As String = SQL.GetCsvSaveDirectory2()

            If sSavePath = "" Then
                MessageBox.Show("Output destination pass is not set. Set the output destination.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)      '全部あってもだめ？
                BtnSetting1.Focus()
                Return False
            End If

            If System.IO.Directory.Exists(sSavePath) = False Then
                MessageBox.Show("Output destination pass does not exist. Reset the output destination.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)      '全部あってもだめ？
                BtnSetting1.Focus()
                Return False
            End If

            If Txt_Path.Text = "" Then
                MessageBox.Show("Import file is not set.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)      '全部あってもだめ？
                Cmd_SelectFolder.Focus()
                Return bRtn
            End If

            If System.IO.File.Exists(Txt_Path.Text) = False Then
                MessageBox.Show("Applicable import file does not exist.", "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)      '全部あってもだめ？
                Cmd_SelectFolder.Focus()
                Return bRtn
            End If

            bRtn = True
        Catch ex As Exception
            bRtn = False
        End Try
        Return bRtn

    End Function

    Private Sub BtnClose1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose1.Click

        Me.Close()

    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click

        Me.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim frmSetting As New SettingForm
        frmSetting.ShowDialog()

    End Sub

    ''' <summary>
    ''' Both settings buttons open a new modal SettingForm on each click.
    ''' </summary>
    Private Sub BtnSetting2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetting1.Click, BtnSetting2.Click

        Dim frmSetting As New SettingForm
        frmSetting.ShowDialog()

    End Sub

#Region "ローカルログを出力(書式[trg]を定義する)"
    ''' <summary>
    ''' ローカルログを出力(書式[trg]を定義する)
    ''' </summary>
    ''' <param name="strText">　引数：文字列</param>
    ''' <remarks></remarks>
    Public Sub Output_LocalLogMsg(ByVal strText As String)

        ' The log path is the assembly folder, then MeasExportLog, then the year, then a
        ' yyyyMM.log file, so each month gets its own file.
        Dim logDir As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + MC_LOG_DIR
        ' Each line carries the time, the text and the machine name, so logs from different
        ' terminals can be told apart.
        Dim localStr As String = "[" & Format(Now, MC_YYYYMMDDHHMMSS) & "]" & Space(1) & (strText + " Term:" + System.Environment.MachineName)
        ' ログファイルが存在するか確認
        If (Trim(Dir(LeftVB6(logDir, Len(logDir) - 1), vbDirectory)) = String.Empty) Then
            ' ログファイルが存在しない場合は作成する
            MkDir(LeftVB6(logDir, Len(logDir) - 1))
        End If

        ' ディレクトリ設定＆年ディレクトリ確認
        Dim strDateTime As DateTime = Now
        ' Dir with vbDirectory returns "" when the folder is missing. LeftVB6 removes the trailing
        ' backslash so Dir tests the folder itself. The root folder is checked before the year
        ' folder because MkDir creates only one level.
        logDir = logDir + strDateTime.ToString("yyyy") & "\"
        If (Trim(Dir(LeftVB6(logDir, Len(logDir) - 1), vbDirectory)) = String.Empty) Then
            ' ログファイルが存在しない場合は作成する
            MkDir(LeftVB6(logDir, Len(logDir) - 1))
        End If

        Dim FileName As String

        ' From here on, failures to open or write the file are skipped. The folder steps above are
        ' not covered and can still throw to the caller.
        On Error Resume Next
        FileName = logDir + strDateTime.ToString("yyyyMM") + MC_EXT_LOG

        'Ver1.0
        Dim objStreamWriter As New StreamWriter(FileName, True, System.Text.Encoding.UTF8)
        ' The file is opened in append mode with UTF-8 for each message and closed right after.
        objStreamWriter.WriteLine(localStr)
        objStreamWriter.Close()

        ' Warnログ書き込み処理
        Call Output_LocalWarnLogMsg(strText)

    End Sub
#End Region
#Region "Warnログ出力(書式[Warn]を定義する)"
    ''' <summary>
    ''' Warnログ出力(書式[Warn]を定義する)
    ''' </summary>
    ''' <param name="strText">　引数：文字列</param>
    ''' <remarks></remarks>
    Public Sub Output_LocalWarnLogMsg(ByVal strText As String)

        ' Does nothing unless chkWarnLog is checked. Output_LocalLogMsg also calls this, so logged
        ' errors reach the warn log as well.
        If chkWarnLog.Checked = True Then
            Dim logDir As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + MC_LOG_DIR
            Dim writeStr As String = "[" + Format(Now, MC_YYYYMMDDHHMMSS) & "]" & Space(1) & strText
            ' ログファイルが存在するか確認
            If (Trim(Dir(LeftVB6(logDir, Len(logDir) - 1), vbDirectory)) = String.Empty) Then
                ' ログファイルが存在しない場合は作成する
                MkDir(LeftVB6(logDir, Len(logDir) - 1))
            End If

            ' ディレクトリ設定＆年ディレクトリ確認
            Dim strDateTime As DateTime = Now
            logDir = logDir + strDateTime.ToString("yyyy") & "\"
            If (Trim(Dir(LeftVB6(logDir, Len(logDir) - 1), vbDirectory)) = String.Empty) Then
                ' ログファイルが存在しない場合は作成する
                MkDir(LeftVB6(logDir, Len(logDir) - 1))
            End If

            Dim FileName As String

            On Error Resume Next
            ' The file is named by day of month only, so it is reused every month. For example,
            ' Warn_05.log from one month has an old date in its first line; on the 5th of the next
            ' month the file is emptied before appending.
            FileName = logDir + MC_WARNLOG_TOP + strDateTime.ToString("dd") + MC_EXT_LOG
            '' ver 3.0 追加

            ' 初期化判定のため、書き込む最初の行　を取得する。
            If (My.Computer.FileSystem.FileExists(FileName) = True) Then

                ' ファイルの中身を全て読み込む
                Dim readStr As String() = File.ReadAllLines(FileName)

                '先頭が日付と違った場合 （クリア対象）
                If (Strings.Left(readStr(0), 11) <> "[" + Format(Now, "yyyy/MM/dd")) Then
                    'このファイルは前月以前のログのため中身を削除する
                    Dim objStreamDelWriter As New StreamWriter(FileName, False, System.Text.Encoding.UTF8)
                    ' Opening with append set to False and closing at once leaves an empty file,
                    ' which the writer below then appends to.
                    objStreamDelWriter.Close()
                End If

            End If

            Dim objStreamWriter As New StreamWriter(FileName, True, System.Text.Encoding.UTF8)


            objStreamWriter.WriteLine(writeStr)
            objStreamWriter.Close()


        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. The callers
    ''' pass the length of a path minus one to drop its trailing backslash.
    ''' </summary>
    Public Function LeftVB6(ByVal stTarget As String, _
                      ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' CSVファイルの作成
    ''' </summary>
    ''' <remarks>
    ''' 設定取得　
    ''' データ取得 
    ''' ファイル出力
    ''' </remarks>
    Private Function CreateCSVFile(ByRef strErrorMsg As String) As Boolean

        ' Writes the unsent rows for the serial number and period to one CSV, then marks them
        ' sent, then optionally writes the unregistered-order CSV. It returns True unless an
        ' exception escapes. Partial failures are only logged through bError and strErrorMsgDao.
        Dim bRtn As Boolean = False
        Dim strFileName As String = String.Empty
        Dim strErrorMsgDao As String = String.Empty
        Dim bError As Boolean = False

        ' ver 2.0 add start
        Dim DbDataHinkai As List(Of Common.DataHinkaiDao.DataHinkai)

        ' ver 2.0 add end

        Try
            '----------------------------------------------------------------------------------------------------
            ' ver 2.0 change start
            '----------------------------------------------------------------------------------------------------


            Using dao As New Common.DataHinkaiDao
                ' CSVファイル名作成
                strFileName = MC_LOG_TOP_CHAR + "_" + Format(Now, MC_YYYYMMDDHHMMSS2)
                ' The name is checked for clashes only in mstrCsvSavePath. The fallback branch
                ' reuses the same name in PoctUnsendDir.
                strFileName = GetUniqueFileName(strFileName, mstrCsvSavePath)


                ' Ver 2.0 条件にてRecordSetを取得
                If (dao.GetHinkaiNotSend(mstrSerialNo, mstrStartDate, mstrEndDate) = False) Then
                    ' A failed query is flagged, but GetAll is still read. Any rows it returns are
                    ' still written.
                    bError = True
                    strErrorMsgDao = "Unable to obtain DATA_HINKAI"
                End If

                ' Nothing or an empty list writes no file and updates nothing. Only the summary
                ' and the optional second file follow.
                DbDataHinkai = dao.GetAll()

                ' 1件以上存在するならファイルを作成
                If (IsNothing(DbDataHinkai)) Then
                    ' 対象データ無しで返る時がある
                ElseIf (DbDataHinkai.Count > 0) Then

                    Output_LocalWarnLogMsg("Start registry")

                    '★データ取得
                    Dim sendRow As Boolean = True
                    ' When the save path is already PoctUnsendDir, rows are not marked sent, and a
                    ' PoctUnsend log entry records the file instead.
                    Dim sendPoct As Boolean = False
                    If (mstrCsvSavePath = PoctUnsendDir) Then
                        sendRow = False
                        sendPoct = True
                    End If

                    ' UTF8Encoding(False) writes no byte-order mark, so the first field starts at
                    ' the first byte of the file.
                    Dim noBomUTF8 As New System.Text.UTF8Encoding(False)

                    ' Rows go to a .tmp file first, and CopyFilefromTmpToCsv then creates the
                    ' .csv, so a .csv name only appears once its content is complete. Any
                    ' exception while writing, or a .csv that could not be created, switches to
                    ' PoctUnsendDir below.
                    Try
                        'Csvへの書き込みを行う
                        Using textFile As New IO.StreamWriter(mstrCsvSavePath + strFileName + MC_EXT_TMP, True, noBomUTF8)
                            '★データ出力
                            Call WriteCsvDataHinkai(strErrorMsg, textFile, DbDataHinkai, dao)
                            textFile.Close()
                            textFile.Dispose()
                        End Using

                        'ファイルコピー tmpからcsv
                        Call CopyFilefromTmpToCsv(strFileName, mstrCsvSavePath)

                    Catch ex As Exception
                        ' On any failure, the whole list is written again to PoctUnsendDir under
                        ' the same name. A partial .tmp in the first directory is left where it
                        ' is.
                        Output_LocalLogMsg(ex.Message)
                        bError = True
                        strErrorMsgDao = "Unable to export CSV" + Space(1) + strErrorMsgDao
                        ' The fallback file does not count as delivered, so no row is marked sent.
                        ' An exception in this block escapes to the outer catch.
                        sendRow = False

                        'Csvへの書き込みを行う
                        Using textFile As New IO.StreamWriter(PoctUnsendDir + strFileName + MC_EXT_TMP, True, noBomUTF8)
                            '★データ出力
                            Call WriteCsvDataHinkai(strErrorMsg, textFile, DbDataHinkai, dao)
                            textFile.Close()
                            textFile.Dispose()
                        End Using

                        'ファイルコピー tmpからcsv
                        Call CopyFilefromTmpToCsv(strFileName, PoctUnsendDir)
                    End Try
                    ''----------------------------------------------------------------------------------------------------
                    '' ver 2.0 add start
                    ''----------------------------------------------------------------------------------------------------
                    '★データ更新
                    If (sendRow = True) Then
                        ' Rows are taken by index from the DAO's own record list, which matches
                        ' DbDataHinkai because DbDataHinkai came from dao.GetAll. A failed update
                        ' flags the error, and the loop goes on with the rest.
                        For i = 0 To DbDataHinkai.Count - 1
                            If (dao.UpdateHinkaiSentData(dao.GetRecord(i)) = False) Then
                                bError = True
                                strErrorMsgDao = "Unable to update DATA_HINKAI" + Space(1) + strErrorMsgDao
                            End If
                        Next
                    End If

                    If (sendPoct = True) Then
                        ' Records the file name in the PoctUnsend log when the save directory was
                        ' PoctUnsendDir from the start.
                        Common.Log.AddPoctunsendLog("Unable to output:" + strFileName, PoctUnsendDir)

                    End If


                    Call Output_LocalWarnLogMsg("End of registry")

                    ''----------------------------------------------------------------------------------------------------
                    '' ver 2.0 add end
                    ''----------------------------------------------------------------------------------------------------
                    ' ver 2.0 change end
                    ''----------------------------------------------------------------------------------------------------
                End If

                ' CSV内容のチェック結果メッセージ
                If (bError = True) Then
                    ' The .csv name is put in front of all collected errors, so one log line
                    ' identifies the affected file.
                    strErrorMsgDao = "FILE:" + strFileName + MC_EXT_CSV + Space(1) + strErrorMsgDao
                    Output_LocalLogMsg(strErrorMsgDao)
                End If

                'DataOrderUnregistCSV作成 (ver3.0.1追加)
                If (mstrOrderNoregistKarteSend = "1") Then
                    ' Runs inside the Using, while the first DAO is still open. Its Boolean result
                    ' is ignored, and its errors are logged inside it.
                    Call CreateCSVFileDataOrderUnregist(strErrorMsg)
                End If

            End Using

            ' This is reached even when bError is set, so the caller logs nothing more for those
            ' cases.
            bRtn = True

        Catch ex As Exception
            strErrorMsg = ex.Message
            Output_LocalLogMsg(strErrorMsg + Space(1) + strFileName)
        End Try

        Return bRtn

    End Function

    ''' <summary>
    ''' ファイル名作成処理
    ''' </summary>
    Private Function GetUniqueFileName(ByVal strFileName As String, ByVal prmDir As String) As String

        ' Returns the name unchanged when neither its .csv nor its .tmp exists in prmDir.
        ' Otherwise it tries the base time plus 1 to 100 seconds.
        Dim strReturnFileName As String = strFileName '戻り値
        Dim tmpFileName As String    'ファイル名作成作業用
        Dim i As Integer                 '連番

        Try

            ' CSVファイル既存チェック
            If ((File.Exists(prmDir + strFileName + MC_EXT_CSV)) Or (File.Exists(prmDir + strFileName + MC_EXT_TMP))) Then
                ' 設定ファイル名にて既存の場合
                For i = 1 To 100

                    ' Each try adds i seconds to the original stamp, not to the previous try. For
                    ' example, a stamp ending 093059 plus 1 becomes 093100, because Format carries
                    ' into the minute.
                    tmpFileName = MC_LOG_TOP_CHAR + "_" + Format(Common.Text.GetFormatDateTimeWithSecond(Strings.Right(strFileName, 14)).AddSeconds(i), MC_YYYYMMDDHHMMSS2)
                    Output_LocalLogMsg("Change the file name since there is a file with the same name. i:" & CStr(i) & " Before change:" + strFileName + " After change:" + tmpFileName + " Output destination:" + prmDir)
                    ' The last name tried is kept, so if all 100 exist the name at +100 seconds is
                    ' returned even though it exists.
                    strReturnFileName = tmpFileName

                    ' csvもtmpも存在しなければこのファイル名で進む
                    If (File.Exists(prmDir + tmpFileName + MC_EXT_CSV) = False) Then
                        If (File.Exists(prmDir + tmpFileName + MC_EXT_TMP) = False) Then
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' On an exception, the name from the last finished try, or the original name, is
            ' returned.
            Output_LocalLogMsg("GetFileName Error:" + ex.Message)
        End Try

        Return strReturnFileName

    End Function

    Private Sub CopyFilefromTmpToCsv(ByVal strFileName As String, ByVal prmDir As String)
        Dim bCsvCreated As Boolean = False
        Try
            ' A missing .tmp is only logged and not thrown, so the caller goes on and marks the
            ' rows sent.
            If (File.Exists(prmDir + strFileName + MC_EXT_TMP)) Then
                ' File.Copy does not overwrite. An existing .csv of that name throws before
                ' bCsvCreated is set, and the exception is rethrown to the caller.
                IO.File.Copy(prmDir + strFileName + MC_EXT_TMP, prmDir + strFileName + MC_EXT_CSV)
                bCsvCreated = True

                ' LocalDir is set only in Auto mode, and this class calls the method only from the
                ' Auto CSV builders.
                IO.File.Copy(prmDir + strFileName + MC_EXT_CSV, LocalDir + strFileName + MC_EXT_CSV)
                ' The .tmp is removed only after both copies succeed. If either copy fails, the
                ' .tmp stays and the error is logged. A failed LocalDir copy is not rethrown: the
                ' .csv is complete and the caller marks the rows sent.
                File.Delete(prmDir + strFileName + MC_EXT_TMP)
            Else
                Output_LocalLogMsg("File does not exist:" + prmDir + strFileName + MC_EXT_TMP)
            End If
        Catch ex As Exception
            Output_LocalLogMsg("CopyFilefromTmpToCsv Error:" + ex.Message + " strFileName:" + strFileName)
            ' Without its .csv the rows were not exported: the caller takes this as a failed write.
            If (bCsvCreated = False) Then Throw
        End Try
    End Sub


    '----------------------------------------------------------------------------------------------------
    '
    '-     CreateCSVFileDataOrderUnregist
    '-     オーダーNo.として有効な値ではなかった時の患者IDレコード存在時にユーザーIDを取得する処理を追加した。（ver2.7)
    '----------------------------------------------------------------------------------------------------
    Private Function CreateCSVFileDataOrderUnregist(ByRef strErrorMsg As String) As Boolean

        ' Same flow as CreateCSVFile, for DataOrderUnRegistDao rows filtered by serial number,
        ' period and order number. It resolves patient IDs through DataOrderDao and marks rows
        ' with UpdateSendedData.
        Dim bRtn As Boolean = False
        Dim strFileName As String = String.Empty
        Dim strErrorMsgDao As String = String.Empty
        Dim bError As Boolean = False
        Dim sendPoct As Boolean = False

        Dim dataOrdDao As Common.DataOrderDao


        Dim dbDataOrderUnregist As List(Of Common.DataOrderUnRegistDao.Record)


        Try
            ' One DataOrderDao is shared by every row, for the patient ID lookup by order number.
            dataOrdDao = New Common.DataOrderDao

            Using dao As New Common.DataOrderUnRegistDao

                'DataOrderUnregistCSVFile作成

                'ファイル出力処理
                System.Threading.Thread.Sleep(1000) 'since filename based date

                ' The one-second pause before this line moves the clock past the stamp of the file
                ' CreateCSVFile just named. GetUniqueFileName still checks for clashes.
                strFileName = MC_LOG_TOP_CHAR + "_" + Format(Now, MC_YYYYMMDDHHMMSS2)
                strFileName = GetUniqueFileName(strFileName, mstrCsvSavePath)

                ' Ver 2.0 条件にてRecordSetを取得
                If (dao.GetHinkaiNotSend(mstrSerialNo, mstrStartDate, mstrEndDate, mstrOrderNo) = False) Then
                    ' As in CreateCSVFile, a failed query is flagged, and any rows GetAll returns
                    ' are still exported.
                    bError = True
                    strErrorMsgDao = "DATA_ORDER_UNREGISTUnable to obtain." + Space(1) + strErrorMsgDao + " file name" + Space(1) + strFileName
                End If

                dbDataOrderUnregist = dao.GetAll()

                ' 1件以上存在するならファイルを作成
                If (IsNothing(dbDataOrderUnregist)) Then
                    ' 対象データ無しで返る時がある
                ElseIf (dbDataOrderUnregist.Count > 0) Then

                    Output_LocalWarnLogMsg("DATA_ORDER_UNREGIST start registry")

                    '★データ取得
                    Dim sendRow As Boolean = True
                    ' The same fallback rule as CreateCSVFile: when already writing to
                    ' PoctUnsendDir, rows stay unsent and a PoctUnsend log entry is made.
                    sendPoct = False
                    If (mstrCsvSavePath = PoctUnsendDir) Then
                        sendRow = False
                        sendPoct = True
                    End If


                    Dim noBomUTF8 As New System.Text.UTF8Encoding(False)


                    Try
                        'Csvへの書き込みを行う
                        Using textFile As New IO.StreamWriter(mstrCsvSavePath + strFileName + MC_EXT_TMP, True, noBomUTF8)

                            '★データ出力
                            Call WriteDataOrderUnregist(strErrorMsg, textFile, dbDataOrderUnregist, dao, dataOrdDao)
                            textFile.Close()
                            textFile.Dispose()
                        End Using

                        'ファイルコピー tmpからcsv
                        Call CopyFilefromTmpToCsv(strFileName, mstrCsvSavePath)


                    Catch ex As Exception
                        ' The full list is rewritten to PoctUnsendDir, and sendRow stops the rows
                        ' from being marked sent.
                        Output_LocalLogMsg(ex.Message)
                        bError = True
                        strErrorMsgDao = "Unable to export CSV" + Space(1) + strErrorMsgDao + " file name" + Space(1) + strFileName
                        sendRow = False

                        'Csvへの書き込みを行う
                        Using textFile As New IO.StreamWriter(PoctUnsendDir + strFileName + MC_EXT_TMP, True, noBomUTF8)

                            '★データ出力
                            Call WriteDataOrderUnregist(strErrorMsg, textFile, dbDataOrderUnregist, dao, dataOrdDao)
                            textFile.Close()
                            textFile.Dispose()
                        End Using

                        'ファイルコピー tmpからcsv
                        Call CopyFilefromTmpToCsv(strFileName, PoctUnsendDir)

                    End Try


                    '★データ更新
                    If (sendRow = True) Then
                        For i = 0 To dbDataOrderUnregist.Count - 1
                            ' Each row is updated by index from the DAO's own list, and a failed
                            ' update does not stop the loop.
                            If (dao.UpdateSendedData(dao.GetRecord(i)) = False) Then
                                ' ファイル出力成功、Update失敗時は、成功メッセージだが複数回ファイル出力されてしまう。
                                ' Ver1.7 add start
                                bError = True
                                strErrorMsgDao = "DATA_ORDER_UNREGIST Unable to update" + Space(1) + strErrorMsgDao + " file name" + Space(1) + strFileName
                                ' Ver1.7 add end

                            End If
                        Next

                    End If


                    If (sendPoct = True) Then
                        Common.Log.AddPoctunsendLog("Unable to output:" + strFileName, PoctUnsendDir)

                    End If

                    Output_LocalWarnLogMsg("DATA_ORDER_UNREGISTEnd of registry")

                End If

                ' CSV内容のチェック結果メッセージ
                If (bError = True) Then
                    strErrorMsgDao = "FILE:" + strFileName + MC_EXT_CSV + Space(1) + strErrorMsgDao
                    Output_LocalLogMsg(strErrorMsgDao)
                End If
            End Using

            ' True even when bError was set. Only an escaped exception returns False.
            bRtn = True

        Catch ex As Exception
            strErrorMsg = ex.Message
            Output_LocalLogMsg(strErrorMsg + Space(1) + strFileName)
            bRtn = False
        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------------------------------
    '
    '-     WriteDataOrderUnregist
    '-     オーダーNo.として有効な値ではなかった時の患者IDレコード存在時にユーザーIDを取得する処理を追加した。（ver2.7)
    '----------------------------------------------------------------------------------------------------
    Private Sub WriteDataOrderUnregist(ByRef strErrorMsg As String, ByRef textFile As IO.StreamWriter, _
                                       ByVal Lists As List(Of Common.DataOrderUnRegistDao.Record), _
                                       ByVal dao As Common.DataOrderUnRegistDao, _
                                      ByVal prmDataOrderDao As Common.DataOrderDao)
        ' Builds one line per record, with every field in double quotes, in this order: date,
        ' time, glucose, mark, serial number, type code, HiLo, time type, patient ID, measurer ID,
        ' order number. The count comes from Lists, but records are read from dao, so Lists must
        ' be dao's own GetAll result.
        Dim strFormatBuf As String

        Dim nCount As Integer
        Dim strUser As String

        Try
            '' データ数分ループ
            For nCount = 0 To Lists.Count - 1
                'DataOrderUnregistCSV作成

                Dim rec As Common.DataOrderUnRegistDao.Record = dao.GetRecord(nCount)

                strFormatBuf = ""
                ' MeasDay is read as yyyyMMdd and written with slashes, for example "12345678"
                ' becomes "1234/56/78". Mid returns "" past the end of a short value.
                strFormatBuf = strFormatBuf & """" & Mid(rec.MeasDay, 1, 4) & "/" & Mid(rec.MeasDay, 5, 2) & "/" & Mid(rec.MeasDay, 7, 2) & """"
                ' MeasTime is read as HHmm, for example "0930" becomes "09:30". Any seconds are
                ' dropped.
                strFormatBuf = strFormatBuf & ",""" & Mid(rec.MeasTime, 1, 2) & ":" & Mid(rec.MeasTime, 3, 2) & """"
                strFormatBuf = strFormatBuf & ",""" & rec.Glucose & """"
                strFormatBuf = strFormatBuf & ",""" & rec.Mark & """"
                strFormatBuf = strFormatBuf & ",""" & rec.SerialNo & """"            '機器識別番号
                strFormatBuf = strFormatBuf & ",""" & mstrTypeCode & """"               '機種名称コード
                ' When HiloUseKbn is "1", the column is fixed to "0". Otherwise "H" becomes "2",
                ' "L" becomes "1", and any other flag becomes "0".
                If POCTMasterRec.HiloUseKbn = "1" Then
                    strFormatBuf = strFormatBuf & ",""" & MC_DEF_HILO_USE_KBN & """"
                Else
                    Select Case rec.HlFlg
                        Case "H"
                            strFormatBuf = strFormatBuf & ",""" & "2" & """"
                        Case "L"
                            strFormatBuf = strFormatBuf & ",""" & "1" & """"
                        Case Else
                            strFormatBuf = strFormatBuf & ",""" & "0" & """"
                    End Select
                End If

                strFormatBuf = strFormatBuf & ",""" & rec.MeasTz & """"                              '時間タイプ
                ' The patient ID is looked up by order number once per row, not read from the
                ' record.
                strFormatBuf = strFormatBuf & ",""" & prmDataOrderDao.GetPatientIdbyOrderId(rec.OrderNo) & """"    '患者ID

                ' 測定者ID取得
                strUser = rec.MeasUserid

                ' Only IDs of exactly 15 dashes, 15 zeros or 15 spaces are replaced with
                ' mInitUserId. For example, 14 zeros is written unchanged.
                Select Case (rec.MeasUserid)
                    Case "".ToString.PadLeft(15, "-"c),
                            "".ToString.PadLeft(15, "0"c),
                            "".ToString.PadLeft(15, " "c)

                        strUser = mInitUserId
                End Select

                strFormatBuf = strFormatBuf & ",""" & strUser & """"

                ' The order number column is filled only when barcodes are in use (BarCordId "1").
                ' Otherwise the row still gets the column, as an empty quoted field.
                If (DataMasterRec.BarCordId = "1") Then
                    ' バーコード運用している時
                    strFormatBuf = strFormatBuf & ",""" & rec.OrderNo & """"
                Else
                    ' 未運用時（運用停止時）
                    strFormatBuf = strFormatBuf & ",""" & "" & """"
                End If

                textFile.WriteLine(strFormatBuf)

                rec = Nothing
                ' A progress line goes to the warn log after every 10,000 rows, for example after
                ' rows 10000 and 20000.
                If ((nCount + 1) Mod 10000 = 0) Then
                    ' 1万件単位でログに出力
                    Output_LocalWarnLogMsg("Number of process:" + Space(1) + CStr(nCount + 1))
                End If

            Next '' データ数分ループ

        Catch ex As Exception
            Output_LocalLogMsg("WriteDataOrderUnregist Error:" + ex.Message)
            ' The error is rethrown so the caller can switch to PoctUnsendDir, after it has been
            ' logged here.
            Throw ex
        End Try

    End Sub


    ' ver 2.0追加 START
    '----------------------------------------------------------------------------------------------------
    '
    '-     WriteCsvDataHinkai
    '-     オーダーNo.として有効な値ではなかった時の患者IDレコード存在時にユーザーIDを取得する処理を追加した。（ver2.7)
    '----------------------------------------------------------------------------------------------------
    Private Sub WriteCsvDataHinkai(ByRef strErrorMsg As String, ByRef textFile As IO.StreamWriter, _
                                   ByVal AllDataHinkai As List(Of Common.DataHinkaiDao.DataHinkai), _
                                   ByVal dao As Common.DataHinkaiDao)
        ' Same line layout as WriteDataOrderUnregist. The patient ID comes from the record itself
        ' and, when barcodes are not in use, is reshaped by getConvPatientIdDigit.
        Dim strFormatBuf As String

        Dim nCount As Integer

        Dim strUser As String
        Dim strPat As String
        Try
            '' データ数分ループ
            For nCount = 0 To AllDataHinkai.Count - 1

                Dim rec As Common.DataHinkaiDao.DataHinkai = dao.GetRecord(nCount)

                strFormatBuf = ""
                ' Same yyyyMMdd to yyyy/MM/dd reshaping as the unregistered-order writer.
                strFormatBuf = strFormatBuf & """" & Mid(rec.MeasDay, 1, 4) & "/" & Mid(rec.MeasDay, 5, 2) & "/" & Mid(rec.MeasDay, 7, 2) & """"
                strFormatBuf = strFormatBuf & ",""" & Mid(rec.MeasTime, 1, 2) & ":" & Mid(rec.MeasTime, 3, 2) & """"
                strFormatBuf = strFormatBuf & ",""" & rec.Glucose & """"
                strFormatBuf = strFormatBuf & ",""" & rec.Mark & """"
                strFormatBuf = strFormatBuf & ",""" & rec.SerialNo & """"            '機器識別番号
                strFormatBuf = strFormatBuf & ",""" & mstrTypeCode & """"               '機種名称コード

                ' Same HiLo mapping: forced to "0" when HiloUseKbn is "1", otherwise H to 2, L to
                ' 1, anything else to 0.
                If POCTMasterRec.HiloUseKbn = "1" Then
                    strFormatBuf = strFormatBuf & ",""" & MC_DEF_HILO_USE_KBN & """"
                Else
                    Select Case rec.HLFlg
                        Case "H"
                            strFormatBuf = strFormatBuf & ",""" & "2" & """"
                        Case "L"
                            strFormatBuf = strFormatBuf & ",""" & "1" & """"
                        Case Else
                            strFormatBuf = strFormatBuf & ",""" & "0" & """"
                    End Select
                End If

                strFormatBuf = strFormatBuf & ",""" & rec.MeasTz & """"                              '時間タイプ

                ' 患者IDを変換
                strPat = String.Empty
                ' With barcodes in use the stored ID is written unchanged. Otherwise it is padded,
                ' cut or stripped according to POCTMasterRec.
                If (DataMasterRec.BarCordId = "1") Then
                    ' バーコード運用している時
                    strPat = rec.PatientId
                Else
                    ' 未運用時（運用停止時）
                    ' ⇒患者IDの検討（ver2.8)
                    strPat = getConvPatientIdDigit(rec.PatientId)
                End If
                strFormatBuf = strFormatBuf & ",""" & strPat & """"                  '患者ID


                ' 測定者ID取得
                strUser = rec.MeasUserId

                ' Placeholder measurer IDs, 15 dashes, zeros or spaces, become mInitUserId.
                Select Case (rec.MeasUserId)
                    Case "".ToString.PadLeft(15, "-"c),
                            "".ToString.PadLeft(15, "0"c),
                            "".ToString.PadLeft(15, " "c)

                        strUser = mInitUserId
                End Select

                strFormatBuf = strFormatBuf & ",""" & strUser & """"

                If (DataMasterRec.BarCordId = "1") Then
                    ' バーコード運用している時
                    strFormatBuf = strFormatBuf & ",""" & rec.OrderNo & """"
                Else
                    ' 未運用時（運用停止時）
                    strFormatBuf = strFormatBuf & ",""" & "" & """"
                End If


                textFile.WriteLine(strFormatBuf)

                rec = Nothing
                ' Progress is logged every 10,000 rows, matching the other writer.
                If ((nCount + 1) Mod 10000 = 0) Then
                    ' 1万件単位でログに出力
                    Output_LocalWarnLogMsg("Number of process:" + Space(1) + CStr(nCount + 1))
                End If

            Next '' データ数分ループ

        Catch ex As Exception
            Output_LocalLogMsg("WriteCsvDataHinkai Error:" + ex.Message)
            ' Rethrown so that CreateCSVFile moves the whole export to PoctUnsendDir.
            Throw ex
        End Try

    End Sub
    ' ver 2.0追加 END

    Function getConvPatientIdDigit(ByVal prmPatientId As String) As String

        ' Fits the patient ID to ReadPatientIdDigit characters when ReadPatientIdDigitUse is "1".
        ' For example, with 8 digits "12345" becomes "00012345", and with 4 digits "123456"
        ' becomes "3456". An empty ID is returned as it is.
        Dim retPatientId As String = prmPatientId


        Try
            If POCTMasterRec.ReadPatientIdDigitUse <> "1" Then
                ' 読込み時、患者ID桁数変更なし
                Return retPatientId
            End If

            If prmPatientId.Length = 0 Then
                ' データなし
                Return retPatientId
            End If

            ' Shorter IDs are padded with leading zeros, and longer ones keep their rightmost
            ' digits. An ID already at that length is unchanged.
            If POCTMasterRec.ReadPatientIdDigit > retPatientId.Length Then
                ' 取得する数値の方が長い場合は先でパディングする
                retPatientId = retPatientId.ToString.PadLeft(POCTMasterRec.ReadPatientIdDigit, "0"c)

            ElseIf POCTMasterRec.ReadPatientIdDigit < retPatientId.Length Then
                ' 取得する数値の方が短い場合は後ろから、取得桁数分を取得する(先頭の0は別途)
                retPatientId = Strings.Right(retPatientId, POCTMasterRec.ReadPatientIdDigit)

            End If

            ' Runs after padding, so it can remove zeros just added. For example, "00012345"
            ' becomes "12345", and "0000" becomes "".
            If POCTMasterRec.ReadPatientIdPaddingDel = "1" Then
                ' '0'が先頭にある場合には削除する。
                retPatientId = retPatientId.TrimStart("0"c)
            End If

        Catch ex As Exception
            ' On an exception, the value reached so far is returned, which may be the unchanged
            ' ID.
            Output_LocalLogMsg("getConvPatientIdDigit Error:" + ex.Message)
        End Try

        Return retPatientId
    End Function

    ' Ver 2.0追加 START
#Region "ファイル移動処理"
    ''' <summary>
    ''' ファイル移動処理
    ''' </summary>
    ''' <param name="strSourcePath">　移動元</param>
    ''' <param name="strTargetPath">　移動先</param>
    ''' <remarks></remarks>
    Private Sub MoveFile(ByVal strSourcePath As String, ByVal strTargetPath As String)

        ' Deletes an existing target first, because MoveFile would not replace it. Any failure,
        ' including the move itself, is only logged.
        Try
            ' UnSendフォルダにファイルが存在してるか
            If (My.Computer.FileSystem.FileExists(strTargetPath) = True) Then

                '存在したらファイル削除
                My.Computer.FileSystem.DeleteFile(strTargetPath)

                ' ログ出力
                Output_LocalLogMsg("Delete because file exists in the destination." + Space(1) + strTargetPath)

            End If

            ' ファイル移動
            My.Computer.FileSystem.MoveFile(strSourcePath, strTargetPath)

        Catch ex As Exception
            Output_LocalLogMsg(ex.Message)
        End Try

    End Sub
#End Region

    Private Sub chkWarnLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWarnLog.CheckedChanged

        ' The switch is saved as soon as it changes, so the next Auto run restores it in
        ' Form1_Load.
        My.Settings.WARN_LOG = Common.Text.BooleanToValue(chkWarnLog.Checked)

        My.Settings.Save()

    End Sub

    Private Function CheckBeforeCreateCSVFile() As Boolean
        ' Sets mstrTypeCode from MeasExport.config, starting from MC_TYPE_CODE and creating the
        ' file if needed. A missing key is added with the default. An existing but empty key keeps
        ' the default and is logged. Any other value replaces the default.
        Dim bRtn As Boolean

        Dim strErrorMsg As String
        Dim strTypeCodeExcist As String

        Try
            strErrorMsg = String.Empty

            ' 機種名称コード初期化
            mstrTypeCode = MC_TYPE_CODE

            ' MeasExport.configの存在チェック
            If (Common.XML.IsExistMeasExport() = False) Then
                ' 存在しない場合は作成する
                Common.XML.CreateMeasExport()
            End If

            ' MeasExport.configの[csv]の[TypeCode]の値を取得する
            strTypeCodeExcist = String.Empty
            ' An empty result covers both a missing key and a key with no value. IsExistMyKey
            ' tells the two apart below.
            strTypeCodeExcist = Common.XML.GetValueByMeasExport("csv", MC_TYPECODE)

            ' MeasExport.configの[csv]の[TypeCode]の設定がない場合は新規作成
            If (strTypeCodeExcist = String.Empty) Then

                If (Common.XML.IsExistMyKey("csv", MC_TYPECODE) = False) Then
                    Common.XML.SetKeyBySettingMyConfig("csv", MC_TYPECODE)
                    Common.XML.SetValueBySettingMyConfig("csv", MC_TYPECODE, mstrTypeCode)
                Else
                    Output_LocalLogMsg("Unable to obtain model. Use initial values." & Space(1) & "MeasExport.config csv/TypeCode" & Space(1) & mstrTypeCode)
                End If

            Else ' 機種名称コードの設定がある場合
                ' The configured type code is written into every CSV row from now on.
                mstrTypeCode = strTypeCodeExcist

            End If


            bRtn = True

        Catch ex As Exception

            Output_LocalLogMsg(ex.Message)
            bRtn = False

        End Try

        ' The Auto caller ignores this result, and after an exception mstrTypeCode keeps whatever
        ' value it had reached.
        Return bRtn


    End Function

    ''' <summary>
    ''' 起動モード
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Mode As Integer
        ''' <summary>
        ''' Chosen by the constructor for any first argument other than "set", "/i" or "/e". It
        ''' needs at least three arguments after the executable.
        ''' </summary>
        Auto = 0
        ''' <summary>
        ''' Default when the program starts without arguments.
        ''' </summary>
        Manual = 1
        Setting = 2
        Import = 3
        Export = 4
    End Enum

End Class
