' Writes one patient's glucose measurements for a time range to a CSV file. The constructor stores
' the query parameters. SettingRead must run next, because it loads the rows and the file-name
' padding settings. FileExport then writes one line per row into the CSV save directory, and it
' falls back to a PoctUnsend folder under the base directory when that write fails.
Imports System.Text
Imports System.IO

Public Class CsvExport

#Region "プロパティ"
    Private _PatientId As String
    Private _StDateTime As String
    Private _EdDateTime As String
    Private _Glucose As Integer
    Private _TargetData As DataTable
    Private _IsPadding As Boolean = False
    Private _PaddingLength As Integer
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal prmId As String, ByVal prmStartDateTime As String, _
                   ByVal prmEndDateTime As String, ByVal Glucose As Integer _
                   )
        _PatientId = prmId
        _StDateTime = prmStartDateTime
        _EdDateTime = prmEndDateTime
        _Glucose = Glucose

    End Sub
#End Region

    ''' <summary>
    ''' The glucose filter is applied only when prmIsBgm is True. Returns False when there are no
    ''' rows or no master record. With no rows the padding settings are still read, so FileExport
    ''' then writes an empty file. An ID_MAX_LENGTH that Integer.Parse rejects throws to the caller.
    ''' </summary>
    Public Function SettingRead(ByVal prmIsBgm As Boolean) As Boolean
        Dim rtn As Boolean = True

        If prmIsBgm = True Then
            _TargetData = SQL.GetHinkaiData(_PatientId, _StDateTime, _EdDateTime, _Glucose)
        Else
            _TargetData = SQL.GetHinkaiData(_PatientId, _StDateTime, _EdDateTime)
        End If

        If _TargetData.Rows.Count = 0 Then
            rtn = False
        End If

        'ゼロパディング
        Dim master As DataRow = SQL.GetMasterRec()

        If IsNothing(master) Then
            Return False
        End If

        _IsPadding = (MeasExport.Common.Text.NullConvert(master("ID_ZERO_PADDING_FILENAME")) = "1")
        _PaddingLength = Integer.Parse(MeasExport.Common.Text.NullConvert(master("ID_MAX_LENGTH")))

        Return rtn
    End Function

    ''' <summary>
    ''' Writes every loaded row in the shared CSV encoding and replaces any file of the same name.
    ''' On any error it writes the same rows under PoctUnsend in the base directory and returns
    ''' False. That folder is not created here, so an error while writing there reaches the caller.
    ''' </summary>
    Public Function FileExport(ByVal prmIsBgm As Boolean) As Boolean

        Try
            Dim CsvFile As String
            Dim strFolder As String

            strFolder = SQL.GetCsvSaveDirectory2()

            If Not Directory.Exists(strFolder) Then
                Directory.CreateDirectory(strFolder)
            End If

            CsvFile = GetFileName(prmIsBgm)

            Dim strEncoding As Encoding = Common.Csv.GetEncoding()

            Using SW As StreamWriter = New StreamWriter(strFolder & "\" & CsvFile, False, strEncoding)
                Dim i As Integer
                Dim strRowData As String

                For i = 0 To _TargetData.Rows.Count - 1

                    '１行のデータを取得する
                    strRowData = GetRowData(_TargetData.Rows(i))

                    '書き込む
                    SW.Write(strRowData)

                Next

            End Using

            Return True

        Catch ex As Exception

            'エラー出力
            Dim CsvFile As String
            CsvFile = GetFileName(prmIsBgm)

            Using SW As StreamWriter = New StreamWriter(AppDomain.CurrentDomain.BaseDirectory & "PoctUnsend\" & CsvFile, False, Common.Csv.GetEncoding)
                Dim i As Integer
                Dim strRowData As String

                For i = 0 To _TargetData.Rows.Count - 1

                    '１行のデータを取得する
                    strRowData = GetRowData(_TargetData.Rows(i))

                    '書き込む
                    SW.Write(strRowData)

                Next
            End Using

            Return False

        End Try

    End Function

    Private Function GetRowData(ByVal prm As DataRow) As String
        Dim rtnStr As String = ""


        ' The field order is date, time, glucose, mark, meal and serial number; the first five are
        ' the positions that CsvImport.ConvertHinkai reads.
        rtnStr = Common.Text.GetDateByDigit8(prm("MEAS_DAY")) & "," _
            & Common.Text.GetFormatTime(prm("MEAS_TIME")) & "," _
            & prm("GLUCOSE") & "," _
            & prm("MARK") & "," _
            & prm("MEAL") & "," _
            & prm("SERIAL_NO") & vbCrLf

        Return rtnStr

    End Function

    Private Function GetFileName(ByVal prmIsBgm As Boolean) As String
        Dim rtnStr As String = ""

        Dim id As String = _PatientId

        If _IsPadding Then
            ' Example: id 123 with a padding length of 6 becomes 000123; an id that is already
            ' that long or longer is unchanged.
            id = id.PadLeft(_PaddingLength, "0"c)
        End If

        ' BGM files are named from the range start followed by 00. Other exports use the current
        ' time to the second, so two exports for one patient within the same second get the same
        ' name, and the second overwrites the first.
        If prmIsBgm Then
            rtnStr = id & "_" & _StDateTime & "00.csv"
        Else
            ' "HH" is the 24-hour clock.
            rtnStr = id & "_" & DateAndTime.Now.ToString("yyyyMMddHHmmss") & ".csv"
        End If

        Return rtnStr


    End Function

End Class
