' Keeps the DATA_ORDER_RIREKI history rows, each keyed by order number, order date and index
' number. Each Load method runs a SELECT and passes the DataTable to ConvertDataTable, which
' replaces Lists with one Record per row; GetAll and GetRecordCount then read that list. Regist
' writes a single Record by checking isExist and then calling update or Insert. The GetMaxIndexNo
' overloads give the next index number for a new row. All queries go through _DB, which the
' constructors assign.
Namespace Common
    Public Class DataOrderRirekiDao
        Inherits BaseDao

        Private TableName As String = "DATA_ORDER_RIREKI"

        ''' <summary>
        ''' String values named for a Record's CompleteStatus and RegistKbn, both of which are
        ''' written to the table as quoted text.
        ''' </summary>
        Public Const DefCompleteStatusOff = "0"
        Public Const DefCompleteStatusOn = "1"
        Public Const DefRegistKbn = "0"

        Private _DB As DBCommon
#Region "Properties"

        ''' <summary>
        ''' Public, and replaced wholesale by each Load call. ConvertDataTable never returns
        ''' Nothing, so the Nothing check in GetRecordCount matters only if a caller assigns Nothing
        ''' here.
        ''' </summary>
        Public Lists As New List(Of Record)

        ''' <summary>
        ''' 全て取得
        ''' </summary>
        ''' <returns></returns>
        Public Function GetAll() As List(Of Record)
            Return Lists
        End Function

        ''' <summary>
        ''' レコード取得
        ''' </summary>
        ''' <returns></returns>
        Public Function GetRecord() As Record

            ' Returns a new Record with every property Nothing, not an entry of Lists.
            Dim rec As New Record

            Return rec

        End Function

        ''' <summary>
        ''' レコード件数
        ''' </summary>
        ''' <returns></returns>
        Public Function GetRecordCount() As Integer

            If Lists IsNot Nothing Then
                Return Lists.Count
            End If

            Return 0

        End Function

#End Region

        Public Sub New()
            MyBase.New()
            ' The connection BaseDao gives when none is handed in.
            _DB = DB
        End Sub

        Public Sub New(prmDb As DBCommon)
            MyBase.new()
            ' _DB must be set before any query, because every method here uses it directly.
            _DB = prmDb
        End Sub

        ''' <summary>
        ''' オーダーNoをキーに検索する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーＮｏ</param>
        ''' <remarks></remarks>
        Public Sub LoadbyOrderNo(prmOrderNo As String)

            Dim strSQL As String

            strSQL = "SELECT *  FROM " & TableName
            ' Matches every ORDER_DATE stored for the order number, unlike LoadbyKey, so Lists can
            ' hold history rows from several dates.
            strSQL = strSQL + " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"

            strSQL = strSQL + " ORDER BY ORDER_NO,INDEX_NO"

            Lists = ConvertDataTable(_DB.GetDataTable(strSQL))

        End Sub

        ''' <summary>
        ''' 主キーでロードする
        ''' </summary>
        ''' <param name="prmOrderNo"></param>
        ''' <param name="prmIndexNo"></param>
        ''' <remarks></remarks>
        Public Sub LoadbyPri(prmOrderNo As String, prmIndexNo As String)

            Dim strSQL As String

            strSQL = "SELECT *  FROM " & TableName
            strSQL = strSQL + " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
            ' isExist and update also match ORDER_DATE, which the table's key holds between the two.
            strSQL = strSQL + "  AND INDEX_NO ='" & EscapeSql(prmIndexNo) & "'"

            strSQL = strSQL + " ORDER BY ORDER_NO,INDEX_NO"

            ' Usually yields zero or one Record, but more when the same order and index exist
            ' under several dates.
            Lists = ConvertDataTable(_DB.GetDataTable(strSQL))

        End Sub

        ''' <summary>
        ''' オーダー№をキーにロードする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LoadbyKey(prmOrderNo As String, prmOrderDate As String)

            Dim strSQL As String

            strSQL = "SELECT *  FROM " & TableName
            strSQL = strSQL + " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
            strSQL = strSQL + " AND ORDER_DATE = '" & EscapeSql(prmOrderDate) & "'"

            ' Limited to one order date, so ORDER_NO and ORDER_DATE are constant within the result
            ' and INDEX_NO alone sets the order.
            strSQL = strSQL + " ORDER BY ORDER_NO,ORDER_DATE,INDEX_NO"

            Lists = ConvertDataTable(_DB.GetDataTable(strSQL))

        End Sub

        ''' <summary>
        ''' 値修正データ取り込み時のみ使用
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetMaxIndexNo(ByVal prmOrderNo As String) As Integer

            Dim tbl As DataTable
            Dim strSQL As String
            ' Access SQL casts with CINT where the other path uses CONVERT(INT, ...). Either way
            ' INDEX_NO is compared as a number before MAX, so stored values 2 and 10 give MAX 10
            ' and a result of 11, where a text MAX would pick 2.
            If _DB.GetDbType.ToUpper = "ACCESS" Then
                strSQL = "SELECT MAX(CINT(INDEX_NO)) + 1 AS MAX_INDEX_NO FROM " & TableName
            Else
                'Ver3.8 取得できるindexNoの上限が小さくなっていた不具合を修正
                strSQL = "SELECT MAX(CONVERT(INT,INDEX_NO)) + 1 AS MAX_INDEX_NO FROM " & TableName
            End If

            ' Covers every ORDER_DATE of the order, so numbering continues past the history of
            ' earlier dates. The two-argument overload instead restarts for each date.
            strSQL = strSQL & " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"

            tbl = _DB.GetDataTable(strSQL)

            ' An aggregate without GROUP BY returns one row even when the order has no history.
            ' MAX is then NULL, so the +1 is NULL too, and 1 is returned as the first index.
            If tbl.Rows.Count > 0 AndAlso Not tbl.Rows(0).IsNull("MAX_INDEX_NO") Then
                ' The +1 is already applied in the SQL, so the value is returned as read.
                Return Text.NullConvertZero(tbl.Rows(0).Item("MAX_INDEX_NO"))
            Else
                Return 1
            End If

        End Function

        ''' <summary>
        ''' オーダーNo.・オーダー日付の次の INDEX_NO（その日付の履歴がなければ 1）
        ''' </summary>
        Public Function GetMaxIndexNo(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Integer

            Dim strSQL As String
            ' UCase takes the type that DBCommon.Connect leaves unset as "" (not Access).
            If UCase(_DB.GetDbType) = "ACCESS" Then
                strSQL = "SELECT MAX(CINT(INDEX_NO)) AS MAX_INDEX_NO FROM " & TableName
            Else
                strSQL = "SELECT MAX(CONVERT(INT,INDEX_NO)) AS MAX_INDEX_NO FROM " & TableName
            End If
            ' The values go in as ? parameters in array order, order number first, rather than
            ' being spliced into the SQL text.
            strSQL = strSQL & " WHERE ORDER_NO = ? AND ORDER_DATE = ?"

            Dim tbl As DataTable = _DB.GetDataTable(strSQL, New Object() {prmOrderNo, prmOrderDate})
            If tbl.Rows.Count > 0 AndAlso Not IsDBNull(tbl.Rows(0).Item("MAX_INDEX_NO")) Then
                ' Here the +1 is done in code: stored indexes 1, 2 and 10 give MAX 10 and return
                ' 11. When the date has no rows, MAX is NULL and 1 is returned.
                Return CInt(tbl.Rows(0).Item("MAX_INDEX_NO")) + 1
            End If
            Return 1

        End Function

        Private Function ConvertDataTable(prmDt As DataTable) As List(Of Record)

            Dim retList As New List(Of Record)

            ' Each column goes through Text.NullConvert into a string property, including
            ' INDEX_NO, which the GetMaxIndexNo queries convert to an integer.
            For i As Integer = 0 To prmDt.Rows.Count - 1

                With prmDt
                    Dim rec As New Record
                    rec.OrderNo = Text.NullConvert(.Rows(i).Item("ORDER_NO"))
                    rec.IndexNo = Text.NullConvert(.Rows(i).Item("INDEX_NO"))
                    rec.OrderDate = Text.NullConvert(.Rows(i).Item("ORDER_DATE"))
                    rec.PatientId = Text.NullConvert(.Rows(i).Item("PATIENT_ID"))
                    rec.OrderStatus = Text.NullConvert(.Rows(i).Item("ORDER_STATUS"))
                    rec.OrderTz = Text.NullConvert(.Rows(i).Item("ORDER_TZ"))
                    rec.CompleteStatus = Text.NullConvert(.Rows(i).Item("COMPLETE_STATUS"))
                    rec.LastAccessDatetime = Text.NullConvert(.Rows(i).Item("LAST_ACCESS_DATETIME"))
                    rec.RegistKbn = Text.NullConvert(.Rows(i).Item("REGIST_KBN"))
                    rec.CompleteDatetime = Text.NullConvert(.Rows(i).Item("COMPLETE_DATETIME"))
                    retList.Add(rec)

                End With
            Next

            Return retList

        End Function


        Public Function Regist(prmRecord As Record) As Boolean

            Try

                '一度Selectを実行してKeyが存在しない場合にInsertを実行する
                If isExist(prmRecord) Then

                    update(prmRecord)

                Else

                    Insert(prmRecord)

                End If

                ' True only when both the existence check and the write finish without an
                ' exception. Any failure is caught and turned into False, and ErrMessage is not
                ' set.
                Return True

            Catch ex As Exception

                Return False

            End Try

        End Function

        ''' <summary>
        ''' Matches on all three key columns, the same ones update uses in its WHERE clause, so True
        ''' here means update targets that row.
        ''' </summary>
        Private Function isExist(prmRecord As Record) As Boolean

            Try
                Dim strSQL As String = ""

                strSQL = "SELECT * FROM " & TableName
                strSQL = strSQL & " WHERE ORDER_NO = '" & EscapeSql(prmRecord.OrderNo) & "'"
                strSQL = strSQL & "  AND ORDER_DATE ='" & EscapeSql(prmRecord.OrderDate) & "'"
                strSQL = strSQL & "  AND INDEX_NO ='" & EscapeSql(prmRecord.IndexNo) & "'"

                ' When no row matches, the function ends without a Return and so yields False, the
                ' Boolean default.
                If _DB.GetDataTable(strSQL).Rows.Count > 0 Then
                    Return True
                End If

            Catch ex As Exception

                Throw ex

            End Try

        End Function

        Private Sub Insert(prmRec As Record)

            Try

                Dim strSQL As String = ""

                ' The column list and the VALUES list must stay in the same order, because each
                ' value lands in the column at its position. Every value is quoted text, and a
                ' property left as Nothing is concatenated as the empty literal ''.
                strSQL = "INSERT INTO " & TableName & " ( "
                strSQL = strSQL & "  ORDER_NO "
                strSQL = strSQL & ", INDEX_NO "
                strSQL = strSQL & ", ORDER_DATE "
                strSQL = strSQL & ", PATIENT_ID "
                strSQL = strSQL & ", ORDER_STATUS "
                strSQL = strSQL & ", ORDER_TZ "
                strSQL = strSQL & ", COMPLETE_STATUS "
                strSQL = strSQL & ", LAST_ACCESS_DATETIME "
                strSQL = strSQL & ", REGIST_KBN "
                strSQL = strSQL & ", COMPLETE_DATETIME "
                strSQL = strSQL & " ) VALUES ( "
                ' EscapeSql doubles quotes, so an order number ab'c is written as 'ab''c'.
                strSQL = strSQL & " '" & EscapeSql(prmRec.OrderNo) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.IndexNo) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.OrderDate) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.PatientId) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.OrderStatus) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.OrderTz) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.CompleteStatus) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.LastAccessDatetime) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.RegistKbn) & "'"
                strSQL = strSQL & ",'" & EscapeSql(prmRec.CompleteDatetime) & "'"
                strSQL = strSQL & " )  "

                _DB.ExecuteSQL(strSQL)

            Catch ex As Exception

                Throw ex

            End Try


        End Sub

        Private Sub update(prmRec As Record)

            Try

                Dim strSQL As String = ""

                ' ORDER_NO, ORDER_DATE and INDEX_NO (the table's key) appear only in the WHERE clause,
                ' so the key never changes. Every other column is overwritten, with '' for properties
                ' left as Nothing.
                strSQL = "UPDATE " & TableName & " SET "

                strSQL = strSQL & "  PATIENT_ID= '" & EscapeSql(prmRec.PatientId) & "'"
                strSQL = strSQL & ", ORDER_STATUS= '" & EscapeSql(prmRec.OrderStatus) & "'"
                strSQL = strSQL & ", ORDER_TZ= '" & EscapeSql(prmRec.OrderTz) & "'"
                strSQL = strSQL & ", COMPLETE_STATUS= '" & EscapeSql(prmRec.CompleteStatus) & "'"
                strSQL = strSQL & ", LAST_ACCESS_DATETIME= '" & EscapeSql(prmRec.LastAccessDatetime) & "'"
                strSQL = strSQL & ", REGIST_KBN= '" & EscapeSql(prmRec.RegistKbn) & "'"
                strSQL = strSQL & ", COMPLETE_DATETIME= '" & EscapeSql(prmRec.CompleteDatetime) & "'"

                strSQL = strSQL & " WHERE "
                strSQL = strSQL & "  ORDER_NO ='" & EscapeSql(prmRec.OrderNo) & "'"
                strSQL = strSQL & "  AND ORDER_DATE ='" & EscapeSql(prmRec.OrderDate) & "'"
                strSQL = strSQL & "  AND INDEX_NO ='" & EscapeSql(prmRec.IndexNo) & "'"


                _DB.ExecuteSQL(strSQL)

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' A property-only holder for one history row. Every column is kept as a string, including
        ''' INDEX_NO and the date-time values.
        ''' </summary>
        Public Class Record

            Public Property OrderNo As String
            Public Property IndexNo As String
            Public Property OrderDate As String
            Public Property PatientId As String
            Public Property OrderStatus As String
            Public Property OrderTz As String
            Public Property CompleteStatus As String
            Public Property LastAccessDatetime As String
            Public Property RegistKbn As String
            Public Property CompleteDatetime As String

        End Class
    End Class
End Namespace
