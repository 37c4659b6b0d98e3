' Imports a patient's glucose CSV file into the database and records the outcome in log files.
' Callers construct it with a patient ID and file path, call LoadData to load the patient's time
' zones and the save directory, and then call Import. Import reads each non-empty line,
' ConvertHinkai validates it and converts it into a DataHinkai, and RegistHinkai inserts it unless
' an identical measurement already exists. Accepted and rejected lines are copied as they are into
' LOG and ERR files, a RESULT file summarises the run, and the source CSV is then deleted.
Imports System.Text
Imports System.IO

''' <summary>
''' CSV呼び出し元に持たせるクラスの場所
''' </summary>
''' <remarks></remarks>
Public Class CsvImport

#Region "テキストフィールド"
    ''' <summary>
    ''' Each of these names serves both as a subfolder under the CSV save directory and as a file
    ''' name prefix.
    ''' </summary>
    Private Const _SAVE_LOG_FILE As String = "LOG"                  'ログ
    Private Const _ERR_LOG_FILE As String = "ERR"                   'エラーログ
    Private Const _RESULT_LOG_FILE As String = "RESULT"             '結果ログ
#End Region

#Region "プロパティ"
    Private _CsvFilePath As String                               'CSVファイルフルパス
    Private _PatientId As String                                 'パラメータに格納されていたが想定しない結果になる可能性が無いため

    ''' <summary>
    ''' Import tags every row it builds with Csv.
    ''' </summary>
    Enum InputFlgDiv
        Normal
        Input
        Csv
        eSmbg
        Smart
    End Enum

    'データ受け渡し用
    Public Class DataHinkai
        ''' <summary>
        ''' Filled from the constructor's patient ID, never from the file contents.
        ''' </summary>
        Public PatientId As String            '患者ID
        Public MeasDay As String              '測定日
        Public MeasTime As String             '測定時刻
        Public Seq As Integer                 'シーケンス番号
        Public Glucose As Integer             '血糖値
        Public Meal As String                 '食事マーク
        Public Mark As String                 'マーク情報
        ''' <summary>
        ''' The yyyyMMdd day the reading is filed under; it can be the day before MeasDay, as
        ''' decided in ConvertHinkai.
        ''' </summary>
        Public SaveDay As String              '保存日
        Public Save_Tz As String              '時間帯　タイムゾーン
        Public InputFlg As InputFlgDiv        '入力方法 0:機器 1:手入力 2:CSV取込 3:eSMBG
    End Class

    Private _HinkaiData As List(Of DataHinkai)

    Private _SaveData As List(Of String)
    Private _ErrData As List(Of String)

    Private _Timezone As DataTable
    Private _CsvSaveDirectoryPath As String
    Private _TimezoneMng As TimezoneMng


    ''' <summary>
    ''' Set once per Import so that the LOG, ERR and RESULT names share one timestamp.
    ''' </summary>
    Private _ImportDateTime As DateTime
    Private _resultFilePath As String
    ''' <summary>
    ''' Set by MakeErrLog and quoted in the RESULT text, which is why Import calls MakeErrLog before
    ''' MakeResultLog.
    ''' </summary>
    Private _errFilePath As String
    Private _logFilePath As String

#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal PatientId As String, ByVal filePath As String)
        _PatientId = PatientId
        _CsvFilePath = filePath
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when every non-empty line was stored. The logs are written before the
    ''' source file is deleted, so if writing a log or deleting throws, the result is False and the
    ''' CSV stays in place. After a normal run the file is deleted even when rows were rejected, and
    ''' those rows then survive only in the ERR file.
    ''' </summary>
    Public Function Import() As Boolean
        Dim Result As Boolean = False
        Dim errMsg As New List(Of String)

        Try
            _ImportDateTime = DateAndTime.Now

            _SaveData = New List(Of String)()
            _ErrData = New List(Of String)

            Result = ImportExeCute(_SaveData, _ErrData)

            ' LOG and ERR files are created only when they have lines to hold.
            If 0 < _SaveData.Count Then
                MakeSaveLog(_SaveData)
            End If
            If 0 < _ErrData.Count Then
                MakeErrLog(_ErrData)
            End If

            'ResultFileに書き込む
            MakeResultLog()

            '取込済みファイルを削除する
            System.IO.File.Delete(_CsvFilePath)

            Return Result

        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "ログ出力処理群"
    ''' <summary>
    ''' result情報出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeResultLog()
        Dim logFolder As String
        Dim logFileName As String

        'フォルダ作成
        logFolder = _CsvSaveDirectoryPath & "\" & _RESULT_LOG_FILE
        If Not Directory.Exists(logFolder) Then
            Directory.CreateDirectory(logFolder)
        End If

        '文字列整形
        logFileName = _RESULT_LOG_FILE & "_" & _PatientId & "_" & _ImportDateTime.ToString("yyyyMMddHHmmss") & ".log"

        _resultFilePath = logFolder & "\" & logFileName

        Dim strEncoding As Encoding = MeasExport.Common.Csv.GetEncoding()

        '---CSVデータ書き込み
        Dim streamWriter As New StreamWriter(_resultFilePath, False, strEncoding)

        'ファイル出力文字列作成
        Dim fileStr As String = ""
        If _ErrData.Count = 0 Then
            fileStr = "[OK] Data is registered."
        Else
            ' With three rejected lines the text starts "[NG] 3 data is not registered." and ends
            ' with the ERR file path.
            fileStr = "[NG] " & CType(_ErrData.Count, String) & " data is not registered. [Error data file: " & _errFilePath & " ]"
        End If

        '書き込み
        streamWriter.Write(fileStr)

        '最後に閉じる。
        streamWriter.Close()
    End Sub

    ''' <summary>
    ''' Err情報のCSV出力
    ''' </summary>
    ''' <param name="prmErrData"></param>
    ''' <remarks></remarks>
    Private Sub MakeErrLog(ByVal prmErrData As List(Of String))

        Dim logFolder As String
        Dim logFileName As String
        Dim strEncoding As Encoding

        '---ログファイル作成処理実行

        'フォルダ作成
        logFolder = _CsvSaveDirectoryPath & "\" & _ERR_LOG_FILE
        If Not Directory.Exists(logFolder) Then
            Directory.CreateDirectory(logFolder)
        End If

        '文字列整形
        logFileName = _ERR_LOG_FILE & "_" & Me.GetFileName()
        _errFilePath = logFolder & "\" & logFileName

        strEncoding = MeasExport.Common.Csv.GetEncoding()

        '---CSVデータ書き込み
        Dim streamWriter As New StreamWriter(_errFilePath, False, strEncoding)

        Dim i As Integer
        For i = 0 To prmErrData.Count - 1
            Dim oneRowText As String

            oneRowText = prmErrData(i) & vbCrLf

            '書き込み
            streamWriter.Write(oneRowText)
        Next

        '最後に閉じる。
        streamWriter.Close()

    End Sub

    ''' <summary>
    ''' SAVE情報のCSV出力
    ''' </summary>
    ''' <param name="prmSaveData"></param>
    ''' <remarks></remarks>
    Private Sub MakeSaveLog(ByVal prmSaveData As List(Of String))

        Dim logFolder As String
        Dim logFileName As String
        Dim strEncoding As Encoding

        '---ログファイル作成処理実行

        'フォルダ作成
        logFolder = _CsvSaveDirectoryPath & "\" & _SAVE_LOG_FILE
        If Not Directory.Exists(logFolder) Then
            Directory.CreateDirectory(logFolder)
        End If

        '文字列整形
        logFileName = _SAVE_LOG_FILE & "_" & Me.GetFileName()
        _logFilePath = logFolder & "\" & logFileName

        strEncoding = MeasExport.Common.Csv.GetEncoding()

        '---CSVデータ書き込み
        Dim streamWriter As New StreamWriter(_logFilePath, False, strEncoding)

        Dim i As Integer
        For i = 0 To prmSaveData.Count - 1
            Dim oneRowText As String

            oneRowText = prmSaveData(i) & vbCrLf

            '書き込み
            streamWriter.Write(oneRowText)
        Next

        '最後に閉じる。
        streamWriter.Close()

    End Sub

    Private Function GetFileName() As String
        Dim rtnStr As String = ""

        rtnStr = _PatientId & "_" & _ImportDateTime.ToString("yyyyMMddHHmmss") & ".csv"

        Return rtnStr

    End Function

#End Region

    ''' <summary>
    ''' Each line is handled on its own, so a bad line does not stop the lines after it. Fields are
    ''' split on every comma, with no quoting. Returns True only if no line was rejected. If opening
    ''' or reading the file throws, it returns False and the lists keep the lines handled so far;
    ''' Import still writes the logs and deletes the file.
    ''' </summary>
    Private Function ImportExeCute(ByRef SaveDataList As List(Of String), ByRef ErrDataList As List(Of String)) As Boolean
        Dim oneRowText As String
        Dim Result As Boolean

        Try
            Dim ReadReader As New StreamReader(_CsvFilePath, MeasExport.Common.Csv.GetEncoding())

            'データの読み込み
            oneRowText = ReadReader.ReadLine()
            ' ReadLine gives Nothing at end of file, which ends the loop. Empty lines are skipped
            ' and the rows after them are still read.
            While oneRowText IsNot Nothing
                If oneRowText = "" Then
                    oneRowText = ReadReader.ReadLine()
                    Continue While
                End If
                Dim Texts() As String = Split(oneRowText, ",")
                Result = DataRegist(Texts)
                If Result Then
                    SaveDataList.Add(oneRowText)
                Else
                    ErrDataList.Add(oneRowText)
                End If

                oneRowText = ReadReader.ReadLine()
            End While
            Dim allResult As Boolean
            If 0 < ErrDataList.Count Then
                allResult = False
            Else
                allResult = True
            End If

            ReadReader.Close()
            Return allResult
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function DataRegist(ByVal prmText() As String) As Boolean
        Dim hinkaiData As New DataHinkai

        If Not ConvertHinkai(prmText, hinkaiData) Then
            Return False
        End If

        If Not RegistHinkai(hinkaiData) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The duplicate check and the insert share one transaction. A row whose patient, day, time and
    ''' glucose already exist is rolled back and reported as failed, so importing the same file a
    ''' second time sends every line to the ERR file.
    ''' </summary>
    Private Function RegistHinkai(ByVal prmHinkai As DataHinkai) As Boolean
        Dim IsResult As Boolean = False

        mainForm.DB.BeginTransaction()
        Try
            Dim IsExist As Boolean = SQL.GetExistHinkai(prmHinkai.PatientId, prmHinkai.MeasDay, prmHinkai.MeasTime, prmHinkai.Glucose)
            If Not IsExist Then
                SQL.InsertHinkai(prmHinkai)
            Else
                mainForm.DB.RollbackTransaction()
                Return IsResult
            End If

            mainForm.DB.CommitTransaction()
            Return True

        Catch ex As Exception
            mainForm.DB.RollbackTransaction()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Requires at least five fields and ignores any beyond them. Checks run in field order, and
    ''' the first failure returns False with HinkaiData partly filled; for example, a valid date and
    ''' time followed by text in the glucose field fail at Com_IsNumeric. An exception, such as a
    ''' glucose value too large for Integer or a missing _TimezoneMng because LoadData was not
    ''' called, also gives False.
    ''' </summary>
    Private Function ConvertHinkai(ByVal prmText() As String, ByRef HinkaiData As DataHinkai) As Boolean
        Dim Result As Boolean = False
        Dim buf As String

        Try
            If IsNothing(prmText) Then
                Return Result
            End If
            If prmText.Length < 5 Then
                Return Result
            End If

            HinkaiData.PatientId = _PatientId

            buf = prmText(0)
            If Not IsDate(buf) Then
                Return Result
            End If
            ' IsDate accepts any date text the current culture can parse; the stored form is
            ' always eight digits, yyyyMMdd.
            HinkaiData.MeasDay = CType(buf, Date).ToString("yyyyMMdd")

            buf = prmText(1)
            If Not MeasExport.Common.Text.isTimeFormat(buf) Then
                Return Result
            End If
            HinkaiData.MeasTime = MeasExport.Common.Text.GetConvertTimeToString(buf)

            ' Imported rows always get sequence 0.
            HinkaiData.Seq = 0

            buf = prmText(2)
            If Not MeasExport.Common.Text.Com_IsNumeric(buf) Then
                Return Result
            End If
            HinkaiData.Glucose = CType(buf, Integer)

            buf = prmText(3)
            HinkaiData.Mark = buf

            buf = prmText(4)
            HinkaiData.Meal = buf

            ' Both the time zone index and the day shift come from the patient's time zone table.
            ' When IsDateOver is True the reading is filed under the previous day, so a MeasDay of
            ' D gives a SaveDay of D minus one day.
            HinkaiData.Save_Tz = _TimezoneMng.GetTimeZoneIdx(HinkaiData.MeasTime)
            If _TimezoneMng.IsDateOver(HinkaiData.MeasTime) Then
                HinkaiData.SaveDay = CDate(MeasExport.Common.Text.GetDateByDigit8(HinkaiData.MeasDay)).AddDays(-1).ToString("yyyyMMdd")
            Else
                HinkaiData.SaveDay = CDate(MeasExport.Common.Text.GetDateByDigit8(HinkaiData.MeasDay)).ToString("yyyyMMdd")
            End If
            HinkaiData.InputFlg = InputFlgDiv.Csv
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "事前処理"

    ''' <summary>
    ''' Data取得/各設定
    ''' </summary>
    ''' <param name="errMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadData(ByRef errMessage As String) As Boolean
        Try
            _Timezone = SQL.GetTimezoneInfo(_PatientId)

            If _Timezone.Rows.Count = 0 Then
                errMessage = " Patient ID:" & _PatientId & " time zone is not registered."
                Return False
            End If

            _TimezoneMng = New TimezoneMng(_Timezone)

            ' CsvExport.FileExport takes its output folder from this same call, so the log folders
            ' sit inside the export folder.
            _CsvSaveDirectoryPath = SQL.GetCsvSaveDirectory2

            If _CsvSaveDirectoryPath = "" Then
                errMessage = " CSV save-to file is not set. "
                Return False
            End If

            Return True
        Catch ex As Exception
            errMessage = ex.Message
            Return False
        End Try
    End Function

#End Region

#Region "事前チェック処理書き散らかし"

    ''' <summary>
    ''' A stricter row check than ConvertHinkai: it needs at least eight fields, an eight-digit date
    ''' that forms a valid date, a four-digit numeric time and a numeric first glucose value. For
    ''' example, 0930 passes the time check, while 930 or 9:30 fails.
    ''' </summary>
    Private Function DataCheck(ByVal prmText As String()) As Boolean

        Try

            If IsNothing(prmText) Then
                Return False
            End If

            If prmText.Length < 8 Then
                Return False
            End If

            '日付
            Dim strDate As String = prmText(0)
            '　数値的妥当性
            If Not MeasExport.Common.Text.Com_IsNumeric(strDate) Then
                Return False
            End If
            '　8桁妥当性
            If strDate.Length <> 8 Then
                Return False
            End If
            '　日付妥当性
            If Not IsDate(MeasExport.Common.Text.GetDateByDigit8(strDate)) Then
                Return False
            End If

            '時刻
            Dim strTime As String = prmText(1)
            '　数値的妥当性
            If Not MeasExport.Common.Text.Com_IsNumeric(strTime) Then
                Return False
            End If
            '　4桁妥当性
            If strTime.Length <> 4 Then
                Return False
            End If

            '血糖値１
            Dim strGulco1 As String = prmText(2)
            '　数値的妥当性
            If Not MeasExport.Common.Text.Com_IsNumeric(strGulco1) Then
                Return False
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

End Class
