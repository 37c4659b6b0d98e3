' Imports HCP rows from a CSV file into the table behind DataInfMeasUserDao, and exports that
' table back to CSV with the same header and column order. MeasUserImport reads every line with
' TextFieldParser and hands them to RegistCsv. RegistCsv converts and validates each row through
' LoadMeasUser, LoadMeasUserRow and isCanRegist, then writes the valid rows inside one
' transaction. The result field is shared by this chain: it is replaced at the start of each
' import, and its counters are incremented along the way. Export writes the quoted header line,
' then one quoted line per DAO record.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports CALRITIX.Common
Imports CALRITIX.Common.Csv

Public Class CSV

#Region "変数定義"
    ''' <summary>
    ''' Per-import state that RegistCsv, LoadMeasUser and MeasUserImport read and update; those
    ''' helpers need MeasUserImport to have assigned it first.
    ''' </summary>
    Dim result As ImportResult
#End Region

#Region "インポート"

    ''' <summary> HCPインポート処理</summary>
    Public Function MeasUserImport(ByVal prmFileName As String, ByVal prmDb As DBCommon) As ImportResult

        ' A fresh ImportResult makes the counters start at zero, and result stays False until the
        ' end.
        result = New ImportResult()

        Try

            Dim CsvList As New List(Of String())
            ' The whole file is read before any database work, so a read or parse error jumps to
            ' the catch with result still False.
            CsvList = GetCsvFileData(prmFileName)

            '2行目以降をDB登録
            RegistCsv(CsvList, prmDb)
            ' True means the file was read and registered; RegistCsv rethrows registration errors,
            ' and per-row outcomes are only in the counters.
            result.result = True
            Return result
        Catch ex As Exception
            ' The counters keep whatever values they reached before the failure, except that
            ' RegistCsv resets ReadCnt to 0 when it fails.
            result.errorMessage = ex.Message
            Return result
        End Try

    End Function

    ''' <summary>インポート時、患者テーブルにCSVデータを登録</summary>
    Private Sub RegistCsv(ByVal CsvList As List(Of String()), ByVal prmDb As DBCommon)
        Try
            ' Conversion runs before the transaction, so bad rows are counted and dropped without
            ' touching the database.
            Dim MeasUserList As New List(Of DataInfMeasUserDao.DataInfMeasUser)

            For i As Integer = 0 To CsvList.Count - 1

                LoadMeasUser(CsvList(i), i, MeasUserList)
            Next

            prmDb.BeginTransaction()

            Using MeasUserDao As New DataInfMeasUserDao(prmDb)

                For i As Integer = 0 To MeasUserList.Count - 1

                    ' A False from RegistCsvData counts the row in DateErrCnt and the loop
                    ' continues; only an exception aborts the batch.
                    If MeasUserDao.RegistCsvData(MeasUserList(i)) Then

                        result.ReadCnt = result.ReadCnt + 1
                    Else

                        result.DateErrCnt = result.DateErrCnt + 1
                    End If

                Next
            End Using

            prmDb.CommitTransaction()

        Catch ex As Exception
            ' On any exception the transaction is rolled back and ReadCnt is zeroed to match; the
            ' error is shown and then rethrown so MeasUserImport records it.
            prmDb.RollbackTransaction()
            result.ReadCnt = 0
            MessageBox.Show("Unable to register HCP information." & ex.Message, "HCP import")
            Throw
        End Try
    End Sub

    ''' <summary>1行目がヘッダー行か判定</summary>
    Private Function isMeasUserHeader(ByVal prmCsvRow() As String) As Boolean

        Try

            ' Rebuilds the row in the quoted form that GetMeasUserCsvTitle produces, because the
            ' parser strips the quotes; for example, the fields HCP ID and HCP name become "HCP
            ' ID","HCP name".
            Dim RowString As String = ""
            For i As Integer = 0 To prmCsvRow.Count - 1
                RowString &= GetEntryString(prmCsvRow(i))
                If i <> prmCsvRow.Count - 1 Then
                    RowString &= ","
                End If
            Next

            Dim TitleString As String = GetMeasUserCsvTitle()
            ' The title only has to be a prefix of the rebuilt row, so a header with extra
            ' trailing columns still matches.
            If RowString.IndexOf(TitleString) = 0 Then Return True

            Return False

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>測定者利用期間の変換</summary>
    Private Sub LoadMeasUser(ByVal csvRow() As String, ByVal prmRowIndex As Integer, ByRef MeasUserList As List(Of DataInfMeasUserDao.DataInfMeasUser))

        Try

            '1行目がヘッダーの場合はスキップする
            If prmRowIndex = 0 Then
                ' Only the first line is checked; a header-like row anywhere else is treated as
                ' data.
                If Me.isMeasUserHeader(csvRow) Then Return
            End If
            ' TargetCnt counts every non-header row and FildErrCnt counts those that fail
            ' conversion or validation, so TargetCnt minus FildErrCnt rows reach the database
            ' step.
            result.TargetCnt = result.TargetCnt + 1
            If LoadMeasUserRow(csvRow, MeasUserList) = False Then result.FildErrCnt = result.FildErrCnt + 1

        Catch ex As Exception

            ' A conversion exception is shown but not rethrown, so the remaining rows are still
            ' processed.
            MessageBox.Show("Unable to convert HCP information." & ex.Message, "HCP import")

        End Try
    End Sub

    ''' <summary>1行のデータ分の変換</summary>
    Private Function LoadMeasUserRow(ByVal prmCsvRow() As String, ByRef MeasUserList As List(Of DataInfMeasUserDao.DataInfMeasUser)) As Boolean

        Try

            Dim Rdata As String() = prmCsvRow


            Dim MeasUserRec As New DataInfMeasUserDao.DataInfMeasUser

            With MeasUserRec
                ' Columns 0 to 6 are fixed positions matching GetMeasUserCsvItem. A row with fewer
                ' than seven fields throws on indexing and returns False, and any extra fields are
                ' ignored.
                .User_Id = Rdata(0)
                .User_Name = Rdata(1)
                .User_Type = Rdata(2)
                .Last_Access_Datetime = Rdata(3)
                .Use_Start_Date = Rdata(4)
                .Use_End_Date = Rdata(5)
                .Update_Date = Rdata(6)
            End With

            ' Rejected rows are not added to the list, so they never reach the transaction.
            If isCanRegist(MeasUserRec) = False Then Return False
            MeasUserList.Add(MeasUserRec)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>データのDB登録可否</summary>
    Private Function isCanRegist(ByVal MeasUserRec As DataInfMeasUserDao.DataInfMeasUser) As Boolean

        Try

            '一覧入力のバリデーション項目
            If MeasUserRec.User_Id.Trim = "" Then Return False

            If MeasUserRec.User_Name.Trim = "" Then Return False

            If MeasUserRec.User_Type.Trim = "" Then Return False

            If MeasUserRec.Use_Start_Date.Trim = "" Then Return False

            If MeasUserRec.Use_End_Date.Trim = "" Then Return False

            Return True

        Catch ex As Exception

            Return False

        End Try


    End Function

#End Region

    ''' <summary>CSVファイルを読み込み、読み込んだデータを戻り値で返す</summary>
    Private Function GetCsvFileData(ByVal prmFileName As String) As List(Of String())
        Dim retList As New List(Of String())

        ' Uses the same GetEncoding as export, so an exported file is read back with the same
        ' encoding.
        Using _TextFieldParser As New TextFieldParser(prmFileName, GetEncoding())
            _TextFieldParser.TextFieldType = FieldType.Delimited
            _TextFieldParser.SetDelimiters(",")

            While _TextFieldParser.EndOfData = False
                ''レコード項目を配列へ
                retList.Add(_TextFieldParser.ReadFields)
            End While
        End Using

        Return retList
    End Function

#Region "エクスポート"

    ''' <summary> HCPエクスポート処理</summary>
    Public Shared Function MeasUserExport(ByVal prmPath As String, ByVal prmMeasDao As DataInfMeasUserDao, ByRef errMessage As String) As Boolean
        Try
            Dim list As New List(Of String)


            '配列へ格納
            list = GetMeasUSerCsvList(prmMeasDao)

            ' Passing False overwrites any existing file at prmPath.
            Using sw As New StreamWriter(prmPath, False, GetEncoding())
                '書き込む
                For i As Integer = 0 To list.Count - 1
                    sw.WriteLine(list.Item(i))
                Next
            End Using

            Return True
        Catch ex As Exception
            ' Failures return False with the message in errMessage instead of throwing.
            errMessage = ex.Message
            Return False
        End Try
    End Function

    Private Shared Function GetMeasUSerCsvList(ByVal prmMeasDao As DataInfMeasUserDao) As List(Of String)
        Dim csvList As New List(Of String)

        '先頭行へヘッダーを追加
        csvList.Add(GetMeasUserCsvTitle())

        For i As Integer = 0 To prmMeasDao.GetRecordcount - 1
            csvList.Add(GetMeasUserCsvItem(prmMeasDao.GetRecord(i)))
        Next

        Return csvList
    End Function

    Private Shared Function GetMeasUserCsvItem(ByVal prmRec As DataInfMeasUserDao.DataInfMeasUser) As String
        Dim csvItem As String = ""

        ' This column order must stay in step with the header and with LoadMeasUserRow's indices.
        csvItem = GetEntryString(prmRec.User_Id) & ","
        csvItem = csvItem & GetEntryString(prmRec.User_Name) & ","
        csvItem = csvItem & GetEntryString(prmRec.User_Type) & ","
        csvItem = csvItem & GetEntryString(prmRec.Last_Access_Datetime) & ","
        csvItem = csvItem & GetEntryString(prmRec.Use_Start_Date) & ","
        csvItem = csvItem & GetEntryString(prmRec.Use_End_Date) & ","
        csvItem = csvItem & GetEntryString(prmRec.Update_Date)

        Return csvItem
    End Function

    Private Shared Function GetMeasUserCsvTitle() As String

        Dim csvItem As String = ""

        csvItem = GetEntryString("HCP ID") & ","
        csvItem = csvItem & GetEntryString("HCP name") & ","
        csvItem = csvItem & GetEntryString("Staff category") & ","
        csvItem = csvItem & GetEntryString("Last use date") & ","
        csvItem = csvItem & GetEntryString("Use start date") & ","
        csvItem = csvItem & GetEntryString("Expiration date") & ","
        csvItem = csvItem & GetEntryString("Update date")

        Return csvItem
    End Function


    Private Shared Function GetEntryString(ByVal Value As String) As String
        ' Wraps the value in quotes and doubles any inner quotes, and Nothing becomes an empty
        ' quoted field; for example, ab"c gives "ab""c".
        Return """" & If(Value, "").Replace("""", """""") & """"
    End Function


#End Region

#Region " インポートのクラス"

    ''' <summary>インポートの結果受け渡し</summary>
    Public Class ImportResult


        ''' <summary>
        ''' True only when the file was read and RegistCsv finished without an exception.
        ''' </summary>
        Property result As Boolean
        Property errorMessage As String


        ''' <summary>日時変換できない場合のカウント</summary>
        Property DateErrCnt As Integer

        ''' <summary>取込カウント</summary>
        Property ReadCnt As Integer

        ''' <summary>項目数エラーを出したカウント</summary>
        Property FildErrCnt As Integer

        ''' <summary>
        ''' Number of rows after the header that were passed to conversion.
        ''' </summary>
        Property TargetCnt As Integer


    End Class


#End Region


End Class
