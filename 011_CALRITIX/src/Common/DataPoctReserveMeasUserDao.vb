' Reads, writes and deletes rows of POCT_RESERVE_MEAS_USER, each pairing a BYOTO_ID with a USER_ID
' and carrying a REGIST_DATE. Load and LoadbyByoto fill a private list of Record objects through
' LoadDataTable, and GetAll and GetDataCount read it back. Writing takes two calls in order:
' setRecord stores a Record, then Regist looks it up by BYOTO_ID and USER_ID through the private
' isExist overload and calls update or insert accordingly. The public isExist and the delete
' methods work on the database alone and leave the buffered list unchanged.
Namespace Common
    ''' <summary>
    ''' POCT予約測定ユーザDao
    ''' </summary>
    Public Class DataPoctReserveMeasUserDao : Inherits BaseDao

        ''' <summary>
        ''' レコード格納用データクラス
        ''' </summary>
        Public Class Record
            Private _ByotoId As String
            Private _UserId As String
            Private _RegistDate As String


            Public Property ByotoId() As String
                Get
                    Return _ByotoId
                End Get
                Set(ByVal value As String)
                    _ByotoId = value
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

            Public Property RegistDate() As String
                Get
                    Return _RegistDate
                End Get
                Set(ByVal value As String)
                    _RegistDate = value
                End Set
            End Property


        End Class

        Private _List As New List(Of Record)
        ''' <summary>
        ''' Starts as an empty Record whose fields are all Nothing, so a Regist call made before
        ''' setRecord works on that empty record.
        ''' </summary>
        Private _Record As New Record

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            ' Every statement in the class uses _TableName, so it must be set before any load,
            ' lookup, write or delete.
            _TableName = "POCT_RESERVE_MEAS_USER"

        End Sub

        ''' <summary>
        ''' データをすべてリスト格納して返す
        ''' </summary>
        ''' <returns>全データ</returns>
        Public Function GetAll() As List(Of Record)
            ' Returns the live list, so the next Load or LoadbyByoto clears and refills the same
            ' instance a caller already holds.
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

            ' Each load fully replaces the list: with 4 records held and a 1-row result, exactly 1
            ' remains.
            _List.Clear()


            For LoopCnt = 0 To prmdt.Rows.Count - 1

                dRow = prmdt.Rows(LoopCnt)
                rec = New Record

                With rec
                    .ByotoId = Text.NullConvertNothing(dRow("BYOTO_ID"))
                    .UserId = Text.NullConvertNothing(dRow("USER_ID"))
                    .RegistDate = Text.NullConvertNothing(dRow("REGIST_DATE"))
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
            ' Ordering by BYOTO_ID then USER_ID groups rows by BYOTO_ID, and the list keeps that
            ' order because LoadDataTable adds rows in sequence.
            SQL &= " ORDER BY BYOTO_ID , USER_ID "
            dt = DB.GetDataTable(SQL)

            Call LoadDataTable(dt)

        End Sub

        ''' <summary>
        ''' 病棟IDを指定してデータを取得し、リストへの格納を行う
        ''' </summary>
        Public Sub LoadbyByoto(ByVal ByotoId As String)

            Dim dt As DataTable
            Dim SQL As String = String.Empty
            SQL = "SELECT * "
            SQL &= " FROM " & _TableName
            SQL &= " WHERE BYOTO_ID ='" & DB.ConvertStr(ByotoId) & "'"
            ' The WHERE clause already fixes BYOTO_ID, so in effect this orders the result by
            ' USER_ID alone.
            SQL &= " ORDER BY BYOTO_ID , USER_ID "
            dt = DB.GetDataTable(SQL)

            Call LoadDataTable(dt)

        End Sub

        ''' <summary>
        ''' 指定された病棟が登録されているか検査する
        ''' </summary>
        Public Function isExist(ByVal ByotoId As String) As Boolean
            Dim dt As DataTable
            Dim SQL As String

            SQL = "SELECT * FROM  " & _TableName
            SQL &= " WHERE BYOTO_ID ='" & DB.ConvertStr(ByotoId) & "'"
            dt = DB.GetDataTable(SQL)

            ' True if any user row exists under the BYOTO_ID, because unlike the private overload
            ' used by Regist, USER_ID is not considered.
            Return (dt.Rows.Count > 0)

        End Function

        Public Function DeleteDatabyByotoId(ByVal ByotoId As String) As Integer
            Try
                Dim rtn As Integer = 0
                Dim sql As String = ""

                sql = "DELETE FROM " & _TableName
                ' Removes every user row for the given BYOTO_ID in one statement and returns -1 if
                ' anything throws.
                sql &= " WHERE BYOTO_ID ='" & DB.ConvertStr(ByotoId) & "' "

                DB.ExecuteSQL(sql)
                rtn = DB.ExecuteSQLCount

                Return rtn

            Catch ex As Exception

                Return -1

            End Try
        End Function

        Public Function DeleteData() As Integer
            Try
                Dim rtn As Integer = 0
                Dim sql As String = ""

                ' No WHERE clause, so the whole table is emptied, while _List is not cleared.
                sql = "DELETE FROM " & _TableName
                DB.ExecuteSQL(sql)
                rtn = DB.ExecuteSQLCount

                Return rtn

            Catch ex As Exception

                Return -1

            End Try
        End Function

        Public Sub setRecord(ByVal prmRecord As DataPoctReserveMeasUserDao.Record)
            ' Stores the reference, not a copy, so changes made to prmRecord after this call are
            ' what Regist will write.
            _Record = prmRecord
        End Sub


        ''' <summary>
        ''' Upsert keyed on BYOTO_ID and USER_ID for the record last passed to setRecord. Returns
        ''' False when the lookup, insert or update throws.
        ''' </summary>
        Public Function Regist() As Boolean
            ' Neither the update path nor the insert path touches _List, so a Load or LoadbyByoto
            ' is needed to see the written row.
            Try
                '登録されている選択データを検索
                If (isExist(_Record) = True) Then
                    'あったら更新
                    update(_Record)
                Else
                    '無かったら登録
                    insert(_Record)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 選択データが存在するか検査する
        ''' </summary>
        Private Function isExist(ByVal prmRec As DataPoctReserveMeasUserDao.Record) As Boolean
            Dim dt As DataTable
            Dim SQL As String
            Dim rtn As Boolean = False

            Try
                SQL = "SELECT * FROM " & _TableName
                SQL &= " WHERE BYOTO_ID ='" & DB.ConvertStr(prmRec.ByotoId) & "' "
                SQL &= " AND USER_ID ='" & DB.ConvertStr(prmRec.UserId) & "' "
                dt = DB.GetDataTable(SQL)

                ' Any count above zero counts as existing. If the pair matched more than one row,
                ' update would change all of them, because its WHERE uses the same two columns.
                If dt.Rows.Count > 0 Then
                    rtn = True
                End If

                Return rtn

            Catch ex As Exception
                ' Any exception, including a failed query, is passed on to Regist.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' 選択データをINSERT
        ''' </summary>
        Private Sub insert(ByVal prmRec As DataPoctReserveMeasUserDao.Record)
            Dim SQL As String

            ' All three columns come from the record, and REGIST_DATE is written exactly as given,
            ' with no date formatting here.
            SQL = "INSERT INTO  " & _TableName & " ("
            SQL &= " BYOTO_ID   "
            SQL &= " ,USER_ID   "
            SQL &= " ,REGIST_DATE   "
            SQL &= " ) VALUES ("
            SQL &= " '" & DB.ConvertStr(prmRec.ByotoId) & "'"
            SQL &= " ,'" & DB.ConvertStr(prmRec.UserId) & "'"
            SQL &= " ,'" & DB.ConvertStr(prmRec.RegistDate) & "'"
            SQL &= " ) "

            DB.ExecuteSQL(SQL)

        End Sub

        ''' <summary>
        ''' 選択データにてUPDATE
        ''' </summary>
        Private Sub update(ByVal prmRec As DataPoctReserveMeasUserDao.Record)
            Dim SQL As String

            SQL = "UPDATE " & _TableName
            SQL &= " SET "
            ' Only REGIST_DATE is written, while BYOTO_ID and USER_ID serve purely as the key. A
            ' record with a different key pair therefore goes to insert as a new row rather than
            ' renaming an existing one.
            SQL &= " REGIST_DATE='" & DB.ConvertStr(prmRec.RegistDate) & "'"
            SQL &= " WHERE BYOTO_ID ='" & DB.ConvertStr(prmRec.ByotoId) & "' "
            SQL &= " AND USER_ID ='" & DB.ConvertStr(prmRec.UserId) & "' "

            DB.ExecuteSQL(SQL)

        End Sub

    End Class
End Namespace
