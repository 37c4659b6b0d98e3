' Reads and deletes rows of METER_POCT_UNAME through the DBCommon given to the constructor, and
' buffers read results in a private list of three-field Record objects. Load selects every row
' ordered by SERIAL_NO, USER_ID and USER_KANANAME and hands the table to LoadDataTable, which
' clears and refills _List for GetAll and GetDataCount. isExist checks a serial number and user id
' pair in the database, while the delete methods work on the whole table or on one serial number.
' None of them updates _List.
Namespace Common


    ''' <summary> 
    ''' METER_POCT_UNAMEアクセス用DAO
    ''' </summary> 
    Public Class DataMeterPoctUnameDao : Inherits BaseDao


        ''' <summary> 
        ''' レコード格納用データクラス
        ''' </summary> 
        Public Class Record
            Private _SerialNo As String
            Private _UserId As String
            Private _UserKananame As String

            Public Property SerialNo() As String
                Get
                    Return _SerialNo
                End Get
                Set(ByVal value As String)
                    _SerialNo = value
                End Set
            End Property

            Public Property UserId() As String
                Get
                    Return _UserId
                End Get
                Set(ByVal value As String)
                    _UserId = value
                End Set
            End Property

            Public Property UserKananame() As String
                Get
                    Return _UserKananame
                End Get
                Set(ByVal value As String)
                    _UserKananame = value
                End Set
            End Property

        End Class

        Private _List As New List(Of Record)

        ''' <summary> 
        ''' コンストラクタ
        ''' </summary> 
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            ' Every query below builds on _TableName, so it is set here before any other method
            ' can run.
            _TableName = "METER_POCT_UNAME"
        End Sub

        ''' <summary> 
        ''' データをすべてリスト格納して返す
        ''' </summary> 
        ''' <returns>全データ</returns>
        Public Function [GetAll]() As List(Of Record)
            ' The same list instance is returned each time, so a later Load changes what a
            ' previous caller holds.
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
        ''' データテーブルからリストへの格納
        ''' </summary> 
        Private Sub LoadDataTable(ByVal prmdt As DataTable)

            Dim LoopCnt As Integer
            Dim rec As Record
            Dim dRow As DataRow

            ' Clearing first means each Load fully replaces the earlier contents, and an empty
            ' result table yields an empty list.
            _List.Clear()
            For LoopCnt = 0 To prmdt.Rows.Count - 1

                dRow = prmdt.Rows(LoopCnt)
                rec = New Record

                With rec
                    .SerialNo = Text.NullConvertNothing(dRow("SERIAL_NO"))
                    .UserId = Text.NullConvertNothing(dRow("USER_ID"))
                    .UserKananame = Text.NullConvertNothing(dRow("USER_KANANAME"))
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
            ' One serial number can carry several users, and this ordering keeps them together,
            ' sorted by USER_ID, with USER_KANANAME breaking ties.
            SQL &= " ORDER BY SERIAL_NO, USER_ID, USER_KANANAME"

            dt = DB.GetDataTable(SQL)

            Call LoadDataTable(dt)

        End Sub
        ''' <summary> 
        ''' 対象データの存在を調べる
        ''' </summary> 
        Public Function isExist(ByVal SerialNo As String, ByVal UserId As String) As Boolean

            Dim dt As DataTable
            Dim SQL As String

            SQL = "SELECT * FROM  " & _TableName
            SQL &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "'"
            ' Both values must match for a row to count, so a user registered only under another
            ' serial number gives False.
            SQL &= "  AND USER_ID  ='" & DB.ConvertStr(UserId) & "'"
            dt = DB.GetDataTable(SQL)

            Return (dt.Rows.Count > 0)

        End Function
        Public Function DeleteData() As Integer
            Try

                Dim rtn As Integer = 0
                Dim sql As String = ""

                ' Without a WHERE clause this removes every row, while _List keeps its old
                ' contents.
                sql = "DELETE FROM " & _TableName

                DB.ExecuteSQL(sql)
                rtn = DB.ExecuteSQLCount

                Return rtn


            Catch ex As Exception

                Return -1

            End Try
        End Function
        Public Function DeleteDatabySerial(ByVal SerialNo As String) As Integer
            Try
                Dim rtn As Integer = 0
                Dim sql As String = ""

                sql = "DELETE FROM " & _TableName
                ' Removes all users under the serial number at once. The -1 return below marks any
                ' thrown exception, which is otherwise discarded.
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
