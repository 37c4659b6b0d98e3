' Reads and writes the DATA_ORDER table, which holds one row per order number and order date. Each
' call builds SQL text with quote-doubled values and runs it through the inherited DB object.
' Query rows become nested Record objects. The two Load methods fill a private list that
' GetRecordCount, GetAll and GetRecord then read. Some lookup methods empty that list as a side
' effect, so results should be read before calling them. Regist chooses between update and insert
' after a key lookup, and the IsExists, Get and GetOrderEntryDiv methods answer whether an order
' number is open or completed on a given date.
Imports CALRITIX.Common.Structures

Namespace Common
    ''' <summary>
    ''' DB and _TableName are inherited from BaseDao. Each instance keeps its own result list, so
    ''' two instances sharing one DBCommon do not see each other's loaded records.
    ''' </summary>
    Public Class DataOrderDao
        Inherits CALRITIX.Common.BaseDao

        ''' <summary>完了状態0（未完了）</summary>
        Public Const DefCompleteStatusOff As String = "0"
        ''' <summary>完了状態1（完了）</summary>
        Public Const DefCompleteStatusOn As String = "1"
        ''' <summary>登録区分0（未登録）</summary>
        Public Const DefRegistKbn As String = "0"
        ''' <summary>登録区分1（登録済）</summary>
        Public Const DefRegistKbnOn As String = "1"

        ''' <summary>
        ''' Plain data holder for one order row, where each property stores and returns its string
        ''' field unchanged. PatientName and PatientKana have no DATA_ORDER column and are filled
        ''' only by ConvertRowPlusPatient from the INF_PATIENT join. The same type also serves as
        ''' the filter input of LoadByOrderSearchCondition, where an empty property means no
        ''' condition.
        ''' </summary>
        Public Class Record
            ''' <summary>受付番号</summary>
            Private _OrderNo As String
            ''' <summary>オーダ日付</summary>
            Private _OrderDate As String
            ''' <summary>患者ID</summary>
            Private _PatientId As String
            ''' <summary>受付状態</summary>
            Private _OrderStatus As String
            ''' <summary>個別採択時間</summary>
            Private _OrderTz As String
            ''' <summary>完了状態</summary>
            Private _CompleteStatus As String
            ''' <summary>最終アクセス</summary>
            Private _LastAccessDatetime As String
            ''' <summary>登録区分</summary>
            Private _RegistKbn As String
            ''' <summary>完了日時</summary>
            Private _CompleteDatetime As String
            ''' <summary>患者氏名</summary>
            Private _PatientName As String
            ''' <summary>患者カナ氏名</summary>
            Private _PatientKana As String

            ''' <summary>受付番号</summary>
            Public Property OrderNo() As String
                Get
                    Return Me._OrderNo
                End Get
                Set(ByVal value As String)
                    Me._OrderNo = value
                End Set
            End Property

            ''' <summary>オーダ日付</summary>
            Public Property OrderDate() As String
                Get
                    Return Me._OrderDate
                End Get
                Set(ByVal value As String)
                    Me._OrderDate = value
                End Set
            End Property

            ''' <summary>患者ID</summary>
            Public Property PatientId() As String
                Get
                    Return Me._PatientId
                End Get
                Set(ByVal value As String)
                    Me._PatientId = value
                End Set
            End Property

            ''' <summary>受付状態</summary>
            Public Property OrderStatus() As String
                Get
                    Return Me._OrderStatus
                End Get
                Set(ByVal value As String)
                    Me._OrderStatus = value
                End Set
            End Property

            ''' <summary>個別採択時間</summary>
            Public Property OrderTz() As String
                Get
                    Return Me._OrderTz
                End Get
                Set(ByVal value As String)
                    Me._OrderTz = value
                End Set
            End Property

            ''' <summary>完了状態</summary>
            Public Property CompleteStatus() As String
                Get
                    Return Me._CompleteStatus
                End Get
                Set(ByVal value As String)
                    Me._CompleteStatus = value
                End Set
            End Property

            ''' <summary>最終アクセス</summary>
            Public Property LastAccessDatetime() As String
                Get
                    Return Me._LastAccessDatetime
                End Get
                Set(ByVal value As String)
                    Me._LastAccessDatetime = value
                End Set
            End Property

            ''' <summary>登録区分</summary>
            Public Property RegistKbn() As String
                Get
                    Return Me._RegistKbn
                End Get
                Set(ByVal value As String)
                    Me._RegistKbn = value
                End Set
            End Property

            ''' <summary>完了日時</summary>
            Public Property CompleteDatetime() As String
                Get
                    Return Me._CompleteDatetime
                End Get
                Set(ByVal value As String)
                    Me._CompleteDatetime = value
                End Set
            End Property

            ''' <summary>患者氏名</summary>
            Public Property PatientName() As String
                Get
                    Return Me._PatientName
                End Get
                Set(ByVal value As String)
                    Me._PatientName = value
                End Set
            End Property

            ''' <summary>患者カナ氏名</summary>
            Public Property PatientKana() As String
                Get
                    Return Me._PatientKana
                End Get
                Set(ByVal value As String)
                    Me._PatientKana = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Holds the result set of the most recent Load call. It is cleared at the start of each
        ''' load. IsExistsAlertOtherMeasDate, GetOrderDate and GetOrderDateCompleteStatusNg also
        ''' clear it, although they never refill it.
        ''' </summary>
        Private _List As New List(Of Record)

        ''' <summary>
        ''' Setting _TableName here makes every query built from it target DATA_ORDER. The DBCommon
        ''' object is kept as passed in, so it is shared with the caller rather than created here.
        ''' </summary>
        Public Sub New(ByVal prmDB As DBCommon)
            Me.DB = prmDB
            Me._TableName = "DATA_ORDER"
        End Sub

        ''' <summary>
        ''' SQL文字列リテラル用に値をエスケープする
        ''' </summary>
        ''' <param name="prmValue">値</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function EscapeSql(ByVal prmValue As String) As String
            ' Nothing is passed back unchanged. When it is then joined with &, Visual Basic treats
            ' it as empty text, so the SQL gets '' for that value.
            If prmValue Is Nothing Then
                Return prmValue
            End If
            ' Doubling each single quote keeps the value inside the surrounding quotes of a SQL
            ' literal, e.g. it's becomes it''s.
            Return prmValue.Replace("'", "''")
        End Function

        ''' <summary>テーブル作成</summary>
        ''' <remarks></remarks>
        Public Sub CreateTable()
            Dim sql As String
            ' The composite primary key (ORDER_NO, ORDER_DATE) lets one order number appear once
            ' per date. isExist, update, Delete and the other two-key lookups match exactly this
            ' pair. Patient names are not stored here; they come from INF_PATIENT at query time.
            sql = _
              "CREATE TABLE DATA_ORDER ( " & _
                "  ORDER_NO TEXT(15) " & _
                "  ,ORDER_DATE   TEXT(8) " & _
                "  ,PATIENT_ID   TEXT(15) " & _
                "  ,ORDER_STATUS   TEXT " & _
                "  ,ORDER_TZ   TEXT " & _
                "  ,COMPLETE_STATUS   TEXT " & _
                "  ,LAST_ACCESS_DATETIME   TEXT " & _
                "  ,REGIST_KBN   TEXT " & _
                "  ,COMPLETE_DATETIME   TEXT " & _
                " ,CONSTRAINT PrimaryKey PRIMARY KEY (ORDER_NO, ORDER_DATE) " & _
                ")"
            ' There is no Try block here, so any exception raised while creating the table
            ' propagates to the caller.
            Me.DB.ExecuteSQL(sql)
        End Sub

        ''' <summary>
        ''' レコード件数を返す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetRecordCount() As Integer
            ' Counts only what the last load placed in _List; it does not query the database.
            Return _List.Count
        End Function

        ''' <summary>
        ''' 全てのレコードを返す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetAll() As List(Of Record)
            ' Returns the internal list object itself. Changes the caller makes to it also change
            ' what GetRecordCount and GetRecord see, and a later load or clearing call empties the
            ' caller's list too.
            Return _List
        End Function

        ''' <summary>
        ''' 指定されたレコードを返す
        ''' </summary>
        ''' <param name="idx">インデックス</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetRecord(ByVal idx As Integer) As Record
            ' idx is zero-based. An index outside 0 to GetRecordCount - 1 makes List raise
            ' ArgumentOutOfRangeException.
            Return _List(idx)
        End Function

        ''' <summary>
        ''' 検索処理キー設定（ORDER_NO)
        ''' </summary>
        ''' <param name="prmOrderNo">受付番号</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <remarks></remarks>
        Public Sub LoadByOrderNo(ByVal prmOrderNo As String, ByVal prmOrderDate As String)
            Try
                Dim dt As DataTable
                Dim sql As String

                ' This first query only tests whether the order number exists at all; its rows are
                ' not loaded. Example: rows (N, D1, completed) and (N, D2, open) with prmOrderDate
                ' D1 load just the D2 row, because an open row wins over the date match. With only
                ' (N, D1, completed), the open-row query finds nothing and the third query loads
                ' the D1 row.
                sql = "SELECT * FROM " & _TableName
                sql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"

                ' Cleared before querying, so an unknown order number leaves the list empty rather
                ' than holding the previous results.
                _List.Clear()
                dt = DB.GetDataTable(sql)
                If dt.Rows.Count > 0 Then
                    sql = "SELECT * FROM " & _TableName
                    sql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
                    ' Open rows are taken regardless of their date, so prmOrderDate is ignored
                    ' whenever at least one open row exists.
                    sql &= " AND COMPLETE_STATUS = '" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"

                    Dim dtOTMC0 As DataTable = DB.GetDataTable(sql)
                    If dtOTMC0.Rows.Count > 0 Then
                        For i As Integer = 0 To dtOTMC0.Rows.Count - 1
                            _List.Add(Me.ConvertRow(dtOTMC0.Rows(i)))
                        Next
                    Else
                        Dim sql2 As String

                        sql2 = "SELECT * FROM " & _TableName
                        sql2 &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
                        ' Fallback when the order has no open row. It matches the exact key pair,
                        ' which by the primary key yields at most one row.
                        sql2 &= " AND ORDER_DATE = '" & EscapeSql(prmOrderDate) & "'"

                        Dim dtOTMD0 As DataTable = DB.GetDataTable(sql2)
                        If dtOTMD0.Rows.Count > 0 Then
                            For i As Integer = 0 To dtOTMD0.Rows.Count - 1
                                _List.Add(Me.ConvertRow(dtOTMD0.Rows(i)))
                            Next
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Passes the error on. At that point the list may already be cleared or partly
                ' filled.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' 検索処理キー設定
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LoadByOrderSearchCondition(ByVal prmRec As Record)
            Dim dt As DataTable
            Try
                Dim condStr As String
                Dim sql As String

                dt = Nothing
                ' condStr is empty when every filter in prmRec is empty or set to its no-filter
                ' value.
                condStr = Me.GetOrderSearchString(prmRec)
                Dim condStrInf As String = ""

                sql = "SELECT "
                sql &= " O.ORDER_NO "
                sql &= " ,O.ORDER_DATE "
                sql &= " ,O.PATIENT_ID "
                sql &= " ,O.ORDER_STATUS "
                sql &= " ,O.ORDER_TZ "
                sql &= " ,O.COMPLETE_STATUS "
                sql &= " ,O.LAST_ACCESS_DATETIME "
                sql &= " ,O.REGIST_KBN "
                sql &= " ,O.COMPLETE_DATETIME "
                sql &= " ,P.PATIENT_NM "
                sql &= " ,P.NAME_KANA "
                sql &= " FROM " & _TableName & " O "
                ' LEFT OUTER JOIN keeps orders whose PATIENT_ID has no INF_PATIENT row; their name
                ' columns come back null. A filter on P.PATIENT_NM or P.NAME_KANA drops such
                ' orders, since a null column never satisfies LIKE.
                sql &= " LEFT OUTER JOIN INF_PATIENT P "
                sql &= " ON O.PATIENT_ID = P.PATIENT_ID "

                ' WHERE is added only when there is a condition, so an all-empty filter lists
                ' every order with its patient names.
                If condStr <> "" Then
                    condStrInf &= " WHERE " & condStr
                End If

                sql &= condStrInf

                ' Sorts by order number, then patient, then date, so all dates of one order number
                ' stay together.
                sql &= " ORDER BY O.ORDER_NO"
                sql &= " ,O.PATIENT_ID"
                sql &= " ,O.ORDER_DATE"

                _List.Clear()
                dt = Me.DB.GetDataTable(sql)

                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' Uses ConvertRowPlusPatient because only this query selects PATIENT_NM
                        ' and NAME_KANA; ConvertRow would not read them.
                        _List.Add(Me.ConvertRowPlusPatient(dt.Rows(i)))
                    Next
                End If


            Catch ex As Exception
                ' Throw without an operand keeps the original stack trace.
                Throw

            End Try
        End Sub

        ''' <summary>
        ''' 検索処理キーを条件文にする
        ''' </summary>
        ''' <param name="prmRec"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetOrderSearchString(ByVal prmRec As Record) As String

            ' Builds conditions in a fixed order and joins them with AND, matching each text field
            ' as a prefix. Example: OrderNo 12 and PatientId P, with everything else empty, give
            ' O.ORDER_NO LIKE '12%' AND O.PATIENT_ID LIKE 'P%'.
            Dim sql As String

            sql = ""

            ' In Visual Basic a property that is Nothing compares equal to "", so unset fields add
            ' no condition.
            If prmRec.OrderNo <> "" Then
                sql = "O.ORDER_NO LIKE '" & EscapeSql(prmRec.OrderNo) & "%'"
            End If
            If prmRec.PatientId <> "" Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "O.PATIENT_ID LIKE '" & EscapeSql(prmRec.PatientId) & "%'"
            End If
            If prmRec.PatientName <> "" Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "P.PATIENT_NM LIKE '" & EscapeSql(prmRec.PatientName) & "%'"
            End If
            If prmRec.PatientKana <> "" Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "P.NAME_KANA LIKE '" & EscapeSql(prmRec.PatientKana) & "%'"
            End If
            If prmRec.OrderDate <> "" Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                ' OrderDate must be text that CDate can parse; otherwise an InvalidCastException
                ' is raised. The parsed date is reformatted by Text.GetDateYMD before the prefix
                ' match.
                sql &= "O.ORDER_DATE LIKE '" & Text.GetDateYMD(CDate(prmRec.OrderDate)) & "%'"
            End If
            ' OrderTz must be numeric for CDbl. A value of 9 adds no filter, and any other value
            ' becomes a prefix match on ORDER_TZ. AndAlso stops CDbl from running on an empty
            ' string.
            If prmRec.OrderTz <> "" AndAlso CDbl(prmRec.OrderTz) <> 9 Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "O.ORDER_TZ LIKE '" & EscapeSql(prmRec.OrderTz) & "%'"
            End If

            ' An OrderStatus of 0 adds no filter. Other values go to Text.GetOrderFlgbyStatus as
            ' an Integer, and its result is placed inside IN ( ) as it is. CInt rounds fractions
            ' to the nearest even number, e.g. 2.5 becomes 2.
            If prmRec.OrderStatus <> "" AndAlso CDbl(prmRec.OrderStatus) <> 0 Then

                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "O.ORDER_STATUS IN (" & Text.GetOrderFlgbyStatus(CInt(prmRec.OrderStatus)) & ") "
            End If

            ' A CompleteStatus of 2 adds no filter. Otherwise the value must equal COMPLETE_STATUS
            ' exactly, e.g. 1 gives O.COMPLETE_STATUS IN ('1').
            If prmRec.CompleteStatus <> "" AndAlso CDbl(prmRec.CompleteStatus) <> 2 Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "O.COMPLETE_STATUS IN ('" & EscapeSql(prmRec.CompleteStatus) & "') "
            End If

            ' Follows the same rule as CompleteStatus: 2 means no filter on REGIST_KBN, and any
            ' other numeric value is matched exactly.
            If prmRec.RegistKbn <> "" AndAlso CDbl(prmRec.RegistKbn) <> 2 Then
                If sql <> "" Then
                    sql &= " AND "
                End If
                sql &= "O.REGIST_KBN IN ('" & EscapeSql(prmRec.RegistKbn) & "') "
            End If

            Return sql
        End Function

        ''' <summary>
        ''' レコードから指定された項目をセット
        ''' </summary>
        ''' <param name="prmrow"></param>
        ''' <remarks></remarks>
        Private Function ConvertRowPlusPatient(ByVal prmrow As DataRow) As Record
            ' Reads the nine DATA_ORDER columns plus PATIENT_NM and NAME_KANA. If the row lacks
            ' any of these eleven columns, the DataRow indexer raises an ArgumentException. The
            ' three key-like fields go through Text.NullConvertNothing and the rest through
            ' Text.NullConvert, the same split ConvertRow uses.
            Dim rec As New Record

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
        ''' レコードから指定された項目をセット
        ''' </summary>
        ''' <param name="prmrow"></param>
        ''' <remarks></remarks>
        Private Function ConvertRow(ByVal prmrow As DataRow) As Record
            ' Used for SELECT * results from DATA_ORDER, which have no name columns, so
            ' PatientName and PatientKana stay Nothing.
            Dim rec As New Record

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
            End With

            Return rec
        End Function

        ''' <summary>
        ''' レコードが存在するか応答
        ''' </summary>
        ''' <param name="prmRecord">検索するキー</param>
        ''' <returns>有り:true 無し:false</returns>
        Private Function isExist(ByVal prmRecord As Record) As Boolean
            ' Matches the full primary key, so the query returns at most one row. Regist uses this
            ' result to pick between update and Insert.
            Dim dt As DataTable

            Dim sql As String

            sql = ""
            sql = "SELECT * FROM " & _TableName

            'キー設定
            sql &= " WHERE "
            sql &= "  ORDER_NO ='" & EscapeSql(prmRecord.OrderNo) & "'"
            sql &= " AND ORDER_DATE ='" & EscapeSql(prmRecord.OrderDate) & "'"

            dt = Me.DB.GetDataTable(sql)

            If dt.Rows.Count > 0 Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' データテーブルをレコードのリストに変換する
        ''' </summary>
        ''' <param name="prmDt">変換するデータ</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ConvertDataTable(ByVal prmDt As DataTable) As List(Of Record)
            ' Unlike ConvertRow, every field here goes through Text.NullConvert, including the key
            ' columns.
            Dim lst As New List(Of Record)
            Dim dr As Record

            For i As Integer = 0 To prmDt.Rows.Count - 1
                With prmDt
                    dr = New Record

                    dr.OrderNo = Text.NullConvert(.Rows(i)("ORDER_NO"))
                    dr.OrderDate = Text.NullConvert(.Rows(i)("ORDER_DATE"))
                    dr.PatientId = Text.NullConvert(.Rows(i)("PATIENT_ID"))
                    dr.OrderStatus = Text.NullConvert(.Rows(i)("ORDER_STATUS"))
                    dr.OrderTz = Text.NullConvert(.Rows(i)("ORDER_TZ"))
                    dr.CompleteStatus = Text.NullConvert(.Rows(i)("COMPLETE_STATUS"))
                    dr.LastAccessDatetime = Text.NullConvert(.Rows(i)("LAST_ACCESS_DATETIME"))
                    dr.RegistKbn = Text.NullConvert(.Rows(i)("REGIST_KBN"))
                    dr.CompleteDatetime = Text.NullConvert(.Rows(i)("COMPLETE_DATETIME"))
                    lst.Add(dr)
                End With
            Next

            Return lst
        End Function

        ''' <summary>
        ''' レコードを新規登録または更新するメソッド
        ''' </summary>
        ''' <remarks></remarks>
        Public Function Regist(ByVal prmRecord As Record) As Boolean
            Try
                ' The key pair decides the path: an existing (OrderNo, OrderDate) row is updated,
                ' otherwise a new one is inserted. Any exception from the lookup or the write is
                ' caught and reported as False, so callers get no error detail.
                If Me.isExist(prmRecord) = True Then
                    'update
                    Me.update(prmRecord)
                Else
                    'insert 
                    Me.Insert(prmRecord)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' レコードを新規登録する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Insert(ByVal prmRec As Record)
            Try
                Dim sql As String
                sql = ""

                ' Every field is written as a quoted string, so a Nothing property is stored as
                ' empty text rather than NULL.
                sql = "INSERT INTO " & _TableName & " ( "
                sql &= "  ORDER_NO "
                sql &= ", ORDER_DATE "
                sql &= ", PATIENT_ID "
                sql &= ", ORDER_STATUS "
                sql &= ", ORDER_TZ "
                sql &= ", COMPLETE_STATUS "
                sql &= ", LAST_ACCESS_DATETIME "
                sql &= ", REGIST_KBN "
                sql &= ", COMPLETE_DATETIME "
                sql &= " ) VALUES ( "
                sql &= " '" & EscapeSql(prmRec.OrderNo) & "'"
                sql &= ",'" & EscapeSql(prmRec.OrderDate) & "'"
                sql &= ",'" & EscapeSql(prmRec.PatientId) & "'"
                sql &= ",'" & EscapeSql(prmRec.OrderStatus) & "'"
                sql &= ",'" & EscapeSql(prmRec.OrderTz) & "'"
                sql &= ",'" & EscapeSql(prmRec.CompleteStatus) & "'"
                sql &= ",'" & EscapeSql(prmRec.LastAccessDatetime) & "'"
                sql &= ",'" & EscapeSql(prmRec.RegistKbn) & "'"
                sql &= ",'" & EscapeSql(prmRec.CompleteDatetime) & "'"
                sql &= " )  "

                Me.DB.ExecuteSQL(sql)

            Catch ex As Exception
                ' Passes the exception up to Regist, which turns it into False.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' レコードを更新する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub update(ByVal prmRec As Record)
            Try
                Dim sql As String
                sql = ""
                ' Key columns appear only in WHERE, so ORDER_NO and ORDER_DATE are never changed
                ' here. All seven other columns are overwritten, with empty text where the Record
                ' field is empty or Nothing.
                sql = "UPDATE " & _TableName & " SET "
                sql &= "  PATIENT_ID= '" & EscapeSql(prmRec.PatientId) & "'"
                sql &= ", ORDER_STATUS= '" & EscapeSql(prmRec.OrderStatus) & "'"
                sql &= ", ORDER_TZ= '" & EscapeSql(prmRec.OrderTz) & "'"
                sql &= ", COMPLETE_STATUS= '" & EscapeSql(prmRec.CompleteStatus) & "'"
                sql &= ", LAST_ACCESS_DATETIME= '" & EscapeSql(prmRec.LastAccessDatetime) & "'"
                sql &= ", REGIST_KBN= '" & EscapeSql(prmRec.RegistKbn) & "'"
                sql &= ", COMPLETE_DATETIME= '" & EscapeSql(prmRec.CompleteDatetime) & "'"
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmRec.OrderNo) & "'"
                sql &= " AND ORDER_DATE ='" & EscapeSql(prmRec.OrderDate) & "'"

                Me.DB.ExecuteSQL(sql)

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' 患者データを追加できるか確認する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns>あり:True なし:False</returns>
        ''' <remarks></remarks>
        Public Function IsExistsKey(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean

            Dim sql As String
            Try
                sql = ""

                ' Performs the same exact-key test as isExist, but takes the two key values
                ' directly and rethrows exceptions instead of hiding them.
                sql = "SELECT * FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= " AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"

                Dim dt As DataTable = Me.DB.GetDataTable(sql)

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
        ''' 完了状態0（未完了）である受付番号がテーブルにあるか確認する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダID</param>
        ''' <returns key="true">あり：入力されたオーダIDが完了状態0（未完了）である受付番号がテーブルにある場合</returns>
        ''' <returns key="false">なし</returns>
        ''' <remarks></remarks>
        Public Function IsExistsKeyOrderCompleteStatusNg(ByVal prmOrderNo As String) As Boolean

            Dim sql As String
            Try
                sql = ""

                ' Checks the order number on any date. Returns True if at least one of its rows
                ' carries the CompleteStatusOff value from Structures.
                sql = "SELECT * FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= " AND COMPLETE_STATUS ='" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"

                Dim dt As DataTable = Me.DB.GetDataTable(sql)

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
        ''' 完了された受付番号がデータベースにあればtrue
        ''' </summary>
        ''' <param name="prmOrderNo">オーダID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns key="true">あり：入力されたオーダーID、オーダー日付が完了状態1である受付番号がテーブルにある場合</returns>
        ''' <returns key="false">なし</returns>
        ''' <remarks></remarks>
        Public Function IsExistsAlertComplateOrder(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean

            Dim sql As String
            Try
                sql = ""

                ' Returns True only when the exact (order number, date) row exists and carries
                ' CompleteStatusOn. A missing row and an open row both give False.
                sql = "SELECT * FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= " AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"
                sql &= " AND COMPLETE_STATUS ='" & Structures.OrderCompleteStatusDiv.CompleteStatusOn & "'"

                Dim dt As DataTable = Me.DB.GetDataTable(sql)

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
        ''' 未完了であるレコードの中に、入力したオーダー日付と異なるレコードがあるか検索する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns key="true">あり：完了状態が0で、入力したオーダー日付と異なるオーダー日付のレコードがある場合</returns>
        ''' <returns key="false">なし：完了状態が0で、入力したオーダー日付と異なるオーダー日付のレコードがない場合</returns>
        ''' <remarks></remarks>
        Public Function IsExistsAlertOtherMeasDate(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean

            Dim sql As String
            Try
                sql = ""

                ' Looks for open rows of the same order number on any other date. Example: an open
                ' row on D2 makes a call with D1 return True, while a call with D2 returns False
                ' unless another date is also open.
                sql = "SELECT * FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= " AND ORDER_DATE <> '" & EscapeSql(prmOrderDate) & "'"
                sql &= " AND COMPLETE_STATUS ='" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"

                ' Clears the loaded records as a side effect, so results of an earlier Load call
                ' are gone after this returns.
                _List.Clear()
                Dim dt As DataTable = Me.DB.GetDataTable(sql)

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
        ''' 受付画面オフライン時にオーダーIDが存在しない場合の新規登録処理
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <param name="prmPatientId">患者ID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <param name="prmOrderTz">個別採取時間</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RegistOrderEasy(ByVal prmOrderNo As String, ByVal prmPatientId As String, ByVal prmOrderDate As String, ByVal prmOrderTz As String) As Boolean

            Dim sql As String
            Try
                sql = ""
                ' Always inserts and never updates. An existing key pair conflicts with the
                ' primary key defined in CreateTable.
                sql = "INSERT INTO " & _TableName & " ( "
                sql &= "  ORDER_NO "
                sql &= ", ORDER_DATE "
                sql &= ", PATIENT_ID "
                sql &= ", ORDER_STATUS "
                sql &= ", ORDER_TZ "
                sql &= ", COMPLETE_STATUS "
                sql &= ", LAST_ACCESS_DATETIME "
                sql &= ", REGIST_KBN "
                sql &= ", COMPLETE_DATETIME "
                sql &= " ) VALUES ( "
                sql &= " '" & EscapeSql(prmOrderNo) & "'"
                sql &= ",'" & EscapeSql(prmOrderDate) & "'"
                sql &= ",'" & EscapeSql(prmPatientId) & "'"
                ' Sets fixed initial values: order status Ordered, completion off, registration
                ' flag DefRegistKbnOn, and an empty completion time until UpdateComplete fills it.
                sql &= ",'" & Structures.OrderStatusDiv.Ordered & "'"
                sql &= ",'" & EscapeSql(prmOrderTz) & "'"
                sql &= ",'" & DefCompleteStatusOff & "'"
                ' Writes a 14-digit local timestamp from year to second on a 24-hour clock, e.g. a
                ' time of 09:05:03 ends in 090503. UpdateComplete writes COMPLETE_DATETIME in the
                ' same layout.
                sql &= ",'" & Now.ToString("yyyyMMddHHmmss") & "'"
                sql &= ",'" & DefRegistKbnOn & "'"
                sql &= ",''"
                sql &= " )  "

                ' The Boolean comes straight from DB.ExecuteSQL; only an exception is turned into
                ' False here.
                Return Me.DB.ExecuteSQL(sql)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 完了状態と完了時間を更新する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns key="true">正常終了</returns>
        ''' <returns key="false">異常終了</returns>
        ''' <remarks></remarks>
        Public Function UpdateComplete(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
            Dim sql As String
            Try
                sql = ""
                ' Changes only COMPLETE_STATUS and COMPLETE_DATETIME of the exact key pair; all
                ' other columns keep their values.
                sql = "UPDATE " & _TableName & " SET "
                sql &= "  COMPLETE_STATUS= '" & Structures.OrderCompleteStatusDiv.CompleteStatusOn & "'"
                sql &= ", COMPLETE_DATETIME= '" & Now.ToString("yyyyMMddHHmmss") & "'"
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= "  AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"

                Return Me.DB.ExecuteSQL(sql)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' オーダー日付を取得する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <returns>オーダー日付</returns>
        ''' <remarks></remarks>
        Public Function GetOrderDatewithoutListClear(ByVal prmOrderNo As String) As String

            Dim sql As String
            Try
                sql = ""

                ' Returns ORDER_DATE from the first row of the order number, whether open or
                ' completed. With several dates and no ORDER BY, the database decides which row
                ' comes first. Unlike GetOrderDate, this leaves the loaded records in place.
                sql = "SELECT ORDER_DATE FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"

                Dim dt As DataTable = Me.DB.GetDataTable(sql)

                If dt.Rows.Count > 0 Then
                    Return Text.NullConvert(dt.Rows(0)("ORDER_DATE"))
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                ' CStr(False) is the string "False", so on error the caller gets that text instead
                ' of a date. An unknown order number gives String.Empty instead.
                Return CStr(False)
            End Try
        End Function

        ''' <summary>
        ''' オーダー日付を取得する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <returns key="オーダー日付"></returns>
        ''' <remarks></remarks>
        Public Function GetOrderDate(ByVal prmOrderNo As String) As String

            Dim sql As String
            Try
                sql = ""

                ' Runs the same query and returns the same results as
                ' GetOrderDatewithoutListClear, but first empties the loaded records.
                sql = "SELECT ORDER_DATE FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"

                _List.Clear()
                Dim dt As DataTable = Me.DB.GetDataTable(sql)

                If dt.Rows.Count > 0 Then
                    Return Text.NullConvert(dt.Rows(0)("ORDER_DATE"))
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Return CStr(False)
            End Try
        End Function


        ''' <summary>
        ''' オーダー日付を取得する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOrderDateCompleteStatusNg(ByVal prmOrderNo As String) As String

            Dim sql As String
            Try
                sql = ""

                ' Considers only open rows. Returns their first ORDER_DATE, String.Empty if the
                ' order has no open row, or "False" on an exception, and also clears the loaded
                ' records.
                sql = "SELECT ORDER_DATE FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= "  AND COMPLETE_STATUS= '" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"

                _List.Clear()
                Dim dt As DataTable = Me.DB.GetDataTable(sql)

                If dt.Rows.Count > 0 Then
                    Return Text.NullConvert(dt.Rows(0)("ORDER_DATE"))
                Else
                    Return String.Empty
                End If

            Catch ex As Exception
                Return CStr(False)
            End Try
        End Function

        ''' <summary>
        ''' 患者IDを取得する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns key="患者ID"></returns>
        ''' <remarks></remarks>
        Public Function GetPatientId(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As String

            Dim sql As String
            Try

                sql = ""

                ' Runs three lookups, each tried only when the previous one found nothing: the
                ' open row on the exact date, then any row on that date, then an open row on any
                ' date. Example: with only (N, D1, completed) and (N, D2, open), asking for D1
                ' finds nothing in step one, then finds the completed D1 row in step two and
                ' returns its patient.
                sql = "SELECT PATIENT_ID FROM " & _TableName
                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= "  AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"
                sql &= "  AND COMPLETE_STATUS= '" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"


                Dim dt As DataTable = Me.DB.GetDataTable(sql)

                If dt.Rows.Count > 0 Then
                    Return Text.NullConvert(dt.Rows(0)("PATIENT_ID"))
                Else

                    sql = "SELECT PATIENT_ID FROM " & _TableName
                    sql &= " WHERE "
                    sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"

                    ' An empty date drops the date condition, so this step then accepts any row
                    ' for the order number.
                    If prmOrderDate <> String.Empty Then
                        sql &= "  AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"
                    End If

                    Dim dt2 As DataTable = Me.DB.GetDataTable(sql)

                    If dt2.Rows.Count > 0 Then
                        Return Text.NullConvert(dt2.Rows(0)("PATIENT_ID"))
                    Else
                        Dim sql2 As String

                        sql2 = "SELECT PATIENT_ID FROM " & _TableName
                        sql2 &= " WHERE "
                        sql2 &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                        sql2 &= " AND COMPLETE_STATUS= '" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"

                        Dim dt3 As DataTable = Me.DB.GetDataTable(sql2)

                        If dt3.Rows.Count > 0 Then
                            Return Text.NullConvert(dt3.Rows(0)("PATIENT_ID"))
                        Else
                            Return String.Empty
                        End If
                    End If

                End If
            Catch ex As Exception
                ' Errors return the text "False" rather than a patient ID.
                Return CStr(False)
            End Try
        End Function


        ''' <summary>
        ''' オーダー日付を取得する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOrderDaterCompleteStatusNg(ByVal prmOrderNo As String) As String

            Dim sql As String
            Dim wSql As String

            Try
                sql = ""
                wSql = ""

                ' Runs the same query and returns the same results as
                ' GetOrderDateCompleteStatusNg, but does not clear the loaded records.
                wSql = "SELECT ORDER_DATE FROM " & _TableName
                wSql &= " WHERE "
                wSql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                wSql &= " AND COMPLETE_STATUS= '" & Structures.OrderCompleteStatusDiv.CompleteStatusOff & "'"

                Dim dt As DataTable = Me.DB.GetDataTable(wSql)

                If dt.Rows.Count > 0 Then
                    Return Text.NullConvert(dt.Rows(0)("ORDER_DATE"))
                Else
                    Return String.Empty
                End If

            Catch ex As Exception
                Return CStr(False)
            End Try
        End Function

        ''' <summary>
        ''' 指定されたレコードを削除する
        ''' </summary>
        ''' <param name="prmOrderNo">オーダーID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Delete(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
            Try
                Dim sql As String

                sql = ""

                ' Removes at most the one row with this key pair. Unlike DeleteDatabyOrderDate, it
                ' leaves DATA_ORDER_UNREGIST and DATA_ORDER_RIREKI untouched.
                sql = "DELETE FROM " & _TableName

                sql &= " WHERE "
                sql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
                sql &= "  AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"

                Return Me.DB.ExecuteSQL(sql)
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' 指定された日付以前のデータを削除する
        ''' </summary>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns>削除行数</returns>
        ''' <remarks></remarks>
        Public Function DeleteDatabyOrderDate(ByVal prmOrderDate As String) As Integer

            Dim RecoverCnt As Integer = 0
            Dim sql As String
            Dim SqlCnt As Integer

            Try
                sql = ""
                SqlCnt = 0

                sql = "DELETE FROM "
                ' ORDER_DATE is TEXT, so <= compares character by character, and prmOrderDate must
                ' use the same layout as the stored dates to select earlier days. Rows on the
                ' given date itself are deleted too.
                sql = sql & _TableName & " WHERE ORDER_DATE <= '" & EscapeSql(prmOrderDate) & "'"

                DB.ExecuteSQL(sql)
                ' ExecuteSQLCount is read before the next two deletes run, so the returned count
                ' covers DATA_ORDER only, not rows removed from the other tables.
                SqlCnt = DB.ExecuteSQLCount
                RecoverCnt = RecoverCnt + SqlCnt

                sql = "DELETE FROM "
                ' Applies the same cutoff to two more tables, each in its own statement. An
                ' exception in any step returns -1, although statements before the failing one
                ' were already sent.
                sql = sql & " DATA_ORDER_UNREGIST" & " WHERE ORDER_DATE <= '" & EscapeSql(prmOrderDate) & "'"

                DB.ExecuteSQL(sql)

                sql = "DELETE FROM "
                sql = sql & " DATA_ORDER_RIREKI" & " WHERE ORDER_DATE <= '" & EscapeSql(prmOrderDate) & "'"

                DB.ExecuteSQL(sql)

                Return RecoverCnt

            Catch ex As Exception
                Return -1
            End Try
        End Function


        ''' <summary>
        ''' オーダーデータ登録の確認
        ''' </summary>
        ''' <param name="prmOrderNo">オーダID</param>
        ''' <param name="prmOrderDate">オーダー日付</param>
        ''' <returns>オーダーデータ登録状態</returns>
        ''' <remarks></remarks>
        Public Function GetOrderEntryDiv(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As OrderEntryDiv

            ' One pass over all rows for the order number sets three flags: any open row, an open
            ' row on prmOrderDate, and any row on prmOrderDate. Open rows decide first. The last
            ' flag is consulted only when no row is open, so it then means a completed row on that
            ' date.
            Dim rtnOrderTMEntry As OrderEntryDiv = OrderEntryDiv.Order_Error
            Dim dt As DataTable
            Dim sql As String

            Try
                sql = "SELECT * FROM " & _TableName
                sql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"

                dt = Me.DB.GetDataTable(sql)
                Dim orderDate As String
                Dim compStatus As String

                If dt.Rows.Count > 0 Then

                    Dim dtOCNReg As Boolean = False
                    Dim dtOCYReg As Boolean = False
                    Dim dtOCNDateReg As Boolean = False

                    ' An open row counts as matching the date only when that open row itself is on
                    ' the requested date.
                    For i As Integer = 0 To dt.Rows.Count - 1

                        ' Each date is compared with prmOrderDate as exact text, so dates written
                        ' in different layouts never match.
                        orderDate = Text.NullConvert(dt.Rows(i)("ORDER_DATE"))
                        compStatus = Text.NullConvert(dt.Rows(i)("COMPLETE_STATUS"))

                        ' CDbl needs numeric status text. An empty or non-numeric COMPLETE_STATUS
                        ' raises an exception, and the method then returns Order_Error.
                        If CDbl(compStatus) = 0 Then

                            dtOCNReg = True
                            If orderDate = prmOrderDate Then
                                dtOCNDateReg = True
                            End If
                        End If

                        If orderDate = prmOrderDate Then

                            dtOCYReg = True
                        End If

                    Next

                    ' Example with rows (N, D1, completed) and (N, D2, open): asking for D2 gives
                    ' OrderNoDate_Complete_NG, and asking for D1 gives OrderNo_Complete_NG_Aru.
                    ' With only (N, D1, completed), D1 gives OrderNoDate_Complete_OK and D3 gives
                    ' OrderNo_Complete_NG_Nai.
                    If dtOCNReg = True Then

                        If dtOCNDateReg = True Then

                            rtnOrderTMEntry = OrderEntryDiv.OrderNoDate_Complete_NG


                        Else
                            rtnOrderTMEntry = OrderEntryDiv.OrderNo_Complete_NG_Aru
                        End If

                    Else
                        '完了状態1

                        If dtOCYReg = True Then

                            rtnOrderTMEntry = OrderEntryDiv.OrderNoDate_Complete_OK

                        Else
                            rtnOrderTMEntry = OrderEntryDiv.OrderNo_Complete_NG_Nai
                        End If

                    End If

                Else
                    ' Reached when no row at all exists for the order number, whatever the date.
                    rtnOrderTMEntry = OrderEntryDiv.OrderNo_Nothing

                End If

                Return rtnOrderTMEntry

            Catch ex As Exception

                ' Any exception, including a non-numeric status, ends up here rather than reaching
                ' the caller.
                Return OrderEntryDiv.Order_Error
            End Try

        End Function

        ''' <summary>
        ''' Result codes returned by GetOrderEntryDiv, with -1 reserved for an exception. The
        ''' numbers are set explicitly, so code that stores or compares them as integers relies on
        ''' these exact values.
        ''' </summary>
        Public Enum OrderEntryDiv

            ''' <summary>オーダー存在しない</summary>
            OrderNo_Nothing = 0

            ''' <summary>オーダーNG・存在する（完了状態0（未完了）、オーダー日付が一致</summary>
            OrderNoDate_Complete_NG = 1

            ''' <summary>オーダーOK・存在する（完了状態１（完了）</summary>
            OrderNoDate_Complete_OK = 2


            ''' <summary>オーダ日付NG・存在する（完了状態1（完了）でオーダー日付違い)</summary>
            OrderNo_Complete_NG_Nai = 3

            ''' <summary>オーダ日付NG・存在する（完了状態0（未完了）でオーダー日付違い)</summary>
            OrderNo_Complete_NG_Aru = 4

            ''' <summary>エラー</summary>
            Order_Error = -1
        End Enum

    End Class
End Namespace
