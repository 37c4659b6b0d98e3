' Reads and deletes rows of the INF_POCT_METER_LOCATION table through the DBCommon passed to the
' constructor, and keeps read results in an in-memory list of Record objects. Load and Loadbyp
' each build a SELECT, run it through DB.GetDataTable and pass the table to LoadDataTable, which
' clears and refills _List. GetAll, GetDataCount and RecordCount then read that list. isExist and
' the two delete methods go straight to the database and never touch _List, so after a delete the
' list keeps its old rows until the next load.
Namespace Common

    ''' <summary>
    ''' INF_POCT_METER_LOCATIONアクセス用DAO
    ''' </summary>
    Public Class DataInfPoctMeterLocationDao : Inherits BaseDao

        ''' <summary>
        ''' レコード格納用データクラス
        ''' </summary>
        Public Class Record

            ''' <summary>
            ''' Every column, including ENTRY_DATE, is held as a String exactly as LoadDataTable
            ''' assigned it, and the record does no parsing or validation.
            ''' </summary>
            Private _SerialNo As String
            Private _ByotoId As String
            Private _MachineName As String
            Private _EntryDate As String


            Public Property SerialNo() As String
                Get
                    Return _SerialNo
                End Get
                Set(ByVal value As String)
                    _SerialNo = value
                End Set
            End Property

            Public Property ByotoId() As String
                Get
                    Return _ByotoId
                End Get
                Set(ByVal value As String)
                    _ByotoId = value
                End Set
            End Property

            Public Property MachineName() As String
                Get
                    Return _MachineName
                End Get
                Set(ByVal value As String)
                    _MachineName = value
                End Set
            End Property

            Public Property EntryDate() As String
                Get
                    Return _EntryDate
                End Get
                Set(ByVal value As String)
                    _EntryDate = value
                End Set
            End Property




        End Class

        ''' <summary>
        ''' This field is public, so callers can replace or modify it directly, while every load
        ''' clears and refills this same instance rather than assigning a new one.
        ''' </summary>
        Public _List As New List(Of Record)


        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            ' Every SQL statement in the class reads _TableName, so it has to be set here before
            ' any load, lookup or delete is called.
            _TableName = "INF_POCT_METER_LOCATION"
        End Sub


        ''' <summary>
        ''' データをすべてリスト格納して返す
        ''' </summary>
        ''' <returns>全データ</returns>
        Public Function [GetAll]() As List(Of Record)
            ' Returns the live list, not a copy, so when a later Load or Loadbyp clears and
            ' refills it, a reference taken earlier sees the new contents.
            Return _List
        End Function

        ''' <summary>
        ''' データ件数取得
        ''' </summary>
        ''' <returns>データ件数</returns>
        Public Function GetDataCount() As Integer
            Return _List.Count
        End Function



        ''' <summary>
        ''' Replaces the list with only the rows whose SERIAL_NO equals prmSerialNo. They come in
        ''' whatever order the database returns, since no ORDER BY is given, and no match leaves the
        ''' list empty.
        ''' </summary>
        Public Sub Loadbyp(ByVal prmSerialNo As String)
            Dim dt As DataTable
            Dim SQL As String = ""

            SQL = " SELECT * FROM " & _TableName & " "
            SQL &= " WHERE SERIAL_NO ='" & DB.ConvertStr(prmSerialNo) & "' "

            dt = DB.GetDataTable(SQL)

            Call LoadDataTable(dt)
        End Sub


        ''' <summary>
        ''' 現在取得されているレコード数を返す
        ''' </summary>
        Public Function RecordCount() As Integer

            ' Guards against a caller having set the public _List to Nothing, which GetDataCount
            ' does not check for.
            If _List Is Nothing Then
                Return 0
            End If

            Return _List.Count

        End Function


        ''' <summary>
        ''' データテーブルからリストへの格納
        ''' </summary>
        Private Sub LoadDataTable(ByVal prmdt As DataTable)

            Dim LoopCnt As Integer
            Dim rec As Record
            Dim dRow As DataRow

            ' Clearing first makes each load a full replacement: a list holding 5 records that is
            ' given a 2-row table ends with exactly 2, and a 0-row table leaves it empty.
            _List.Clear()
            For LoopCnt = 0 To prmdt.Rows.Count - 1

                dRow = prmdt.Rows(LoopCnt)
                rec = New Record

                With rec
                    .SerialNo = Text.NullConvertNothing(dRow("SERIAL_NO"))
                    .ByotoId = Text.NullConvertNothing(dRow("BYOTO_ID"))
                    .MachineName = Text.NullConvertNothing(dRow("MACHINE_NAME"))
                    .EntryDate = Text.NullConvertNothing(dRow("ENTRY_DATE"))
                End With

                _List.Add(rec)
            Next

        End Sub


        ''' <summary>
        ''' データ取得しリストへ格納
        ''' </summary>
        Public Sub Load()
            Dim dt As DataTable
            Dim SQL As String = String.Empty

            SQL = "SELECT * "
            SQL &= " FROM " & _TableName
            ' Rows arrive sorted by SERIAL_NO, so after Load, GetAll returns records in that
            ' order.
            SQL &= " ORDER BY SERIAL_NO "

            dt = DB.GetDataTable(SQL)

            Call LoadDataTable(dt)

        End Sub

        ''' <summary>
        ''' 対象データの存在を調べる
        ''' </summary>
        Public Function isExist(ByVal SerialNo As String) As Boolean

            Dim dt As DataTable
            Dim SQL As String

            SQL = "SELECT * FROM  " & _TableName
            SQL &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "'"
            dt = DB.GetDataTable(SQL)

            ' One or more matching rows count as present, and the answer comes from the database,
            ' not from _List.
            Return (dt.Rows.Count > 0)

        End Function

        Public Function DeleteData() As Integer
            Try

                Dim rtn As Integer = 0
                Dim sql As String = ""

                ' With no WHERE clause this removes every row in the table, and _List is left as
                ' it was.
                sql = "DELETE FROM " & _TableName

                DB.ExecuteSQL(sql)
                ' ExecuteSQLCount is read only after ExecuteSQL returns, so its value belongs to
                ' this DELETE.
                rtn = DB.ExecuteSQLCount

                Return rtn


            Catch ex As Exception

                ' Any exception is discarded and reported as -1, so callers must check the return
                ' value because nothing is thrown to them.
                Return -1

            End Try
        End Function

        Public Function DeleteDatabySerial(ByVal SerialNo As String) As Integer
            Try
                Dim rtn As Integer = 0
                Dim sql As String = ""

                sql = "DELETE FROM " & _TableName
                ' Removes every row carrying this serial number in one statement, with the same -1
                ' result on any exception as DeleteData.
                sql &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "' "

                DB.ExecuteSQL(sql)
                rtn = DB.ExecuteSQLCount

                Return rtn

            Catch ex As Exception

                Return -1

            End Try
        End Function

    End Class
End Namespace
