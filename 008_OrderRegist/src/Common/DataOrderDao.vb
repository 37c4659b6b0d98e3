' Reads and writes order rows in the DATA_ORDER table, where each row is keyed by order number and
' date. LoadByOrderNo and LoadByOrderSearchCondition fill the private _List buffer, and callers
' then read it through GetRecordCount and GetRecord. Regist, RegistRecOrderEasy and UpdateComplete
' write rows, and GetOrderEntryDiv and the IsExists checks query by order number to decide how a
' new entry may be registered. Every statement is built by string concatenation, with text values
' passed through EscapeSql, and is run through MainWindow.DB. The IsExists checks also clear
' _List, so read the buffer before calling them.
Imports OrderRegist.Common

Namespace Common
Public Class DataOrderDao
    Inherits BaseDao

#Region "扱うテーブルに関する情報"
    ''' <summary>
    ''' Holds the rows from the most recent load. LoadByOrderNo, LoadByOrderSearchCondition and both
    ''' IsExists checks clear it first, so it never mixes results from two calls.
    ''' </summary>
    Private _List As New List(Of Record)
#End Region

    Public Sub New()
        ' _TableName comes from BaseDao, and every query below puts this value after FROM, INTO or
        ' UPDATE.
        Me._TableName = "DATA_ORDER"
    End Sub

#Region "Insert"

    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    Public Sub CreateTable()
        ' The primary key is ORDER_NO together with ORDER_DATE, so a table made by this statement
        ' holds one row per order number and date.
        Dim Sql As String = "CREATE TABLE DATA_ORDER (   ORDER_NO TEXT(15)   ,ORDER_DATE   TEXT(8)   ,PATIENT_ID   TEXT(15)  ,ORDER_STATUS TEXT  ,ORDER_TZ TEXT  ,COMPLETE_STATUS TEXT  ,LAST_ACCESS_DATETIME TEXT  ,REGIST_KBN TEXT  ,COMPLETE_DATETIME TEXT  ,CONSTRAINT PrimaryKey PRIMARY KEY (ORDER_NO, ORDER_DATE) )"
        MainWindow.DB.ExecuteSQL(Sql)
    End Sub
#End Region
#Region "GetList"
    Public Const DefCompleteStatusOff As String = "0"
    Public Const DefCompleteStatusOn As String = "1"
    Public Const DefRegistKbn As String = "0"
    Public Const DefRegistKbnOn As String = "1"

    Public Function GetRecordCount() As Integer
        Return _List.Count
    End Function

    ''' <summary>
    ''' The index must lie between 0 and GetRecordCount() - 1, or the List(Of T) indexer throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function [GetRecord](ByVal idx As Integer) As Record
        Return _List(idx)
    End Function
    ''' <summary>
    ''' オーダー番号でリストを作成
    ''' </summary>
    ''' <param name="prmOrderNo">検索オーダー番号</param>
    ''' <remarks></remarks>
    Public Sub LoadByOrderNo(ByVal prmOrderNo As String)
        Dim Sql As String = ""
        ' Matches the order number exactly, unlike the prefix LIKE used by the search. The result
        ' covers every date stored under that number.
        Sql = "SELECT * FROM " & Me._TableName & " WHERE ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
        ' The buffer is cleared before the query runs, so if GetDataTable throws, the buffer is
        ' left empty rather than holding old rows.
        Me._List.Clear()
        Dim dt As DataTable = MainWindow.DB.GetDataTable(Sql, False)
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                Me._List.Add(ConvertRow(dt.Rows(i)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' オーダー登録用検索
    ''' </summary>
    ''' <param name="prmRec">検索レコード</param>
    ''' <remarks></remarks>
    Public Sub LoadByOrderSearchCondition(ByVal prmRec As Record)
        Try
            Dim dt As DataTable = Nothing
            ' The WHERE text is built first. It always contains the patient join condition, so the
            ' comma join below acts as an inner join on PATIENT_ID.
            Dim Sqlcondition As String = Me.GetOrderSearchString(prmRec)
            Dim Sqlw As String = ""
            Dim Sqlp As String = "SELECT "
            Sqlp += " O.ORDER_NO "
            Sqlp += " ,O.ORDER_DATE "
            Sqlp += " ,O.PATIENT_ID "
            Sqlp += " ,O.ORDER_STATUS "
            Sqlp += " ,O.ORDER_TZ "
            Sqlp += " ,O.COMPLETE_STATUS "
            Sqlp += " ,O.LAST_ACCESS_DATETIME "
            Sqlp += " ,O.REGIST_KBN "
            Sqlp += " ,O.COMPLETE_DATETIME "
            Sqlp += " ,P.PATIENT_NM "
            Sqlp += " ,P.NAME_KANA "
            Sqlp += " FROM " & Me._TableName & " O "
            ' The comma form joins DATA_ORDER with INF_PATIENT. Only the join condition from
            ' GetOrderSearchString keeps this from becoming a cross product.
            Sqlp += " ,INF_PATIENT P "
            If Sqlcondition <> "" Then
                Sqlw += " WHERE " & Sqlcondition
            End If
            Sqlp += Sqlw
            ' Orders the rows by order number, then patient, then date, so all dates of one order
            ' sit together in _List.
            Sqlp += " ORDER BY O.ORDER_NO"
            Sqlp += " ,O.PATIENT_ID"
            Sqlp += " ,O.ORDER_DATE"
            Me._List.Clear()
            dt = MainWindow.DB.GetDataTable(Sqlp, False)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Uses ConvertRowPlusPatient because this SELECT also returns PATIENT_NM and
                    ' NAME_KANA, which the plain ConvertRow would ignore.
                    Me._List.Add(ConvertRowPlusPatient(dt.Rows(i)))
                Next
            End If
        Catch ex As Exception
            ' Rethrows with the original stack. The buffer may already be cleared at this point.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds an AND-joined filter from whichever fields of prmRec are non-empty. Each clause adds
    ''' " AND " only when text already exists. For example, OrderNo "A1" and PatientKana "ヤ" produce
    ''' "O.ORDER_NO LIKE 'A1%' AND P.NAME_KANA LIKE 'ヤ%' AND  P.PATIENT_ID = O.PATIENT_ID ".
    ''' </summary>
    Private Function GetOrderSearchString(ByVal prmRec As Record) As String
        Dim conditions As String = ""
        If prmRec.OrderNo <> "" Then
            ' The trailing % makes every text criterion a prefix match, so "12" also finds "123".
            conditions = "O.ORDER_NO LIKE '" & EscapeSql(prmRec.OrderNo) & "%'"
        End If
        If prmRec.PatientId <> "" Then
            If conditions <> "" Then conditions += " AND "
            conditions += "O.PATIENT_ID LIKE '" & EscapeSql(prmRec.PatientId) & "%'"
        End If

        If prmRec.PatientName <> "" Then
            If conditions <> "" Then conditions += " AND "
            conditions += "P.PATIENT_NM LIKE '" & EscapeSql(prmRec.PatientName) & "%'"
        End If

        If prmRec.PatientKana <> "" Then
            If conditions <> "" Then conditions += " AND "
            conditions += "P.NAME_KANA LIKE '" & EscapeSql(prmRec.PatientKana) & "%'"
        End If

        If conditions <> "" Then conditions += " AND "
        ' Added unconditionally, so the returned string is never empty and the search always joins
        ' orders to patients.
        conditions += " P.PATIENT_ID = O.PATIENT_ID "

        If prmRec.OrderDate <> "" Then
            If conditions <> "" Then conditions += " AND "
            ' CDate must be able to parse OrderDate, or it throws and the exception reaches the
            ' caller through LoadByOrderSearchCondition. The reformatted date is used as a prefix.
            conditions += "O.ORDER_DATE LIKE '" & Text.GetDateYMD(CDate(prmRec.OrderDate)) & "%'"
        End If

        ' AndAlso keeps CDbl from running on an empty string. A value that parses to 9 adds no
        ' clause, and any non-numeric text throws.
        If prmRec.OrderTz <> "" AndAlso CDbl(prmRec.OrderTz) <> 9 Then
            If conditions <> "" Then conditions += " AND "
            conditions += "O.ORDER_TZ LIKE '" & EscapeSql(prmRec.OrderTz) & "%'"
        End If

        ' A value that parses to 0 adds no filter. Otherwise the number is cast to
        ' Structures.OrderStatusDiv, and the text from GetOrderFlgbyStatus is placed inside IN ( )
        ' unchanged, so it has to be a valid SQL list.
        If prmRec.OrderStatus <> "" AndAlso CDbl(prmRec.OrderStatus) <> 0 Then
            If conditions <> "" Then conditions += " AND "
            conditions += "O.ORDER_STATUS IN (" & Text.GetOrderFlgbyStatus(CType(CInt(prmRec.OrderStatus), Structures.OrderStatusDiv)) & ") "
        End If

        ' A value that parses to 2 leaves completion unfiltered. Any other value is matched
        ' exactly as a single quoted literal.
        If prmRec.CompleteStatus <> "" AndAlso CDbl(prmRec.CompleteStatus) <> 2 Then
            If conditions <> "" Then conditions += " AND "
            conditions += "O.COMPLETE_STATUS IN ('" & EscapeSql(prmRec.CompleteStatus) & "') "
        End If

        ' Same rule as the completion filter: 2 means no filter on REGIST_KBN, and any other value
        ' is matched exactly.
        If prmRec.RegistKbn <> "" AndAlso CDbl(prmRec.RegistKbn) <> 2 Then
            If conditions <> "" Then conditions += " AND "
            conditions += "O.REGIST_KBN IN ('" & EscapeSql(prmRec.RegistKbn) & "') "
        End If
        Return conditions
    End Function

    ''' <summary>
    ''' Maps one joined row to a Record. The three key columns go through NullConvertNothing while
    ''' the rest, including the patient name and kana, go through NullConvert.
    ''' </summary>
    Private Function ConvertRowPlusPatient(ByVal prmrow As DataRow) As Record
        Dim rec As New Record()
        With rec
            .OrderNo = Text.NullConvertNothing(prmrow("ORDER_NO"))
            .OrderDate = Text.NullConvertNothing(prmrow("ORDER_DATE"))
            .PatientId = Text.NullConvertNothing(prmrow("PATIENT_ID"))
            .OrderStatus = Text.NullConvert(prmrow("ORDER_STATUS"))
            .OrderTz = Text.NullConvert(prmrow("ORDER_TZ"))
            .CompleteStatus = Text.NullConvert(prmrow("COMPLETE_STATUS"))
            .LastAccessDatetime = Text.NullConvert(prmrow("LAST_ACCESS_DATETIME"))
            .RegistKbn = Text.NullConvert(prmrow("REGIST_KBN"))
            .CompleteDatetime = Text.NullConvert(prmrow("COMPLETE_DATETIME"))
            .PatientName = Text.NullConvert(prmrow("PATIENT_NM"))
            .PatientKana = Text.NullConvert(prmrow("NAME_KANA"))
        End With
        Return rec
    End Function

    ''' <summary>
    ''' Same mapping as ConvertRowPlusPatient but without the two patient columns, which the plain
    ''' SELECT * on DATA_ORDER does not return.
    ''' </summary>
    Private Function ConvertRow(ByVal prmrow As DataRow) As Record
        Dim r As New Record()
        With r
            .OrderNo = Text.NullConvertNothing(prmrow("ORDER_NO"))
            .OrderDate = Text.NullConvertNothing(prmrow("ORDER_DATE"))
            .PatientId = Text.NullConvertNothing(prmrow("PATIENT_ID"))
            .OrderStatus = Text.NullConvert(prmrow("ORDER_STATUS"))
            .OrderTz = Text.NullConvert(prmrow("ORDER_TZ"))
            .CompleteStatus = Text.NullConvert(prmrow("COMPLETE_STATUS"))
            .LastAccessDatetime = Text.NullConvert(prmrow("LAST_ACCESS_DATETIME"))
            .RegistKbn = Text.NullConvert(prmrow("REGIST_KBN"))
            .CompleteDatetime = Text.NullConvert(prmrow("COMPLETE_DATETIME"))
        End With
        Return r
    End Function

    ''' <summary>
    ''' Tests the full primary key, order number plus date. Regist uses the result to choose between
    ''' UPDATE and INSERT.
    ''' </summary>
    Private Function isExist(ByVal prmRecord As Record) As Boolean

        Dim Sql As String = ""
        Sql = "SELECT * FROM " & Me._TableName & " "
        Sql += " WHERE "
        Sql += "  ORDER_NO ='" & EscapeSql(prmRecord.OrderNo) & "'"
        Sql += " AND ORDER_DATE = '" & EscapeSql(prmRecord.OrderDate) & "'"
        Dim dt As DataTable = MainWindow.DB.GetDataTable(Sql, False)
        If dt.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Converts every row of the given table into a new list and leaves _List untouched. Unlike
    ''' ConvertRow, the key columns here also use NullConvert.
    ''' </summary>
    Private Function ConvertDataTable(ByVal prmDt As DataTable) As List(Of Record)
        Dim List As New List(Of Record)
        With prmDt
            For idx As Integer = 0 To .Rows.Count - 1
                Dim r As New Record()
                With prmDt
                    r.OrderNo = Text.NullConvert(.Rows(idx)("ORDER_NO"))
                    r.OrderDate = Text.NullConvert(.Rows(idx)("ORDER_DATE"))
                    r.PatientId = Text.NullConvert(.Rows(idx)("PATIENT_ID"))
                    r.OrderStatus = Text.NullConvert(.Rows(idx)("ORDER_STATUS"))
                    r.OrderTz = Text.NullConvert(.Rows(idx)("ORDER_TZ"))
                    r.CompleteStatus = Text.NullConvert(.Rows(idx)("COMPLETE_STATUS"))
                    r.LastAccessDatetime = Text.NullConvert(.Rows(idx)("LAST_ACCESS_DATETIME"))
                    r.RegistKbn = Text.NullConvert(.Rows(idx)("REGIST_KBN"))
                    r.CompleteDatetime = Text.NullConvert(.Rows(idx)("COMPLETE_DATETIME"))
                    List.Add(r)
                End With
            Next
        End With
        Return List
    End Function

    ''' <summary>
    ''' DB更新
    ''' </summary>
    ''' <param name="prmRecord"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Regist(ByVal prmRecord As Record) As Boolean

        ' Acts as an upsert on (ORDER_NO, ORDER_DATE). The existence check and the write are
        ' separate statements with no transaction around them.
        Try
            If Me.isExist(prmRecord) Then
                Me.update(prmRecord)
            Else
                Me.Insert(prmRecord)
            End If
            Return True
        Catch ex As Exception
            ' Any exception from the check, the insert or the update is swallowed here, and the
            ' caller sees only False.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' レコード追加
    ''' </summary>
    ''' <param name="prmRec">追加レコード</param>
    ''' <remarks></remarks>
    Private Sub Insert(ByVal prmRec As Record)
        Try
            Dim Sql As String = ""
            ' Writes all nine columns. PatientName and PatientKana exist only on Record and are
            ' never stored in this table.
            Sql = "INSERT INTO " & Me._TableName & " ( "
            Sql += "  ORDER_NO "
            Sql += ", ORDER_DATE "
            Sql += ", PATIENT_ID "
            Sql += ", ORDER_STATUS "
            Sql += ", ORDER_TZ "
            Sql += ", COMPLETE_STATUS "
            Sql += ", LAST_ACCESS_DATETIME "
            Sql += ", REGIST_KBN "
            Sql += ", COMPLETE_DATETIME "
            Sql += " ) VALUES ( "
            Sql += " '" & EscapeSql(prmRec.OrderNo) & "'"
            Sql += ",'" & EscapeSql(prmRec.OrderDate) & "'"
            Sql += ",'" & EscapeSql(prmRec.PatientId) & "'"
            Sql += ",'" & EscapeSql(prmRec.OrderStatus) & "'"
            Sql += ",'" & EscapeSql(prmRec.OrderTz) & "'"
            Sql += ",'" & EscapeSql(prmRec.CompleteStatus) & "'"
            Sql += ",'" & EscapeSql(prmRec.LastAccessDatetime) & "'"
            Sql += ",'" & EscapeSql(prmRec.RegistKbn) & "'"
            Sql += ",'" & EscapeSql(prmRec.CompleteDatetime) & "'"
            Sql += " )  "
            MainWindow.DB.ExecuteSQL(Sql)
        Catch ex As Exception
            ' Throw ex rethrows the same exception object to Regist, which turns it into False.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' レコード更新
    ''' </summary>
    ''' <param name="prmRec">更新レコード</param>
    ''' <remarks></remarks>
    Private Sub update(ByVal prmRec As Record)
        Try
            Dim Sql As String = ""
            ' ORDER_NO and ORDER_DATE are left out of SET because they identify the row in the
            ' WHERE clause. To change either one, a new row has to be inserted.
            Sql = "UPDATE " & Me._TableName & " SET "
            Sql += "  PATIENT_ID= '" & EscapeSql(prmRec.PatientId) & "'"
            Sql += ", ORDER_STATUS= '" & EscapeSql(prmRec.OrderStatus) & "'"
            Sql += ", ORDER_TZ= '" & EscapeSql(prmRec.OrderTz) & "'"
            Sql += ", COMPLETE_STATUS= '" & EscapeSql(prmRec.CompleteStatus) & "'"
            Sql += ", LAST_ACCESS_DATETIME= '" & EscapeSql(prmRec.LastAccessDatetime) & "'"
            Sql += ", REGIST_KBN= '" & EscapeSql(prmRec.RegistKbn) & "'"
            Sql += ", COMPLETE_DATETIME= '" & EscapeSql(prmRec.CompleteDatetime) & "'"
            Sql += " WHERE "
            Sql += "  ORDER_NO ='" & EscapeSql(prmRec.OrderNo) & "'"
            Sql += " AND ORDER_DATE = '" & EscapeSql(prmRec.OrderDate) & "'"
            MainWindow.DB.ExecuteSQL(Sql)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' オーダー番号のアラート(完了)があるかチェック
    ''' </summary>
    ''' <param name="prmOrderNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsExistsAlertComplateOrder(ByVal prmOrderNo As String) As Boolean
        Try
            Dim Sql As String = ""
            Sql = "SELECT * FROM " & Me._TableName & ""
            Sql += " WHERE "
            Sql += "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
            ' CStr turns the enum member into its numeric text, which is compared with the TEXT
            ' column COMPLETE_STATUS.
            Sql += " AND COMPLETE_STATUS ='" & CStr(Structures.OrderComplete.完了) & "'"
            ' Clears the shared buffer even though this check never fills it, so any earlier load
            ' result is lost.
            Me._List.Clear()
            Dim dt As DataTable = MainWindow.DB.GetDataTable(Sql, False)
            ' Returns True if at least one date under this order number is marked complete, no
            ' matter how many other dates are not.
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 他の測定日が存在するかチェック
    ''' </summary>
    ''' <param name="prmOrderNo">オーダー番号</param>
    ''' <param name="prmOrderDate">オーダー測定日</param>
    ''' <returns>True:存在　False:存在しない</returns>
    ''' <remarks></remarks>
    Public Function IsExistsAlertOtherMeasDate(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
        Try
            Dim Sql As String = ""
            Sql = "SELECT * FROM " & Me._TableName & ""
            Sql += " WHERE "
            Sql += "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
            ' Counts the rows for this order number whose date differs from prmOrderDate. A row on
            ' the same date does not make the result True.
            Sql += " AND ORDER_DATE <> '" & EscapeSql(prmOrderDate) & "'"
            Me._List.Clear()
            Dim dt As DataTable = MainWindow.DB.GetDataTable(Sql, False)
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' オーダー登録とトランザクション
    ''' </summary>
    ''' <param name="prmRec">オーダーレコード</param>
    ''' <returns>True:成功　False:失敗</returns>
    ''' <remarks></remarks>
    Public Function RegistRecOrderEasy(ByVal prmRec As Record) As Boolean
        Try
            ' The single INSERT runs inside its own transaction, so a failure rolls it back
            ' instead of leaving partial state on the connection.
            MainWindow.DB.BeginTransaction()
            Dim ret As Boolean = False

            Dim Sql As String = ""
            Sql = "INSERT INTO " & Me._TableName & " ( "
            Sql += "  ORDER_NO "
            Sql += ", ORDER_DATE "
            Sql += ", PATIENT_ID "
            Sql += ", ORDER_STATUS "
            Sql += ", ORDER_TZ "
            Sql += ", COMPLETE_STATUS "
            Sql += ", LAST_ACCESS_DATETIME "
            Sql += ", REGIST_KBN "
            Sql += ", COMPLETE_DATETIME "
            Sql += " ) VALUES ( "
            Sql += " '" & EscapeSql(prmRec.OrderNo) & "'"
            Sql += ",'" & EscapeSql(prmRec.OrderDate) & "'"
            Sql += ",'" & EscapeSql(prmRec.PatientId) & "'"
            Sql += ",'" & EscapeSql(prmRec.OrderStatus) & "'"
            Sql += ",'" & EscapeSql(prmRec.OrderTz) & "'"
            Sql += ",'" & EscapeSql(prmRec.CompleteStatus) & "'"
            Sql += ",'" & EscapeSql(prmRec.LastAccessDatetime) & "'"
            Sql += ",'" & EscapeSql(prmRec.RegistKbn) & "'"
            Sql += ",'" & EscapeSql(prmRec.CompleteDatetime) & "'"
            Sql += " )  "
            ' The result of ExecuteSQL is committed and returned as is, so a False from ExecuteSQL
            ' still reaches the commit.
            ret = MainWindow.DB.ExecuteSQL(Sql)
            MainWindow.DB.CommitTransaction()
            Return ret
        Catch ex As Exception
            ' Reached if building the SQL, executing it or committing throws. The rollback undoes
            ' the insert and the method reports False.
            MainWindow.DB.RollbackTransaction()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 完了更新 COMPLETE_STATUS=1
    ''' </summary>
    ''' <param name="prmOrderNo">オーダー番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateComplete(ByVal prmOrderNo As String) As Boolean
        Try
            Dim Sql As String = ""
            Sql = "UPDATE " & Me._TableName & " SET "
            ' Marks every row that carries this order number as complete, across all its dates,
            ' because the WHERE clause has no date condition.
            Sql += "  COMPLETE_STATUS= '" & CStr(Structures.OrderComplete.完了) & "'"
            ' Stores local time as 14 digits, year through second, so a completion at 9:05:07 on
            ' the 3rd of March is written as yyyy0303090507 with the year in front.
            Sql += ", COMPLETE_DATETIME= '" & Now().ToString("yyyyMMddHHmmss") & "'"
            Sql += " WHERE "
            Sql += "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
            Return MainWindow.DB.ExecuteSQL(Sql)
        Catch ex As Exception
            ' Any exception becomes False, the same value ExecuteSQL may return on its own, so the
            ' caller cannot tell the two cases apart.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' オーダー登録用処理区分
    ''' </summary>
    Public Enum OrderEntryDiv
        ''' <summary>オーダーなし</summary>
        OrderNo_Nothing = 0
        ''' <summary>
        ''' オーダーあり(未完了),同一測定日あり
        ''' </summary>
        OrderNoDate_Complete_NG = 1
        ''' <summary>
        ''' オーダーあり(完了),同一測定日あり
        ''' </summary>
        OrderNoDate_Complete_OK = 2
        ''' <summary>
        ''' オーダーあり(完了),同一測定日なし
        ''' </summary>
        OrderNo_Complete_NG_Nai = 3
        ''' <summary>
        ''' オーダーあり(未完了),同一測定日なし
        ''' </summary>
        OrderNo_Complete_NG_Aru = 4
        ''' <summary>
        ''' The names OrderRegistModel gives the case where the order number stands only on other dates,
        ''' all complete: registering the new date is allowed.
        ''' </summary>
        OrderNo_Complete_NG = OrderNo_Complete_NG_Nai
        ''' <summary>
        ''' Shares value 3 with OrderNo_Complete_NG_Nai and OrderNo_Complete_NG, so a result
        ''' compared against any of the three names matches the same case.
        ''' </summary>
        OrderDate_Complete_NG = OrderNo_Complete_NG_Nai
        ''' <summary>エラー</summary>
        Order_Error = -1
    End Enum

    ''' <summary>
    ''' 登録処理区分取得
    ''' </summary>
    ''' <param name="prmOrderNo">オーダー番号</param>
    ''' <param name="prmOrderDate">オーダー測定日</param>
    ''' <returns>オーダー登録とキーの重複チェックの戻り値</returns>
    ''' <remarks></remarks>
    Public Function GetOrderEntryDiv(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As OrderEntryDiv
        ' Starts as the error value so that every path that fails to classify the order ends in
        ' Order_Error.
        Dim ret As OrderEntryDiv = OrderEntryDiv.Order_Error
        Try
            Dim sql As String = "SELECT * FROM " & Me._TableName
            sql += " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
            Dim dt As DataTable = MainWindow.DB.GetDataTable(sql, False)
            If dt.Rows.Count > 0 Then
                ' flgNmin records that some row for this order number is still 未完了. flgSmin
                ' records that some row already uses the requested date.
                Dim flgNmin As Boolean = False
                Dim flgSmin As Boolean = False
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim odate As String = Text.NullConvert(dt.Rows(i)("ORDER_DATE"))
                    Dim statusComple As String = Text.NullConvert(dt.Rows(i)("COMPLETE_STATUS"))
                    ' Both sides go through CDbl, so an empty or non-numeric COMPLETE_STATUS
                    ' throws, and the catch returns -1.
                    If CDbl(statusComple) = CDbl(Structures.OrderComplete.未完了) Then flgNmin = True
                    If odate = prmOrderDate Then flgSmin = True
                Next
                ' The two flags pick one of four results. For example, one complete row on the
                ' requested date plus one 未完了 row on another date sets both flags and gives
                ' OrderNoDate_Complete_NG. A single complete row on a different date sets neither
                ' and gives OrderNo_Complete_NG_Nai.
                If flgNmin Then
                    If flgSmin Then
                        ret = OrderEntryDiv.OrderNoDate_Complete_NG
                    Else
                        ret = OrderEntryDiv.OrderNo_Complete_NG_Aru
                    End If
                Else
                    If flgSmin Then
                        ret = OrderEntryDiv.OrderNoDate_Complete_OK
                    Else
                        ret = OrderEntryDiv.OrderNo_Complete_NG_Nai
                    End If
                End If
            Else
                ' No row carries this order number at all, so neither flag was examined.
                ret = OrderEntryDiv.OrderNo_Nothing
            End If
            Return ret
        Catch ex As Exception
            ' -1 is converted to the enum member with that value, Order_Error.
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' SQL文字列リテラル用に単一引用符をエスケープ
    ''' </summary>
    ''' <param name="value">対象文字列</param>
    ''' <returns>エスケープ後の文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function EscapeSql(ByVal value As String) As String
        ' Nothing passes through unchanged, and the & operator in Visual Basic then treats it like
        ' an empty string inside the quotes.
        If value Is Nothing Then Return Nothing
        ' Doubling each single quote keeps the value inside its SQL literal, so O'Neil becomes
        ' O''Neil.
        Return value.Replace("'", "''")
    End Function

#End Region

    ''' <summary>
    ''' Holds one order row as strings, including numeric fields such as statuses. PatientName and
    ''' PatientKana are filled only by the joined search or by a caller building search criteria.
    ''' </summary>
    Public Class Record
        Public Sub New()

        End Sub
        Private _OrderNo As String
        ''' <summary>
        ''' オーダー番号
        ''' </summary>
        Public Property OrderNo() As String
            Get
                Return _OrderNo
            End Get
            Set(ByVal value As String)
                _OrderNo = value
            End Set
        End Property
        Private _OrderDate As String
        ''' <summary>
        ''' オーダー測定日
        ''' </summary>
        Public Property OrderDate() As String
            Get
                Return _OrderDate
            End Get
            Set(ByVal value As String)
                _OrderDate = value
            End Set
        End Property
        Private _PatientId As String
        ''' <summary>
        ''' 患者番号
        ''' </summary>
        Public Property PatientId() As String
            Get
                Return _PatientId
            End Get
            Set(ByVal value As String)
                _PatientId = value
            End Set
        End Property
        Private _OrderStatus As String
        ''' <summary>
        ''' オーダー箇所
        ''' </summary>
        Public Property OrderStatus() As String
            Get
                Return _OrderStatus
            End Get
            Set(ByVal value As String)
                _OrderStatus = value
            End Set
        End Property
        Private _OrderTz As String
        ''' <summary>
        ''' 時系列
        ''' </summary>
        Public Property OrderTz() As String
            Get
                Return _OrderTz
            End Get
            Set(ByVal value As String)
                _OrderTz = value
            End Set
        End Property
        Private _CompleteStatus As String
        ''' <summary>
        ''' 完了ステイタス
        ''' </summary>
        Public Property CompleteStatus() As String
            Get
                Return _CompleteStatus
            End Get
            Set(ByVal value As String)
                _CompleteStatus = value
            End Set
        End Property
        Private _LastAccessDatetime As String
        ''' <summary>
        ''' 最終アクセス日時
        ''' </summary>
        Public Property LastAccessDatetime() As String
            Get
                Return _LastAccessDatetime
            End Get
            Set(ByVal value As String)
                _LastAccessDatetime = value
            End Set
        End Property
        Private _RegistKbn As String
        ''' <summary>
        ''' 登録区分
        ''' </summary>
        Public Property RegistKbn() As String
            Get
                Return _RegistKbn
            End Get
            Set(ByVal value As String)
                _RegistKbn = value
            End Set
        End Property
        Private _CompleteDatetime As String
        ''' <summary>
        ''' 完了日時
        ''' </summary>
        Public Property CompleteDatetime() As String
            Get
                Return _CompleteDatetime
            End Get
            Set(ByVal value As String)
                _CompleteDatetime = value
            End Set
        End Property
        Private _PatientName As String
        ''' <summary>
        ''' 患者名
        ''' </summary>
        Public Property PatientName() As String
            Get
                Return _PatientName
            End Get
            Set(ByVal value As String)
                _PatientName = value
            End Set
        End Property

        Private _PatientKana As String
        ''' <summary>
        ''' 患者カナ
        ''' </summary>
        Public Property PatientKana() As String
            Get
                Return _PatientKana
            End Get
            Set(ByVal value As String)
                _PatientKana = value
            End Set
        End Property

    End Class

End Class
End Namespace
