' Reads and updates the DATA_ORDER table, where orders are keyed by order number and order date,
' by building SQL text for the inherited DB object. Two load methods clear and refill the private
' _List, and callers then read it through GetRecordCount and GetRecord, so a load must run before
' any index is read, and each load replaces the previous result. The search load joins INF_PATIENT
' and takes its filters from a Record, whose blank fields and certain sentinel values add no
' condition. Separate functions answer order-entry questions for one order number: how its dates
' and completion states stand, which date to work on, and its patient ID; another marks one order
' date complete. The three lookups log any exception and return Order_Error or an empty string
' instead of rethrowing.
Imports POCTMng.Common
Imports System.Windows
Imports LogLib
Imports POCTMng.Common.DataOrderDao

Namespace Common

    ''' <summary>
    ''' オーダデータDao
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DataOrderDao
        Inherits BaseDao

        ''' <summary>
        ''' Source name passed to LogWriter when the order-entry lookups log an exception.
        ''' </summary>
        Private Const CLASS_NAME As String = "DataOrderDao"

        ''' <summary>
        ''' COMPLETE_STATUS values: UpdateCompletebyKey writes the same "1", and GetOrderEntryDiv
        ''' and GetOrderDatebyOrderNo treat "0" as not yet carried out.
        ''' </summary>
        Public Const DefCompleteStatusOff As String = "0"
        Public Const DefCompleteStatusOn As String = "1"

        ''' <summary>
        ''' REGIST_KBN values; in a search Record, RegistKbn "2" (like CompleteStatus "2") means no
        ''' filter on that column.
        ''' </summary>
        Public Const DefRegistKbn As String = "0"
        Public Const DefRegistKbnOn As String = "1"

        ''' <summary>
        ''' Holds the result of the last LoadByKey or LoadByOrderSearchCondition. Both clear it
        ''' first, so it never mixes two queries, and it stays empty until one of them runs.
        ''' </summary>
        Dim _List As New List(Of Record)
        Sub New()
            ' Every query except CreateTable names the table through _TableName, so this
            ' assignment must happen before any of them.
            _TableName = "DATA_ORDER"
        End Sub
        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CreateTable()
            Dim strSql As String

            ' All columns are TEXT, and dates are stored as strings of 8 or 14 characters. The key
            ' is the pair (ORDER_NO, ORDER_DATE), so one order number can have one row per date,
            ' which is why the order-entry lookups below scan several rows per number.
            strSql = "CREATE TABLE DATA_ORDER ( " _
                   & "  ORDER_NO TEXT(15)  " _
                   & " ,ORDER_DATE   TEXT(8)  " _
                   & " ,PATIENT_ID   TEXT(15) " _
                   & " ,ORDER_STATUS   TEXT(1) " _
                   & " ,ORDER_TZ   TEXT(1) " _
                   & " ,COMPLETE_STATUS   TEXT(1) " _
                   & " ,LAST_ACCESS_DATETIME   TEXT(14) " _
                   & " ,REGIST_KBN   TEXT(1) " _
                   & " ,COMPLETE_DATETIME   TEXT(14) " _
                   & " ,CONSTRAINT PrimaryKey PRIMARY KEY (ORDER_NO, ORDER_DATE) " _
                   & ")"
            ' No existence check is made before the CREATE TABLE is issued.
            DB.ExecuteSQL(strSql)


        End Sub
        Public Function GetRecordCount() As Integer
            Return _List.Count
        End Function
        ''' <summary>
        ''' idx is zero-based into the last loaded result; a value outside 0 to GetRecordCount() - 1
        ''' raises ArgumentOutOfRangeException from List(Of T).
        ''' </summary>
        Public Function GetRecord(ByVal idx As Integer) As Record
            Return _List.Item(idx)
        End Function

        ''' <summary>
        ''' キー検索
        ''' </summary>
        ''' <param name="prmOrderNo">オーダ№</param>
        ''' <remarks></remarks>
        Public Sub LoadByKey(ByVal prmOrderNo As String, ByVal prmOrderDate As String)
            Dim strSql As String = ""
            Dim dt As DataTable
            Dim dr As DataRow

            ' Values are embedded as quoted literals, so each passes through EscapeSql first; for
            ' example, AB'C becomes AB''C and stays inside its literal.
            strSql = "SELECT * FROM " & _TableName
            strSql &= " WHERE ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"

            ' With both keys given, the primary key allows at most one matching row; with
            ' prmOrderDate Nothing or empty, every date stored for the order number is returned.
            If (prmOrderDate IsNot Nothing AndAlso prmOrderDate <> String.Empty) Then
                strSql &= " AND ORDER_DATE ='" & EscapeSql(prmOrderDate) & "'"
            End If

            ' Cleared before the query, so a load that finds nothing leaves GetRecordCount at 0
            ' rather than showing the previous result.
            _List.Clear()

            dt = DB.GetDataTable(strSql)

            If dt.Rows.Count() > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    ' ConvertRow is used because this SELECT has no patient columns;
                    ' ConvertRowPlusPatient would fail on the missing PATIENT_NM.
                    _List.Add(ConvertRow(dt.Rows(i)))
                Next
            End If

        End Sub

        ''' <summary>
        ''' オーダ検索
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LoadByOrderSearchCondition(prmRec As Record)
            Dim strSql As String = ""

            'WHERE条件
            Dim whereSql As String = GetOrderSearchString(prmRec)

            'ORDER BY
            Dim orderBySql As String = ""

            '検出するデータテーブル
            Dim dt As DataTable
            Dim dr As DataRow = Nothing


            ' Columns are listed explicitly so that PATIENT_NM and NAME_KANA from INF_PATIENT come
            ' back beside the order columns that ConvertRowPlusPatient reads by name.
            strSql = "SELECT "
            strSql &= " O.ORDER_NO "
            strSql &= " ,O.ORDER_DATE "
            strSql &= " ,O.PATIENT_ID "
            strSql &= " ,O.ORDER_STATUS "
            strSql &= " ,O.ORDER_TZ "
            strSql &= " ,O.COMPLETE_STATUS "
            strSql &= " ,O.LAST_ACCESS_DATETIME "
            strSql &= " ,O.REGIST_KBN "
            strSql &= " ,O.COMPLETE_DATETIME "
            strSql &= " ,P.PATIENT_NM "
            strSql &= " ,P.NAME_KANA "
            strSql &= " FROM " & _TableName & " O "
            ' LEFT OUTER JOIN keeps orders whose PATIENT_ID has no INF_PATIENT row, with null name
            ' columns. Once a name or kana filter is set, those rows drop out, because LIKE
            ' against null is not true.
            strSql &= " LEFT OUTER JOIN INF_PATIENT P "
            strSql &= " ON O.PATIENT_ID = P.PATIENT_ID "

            If whereSql <> "" Then
                ' The WHERE clause has to sit between the join and ORDER BY; an empty filter
                ' string therefore lists every order.
                orderBySql &= " WHERE " & whereSql
            End If

            strSql &= orderBySql

            ' Sorted by order number, then patient, then date, so the rows of one order number
            ' stay together in _List.
            strSql &= " ORDER BY O.ORDER_NO"
            strSql &= " ,O.PATIENT_ID"
            strSql &= " ,O.ORDER_DATE"

            _List.Clear()

            dt = DB.GetDataTable(strSql)

            If dt.Rows.Count() > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    _List.Add(ConvertRowPlusPatient(dt.Rows(i)))
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds the WHERE body without the keyword, joining each active condition with AND, and
        ''' returns an empty string when none is active. Text filters are prefix matches: OrderNo
        ''' "A12" with PatientId "P1" gives O.ORDER_NO LIKE 'A12%' AND O.PATIENT_ID LIKE 'P1%'.
        ''' </summary>
        Private Function GetOrderSearchString(prmRec As Record) As String
            Dim strWhere As String = ""


            'オーダ№
            If (prmRec.OrderNo <> "") Then
                ' Blank fields add nothing. A Nothing field also counts as blank here, since VB
                ' string comparison treats Nothing as equal to an empty string.
                strWhere = "O.ORDER_NO LIKE '" & EscapeSql(prmRec.OrderNo) & "%'"

            End If
            '患者ID
            If (prmRec.PatientId <> "") Then
                If strWhere <> "" Then strWhere &= " AND "
                strWhere &= "O.PATIENT_ID LIKE '" & EscapeSql(prmRec.PatientId) & "%'"
            End If
            '患者名称
            If (prmRec.PatientName <> "") Then
                If strWhere <> "" Then strWhere &= " AND "
                strWhere &= "P.PATIENT_NM LIKE '" & EscapeSql(prmRec.PatientName) & "%'"
            End If
            'カナ
            If (prmRec.PatientKana <> "") Then
                If strWhere <> "" Then strWhere &= " AND "
                strWhere &= "P.NAME_KANA LIKE '" & EscapeSql(prmRec.PatientKana) & "%'"
            End If
            '日付
            If (prmRec.OrderDate <> "") Then
                If strWhere <> "" Then strWhere &= " AND "
                ' The prefix comes from GetDateYMD applied to the raw OrderDate, not from the
                ' field as typed.
                strWhere &= "O.ORDER_DATE LIKE '" & GetDateYMD(prmRec.OrderDate) & "%'"
            End If
            'オーダー時間帯
            If (prmRec.OrderTz <> "") AndAlso ((CType(prmRec.OrderTz, Double)) <> 9) Then
                If strWhere <> "" Then strWhere &= " AND "
                ' OrderTz "9" skips this condition, so 9 acts as "any time zone"; another value
                ' such as "1" becomes O.ORDER_TZ LIKE '1%'. The Double conversion in the test
                ' raises an exception for a non-numeric value.
                strWhere &= "O.ORDER_TZ LIKE '" & prmRec.OrderTz & "%'"
            End If
            'ステータス
            If (prmRec.OrderStatus <> "") AndAlso ((CType(prmRec.OrderStatus, Double)) <> 0) Then
                If strWhere <> "" Then strWhere &= " AND "
                ' OrderStatus "0" means no filter. Any other value is converted to Integer, and
                ' the text GetOrderFlgbyStatus returns for it is placed inside IN ( ) as it
                ' stands.
                strWhere &= "O.ORDER_STATUS IN (" & GetOrderFlgbyStatus(CType(prmRec.OrderStatus, Integer)) & ") "
            End If
            '実施状態
            If (prmRec.CompleteStatus <> "") AndAlso (CType(prmRec.CompleteStatus, Double)) <> 2 Then
                If strWhere <> "" Then strWhere &= " AND "
                ' CompleteStatus "2" means both states; "0" or "1" selects that stored value
                ' exactly, matching DefCompleteStatusOff and DefCompleteStatusOn.
                strWhere &= "O.COMPLETE_STATUS IN ('" & prmRec.CompleteStatus & "') "
            End If

            '登録区分
            If (prmRec.RegistKbn <> "") AndAlso (CType(prmRec.RegistKbn, Double)) <> 2 Then
                If strWhere <> "" Then strWhere &= " AND "
                ' RegistKbn follows the same rule: "2" leaves the column unfiltered, while "0" or
                ' "1" matches DefRegistKbn or DefRegistKbnOn.
                strWhere &= "O.REGIST_KBN IN ('" & prmRec.RegistKbn & "') "
            End If

            Return strWhere

        End Function
        ''' <summary>
        ''' Maps one joined row to a Record that includes PatientName and PatientKana. The row must
        ''' carry PATIENT_NM and NAME_KANA columns, or DataRow.Item throws.
        ''' </summary>
        Private Function ConvertRowPlusPatient(ByVal prmrow As DataRow) As Record

            Dim returnrec As New Record

            With returnrec
                .OrderNo = NullConvertNothing(prmrow.Item("ORDER_NO"))
                .OrderDate = NullConvertNothing(prmrow.Item("ORDER_DATE"))
                .PatientId = NullConvertNothing(prmrow.Item("PATIENT_ID"))
                .OrderStatus = NullConvert(prmrow.Item("ORDER_STATUS"))
                .OrderTz = NullConvert(prmrow.Item("ORDER_TZ"))
                .CompleteStatus = NullConvert(prmrow.Item("COMPLETE_STATUS"))
                .LastAccessDatetime = NullConvert(prmrow.Item("LAST_ACCESS_DATETIME"))
                .RegistKbn = NullConvert(prmrow.Item("REGIST_KBN"))
                .CompleteDatetime = NullConvert(prmrow.Item("COMPLETE_DATETIME"))
                '2014/08/20 追加 リンク結合
                .PatientName = NullConvert(prmrow.Item("PATIENT_NM"))
                .PatientKana = NullConvert(prmrow.Item("NAME_KANA"))
                '2014/08/20 追加 リンク結合
            End With

            Return returnrec
        End Function

        ''' <summary>
        ''' Maps a plain DATA_ORDER row; PatientName and PatientKana stay Nothing in the result.
        ''' </summary>
        Private Function ConvertRow(ByVal prmrow As DataRow) As Record

            Dim returnrec As New Record

            With returnrec
                .OrderNo = NullConvertNothing(prmrow.Item("ORDER_NO"))
                .OrderDate = NullConvertNothing(prmrow.Item("ORDER_DATE"))
                .PatientId = NullConvertNothing(prmrow.Item("PATIENT_ID"))
                .OrderStatus = NullConvert(prmrow.Item("ORDER_STATUS"))
                .OrderTz = NullConvert(prmrow.Item("ORDER_TZ"))
                .CompleteStatus = NullConvert(prmrow.Item("COMPLETE_STATUS"))
                .LastAccessDatetime = NullConvert(prmrow.Item("LAST_ACCESS_DATETIME"))
                .RegistKbn = NullConvert(prmrow.Item("REGIST_KBN"))
                .CompleteDatetime = NullConvert(prmrow.Item("COMPLETE_DATETIME"))

            End With

            Return returnrec
        End Function

        ''' <summary>
        ''' オーダ存在チェック
        ''' </summary>
        ''' <param name="prmRecord">存在チェックするオーダ情報</param>
        ''' <returns>True；存在する, False：存在しない</returns>
        ''' <remarks></remarks>
        Private Function isExist(ByVal prmRecord As Record) As Boolean
            Dim strSql As String = ""
            Dim dt As DataTable
            Dim ret As Boolean

            ' Returns True as soon as one row matches both key parts, and ret defaults to False
            ' when there are none. Unlike LoadByKey, an empty OrderDate is still compared
            ' literally instead of being dropped.
            strSql = "SELECT * FROM " & _TableName
            strSql &= " WHERE "
            strSql &= "  ORDER_NO ='" & EscapeSql(prmRecord.OrderNo) & "'"
            strSql &= " AND ORDER_DATE ='" & EscapeSql(prmRecord.OrderDate) & "'"

            dt = DB.GetDataTable(strSql)
            If dt.Rows.Count > 0 Then
                ret = True
            End If

            Return ret

        End Function

        ''' <summary>
        ''' DataTableをリストに変換
        ''' </summary>
        ''' <param name="prmDt">フォーマット変換する元になるデータテーブル</param>
        ''' <returns>フォーマット変換されたデータテーブルを返す</returns>
        ''' <remarks></remarks>
        Private Function ConvertDataTable(ByVal prmDt As DataTable) As List(Of Record)
            ' Builds a fresh list from any table with the nine DATA_ORDER columns and leaves _List
            ' untouched. Unlike ConvertRow, every column, keys included, goes through NullConvert.
            Dim ret As New List(Of Record)

            For i = 0 To prmDt.Rows.Count - 1
                With prmDt
                    Dim rec As New Record
                    rec.OrderNo = NullConvert(.Rows(i)("ORDER_NO"))
                    rec.OrderDate = NullConvert(.Rows(i)("ORDER_DATE"))
                    rec.PatientId = NullConvert(.Rows(i)("PATIENT_ID"))
                    rec.OrderStatus = NullConvert(.Rows(i)("ORDER_STATUS"))
                    rec.OrderTz = NullConvert(.Rows(i)("ORDER_TZ"))
                    rec.CompleteStatus = NullConvert(.Rows(i)("COMPLETE_STATUS"))
                    rec.LastAccessDatetime = NullConvert(.Rows(i)("LAST_ACCESS_DATETIME"))
                    rec.RegistKbn = NullConvert(.Rows(i)("REGIST_KBN"))
                    rec.CompleteDatetime = NullConvert(.Rows(i)("COMPLETE_DATETIME"))
                    ret.Add(rec)
                End With
            Next

            Return ret

        End Function

        ''' <summary>
        ''' Marks one order date as carried out: COMPLETE_STATUS becomes "1" and COMPLETE_DATETIME
        ''' gets the current time text. The WHERE always includes both key parts, so only that row
        ''' can change, and a row already complete receives a new time. The Boolean comes straight
        ''' from DB.ExecuteSQL, with no exception handling here.
        ''' </summary>
        Public Function UpdateCompletebyKey(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean

            Dim strSql As String = ""

            strSql = "UPDATE " & _TableName & " SET "
            strSql &= "  COMPLETE_STATUS= '" & 1 & "'"
            strSql &= ", COMPLETE_DATETIME= '" & GetNow_yyyyMMddHHmmss() & "'"

            strSql &= " WHERE "

            strSql &= "  ORDER_NO ='" & EscapeSql(prmOrderNo) & "'"
            strSql &= " AND ORDER_DATE = '" & EscapeSql(prmOrderDate) & "'"

            Return DB.ExecuteSQL(strSql)

        End Function

        'add 2014/08/20 依頼番号 181の対応　オーダエントリ機能　--- ---
        Public Enum OrderEntryDiv
            ''' <summary>
            ''' Results of GetOrderEntryDiv. Values 1 and 2 mean a row exists for the given date,
            ''' and 3 and 4 mean only other dates exist. NG/Aru mean some row of the order number
            ''' still has COMPLETE_STATUS 0; OK/Nai mean none does.
            ''' </summary>
            OrderNo_Nothing = 0         '対象オーダ№なし

            OrderNoDate_Complete_NG = 1 '対象オーダ№・日付（オーダデータ）と実施状態（オーダデータ）：NG（未実施）
            OrderNoDate_Complete_OK = 2  '対象オーダ№・日付（オーダデータ）と実施状態（オーダデータ）：OK（実施済）
            OrderNo_Complete_NG_Nai = 3  '対象オーダ№はあるが、日付は合致せず（全て未実施）
            OrderNo_Complete_NG_Aru = 4   '対象オーダ№はあるが、日付は合致せず（未実施分有り）

            ''' <summary>
            ''' Returned when an exception occurs during the lookup.
            ''' </summary>
            Order_Error = -1     'その他エラー
        End Enum

        Public Function GetOrderEntryDiv(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As OrderEntryDiv
            'エラー初期化
            Dim ret As OrderEntryDiv = OrderEntryDiv.Order_Error
            Dim dt As DataTable
            Dim strSql As String

            Dim OrderDate As String
            Dim OrderComplete As String
            Dim bolOrderDate_Flg As Boolean
            Dim bolCompleteNG_Flg As Boolean

            Try

                ' The incoming date is reformatted with Text.GetDateFormat8By10 first, because it
                ' is compared as text against the stored ORDER_DATE values.
                prmOrderDate = Text.GetDateFormat8By10(prmOrderDate)

                'SQL文（全取得：全日付）--------------------------------------------------------------------------------------------
                strSql = "SELECT * FROM " & _TableName
                strSql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
                ' All dates of the order number are read, not only the requested one, because the
                ' answer also depends on the other dates.
                dt = DB.GetDataTable(strSql)
                '---------------------------------------------------------------------------------------------------------------

                If dt.Rows.Count > 0 Then                                       '該当データ数有り

                    bolCompleteNG_Flg = False                                     'フラグ初期化：未実施なし
                    bolOrderDate_Flg = False                                        'フラグ初期化：該当日付なし


                    ' Both flags look at every row, so any row with COMPLETE_STATUS 0 sets the
                    ' unfinished flag whatever its date. For example, rows (date A, "1") and (date
                    ' B, "0") with prmOrderDate A give OrderNoDate_Complete_NG, even though the
                    ' row for A is complete.
                    For i = 0 To dt.Rows.Count - 1

                        OrderDate = NullConvert(dt.Rows(i)("ORDER_DATE"))           '該当レコードの日付取得
                        OrderComplete = NullConvert(dt.Rows(i)("COMPLETE_STATUS"))
                        ' The comparison is numeric, so "0" and "00" both count as not carried
                        ' out; a non-numeric status raises, and the function returns Order_Error.
                        If CType(OrderComplete, Double) = 0 Then
                            bolCompleteNG_Flg = True
                        End If

                        If OrderDate = prmOrderDate Then
                            bolOrderDate_Flg = True
                        End If

                    Next

                    If bolCompleteNG_Flg = True Then
                        If bolOrderDate_Flg = True Then
                            ret = OrderEntryDiv.OrderNoDate_Complete_NG             '実施確認をする必要がある、未実施データが存在する
                        Else
                            ret = OrderEntryDiv.OrderNo_Complete_NG_Aru             '対象オーダ№はあるが、日付は合致せず（未実施分有り）
                        End If
                    Else
                        If bolOrderDate_Flg = True Then
                            ret = OrderEntryDiv.OrderNoDate_Complete_OK             '実施確認をするデータは全て完了、入力可能なオーダデータ無いのを表示しろ
                        Else
                            ret = OrderEntryDiv.OrderNo_Complete_NG_Nai             '実施確認をするデータは全て完了、日付は合致せず（全て未実施）
                        End If
                    End If

                Else
                    ' There is no row at all for the order number, whatever the date.
                    ret = OrderEntryDiv.OrderNo_Nothing                             '該当データ無し
                End If

                Return ret

            Catch ex As Exception
                ' The exception is written to both the action log and the error log, then mapped
                ' to Order_Error so callers receive a value instead of an exception.
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Logic, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                Log.AddErrLog(ex, "")
                'エラー
                Return OrderEntryDiv.Order_Error
            End Try

        End Function

        ''' <summary>
        ''' Picks the order date to work on for an order number and passes its patient ID back
        ''' through refPatientId. An unfinished row (COMPLETE_STATUS 0) wins; failing that, the row
        ''' with the greatest ORDER_DATE text is used. With no row at all, the result is an empty
        ''' string and refPatientId is left unchanged.
        ''' </summary>
        Public Function GetOrderDatebyOrderNo(ByVal prmOrderNo As String, Optional ByRef refPatientId As String = "") As String

            Dim CompleteFlg As Boolean = False

            Dim dt As DataTable
            Dim dtComplete As DataTable
            Dim dtOrderDate As DataTable
            Dim strSql As String
            Dim strSqlComplete As String
            Dim strSqlPrevdate As String

            Try
                'SQL文（検索）--------------------------------------------------------------------------------------------
                strSql = "SELECT * FROM " & _TableName
                strSql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
                dt = DB.GetDataTable(strSql)
                '---------------------------------------------------------------------------------------------------------

                If dt.Rows.Count > 0 Then
                    ' Both branches inside the loop return, so only the pass with i = 0 runs, and
                    ' row 0 of each follow-up query is the one used.
                    For i As Integer = 0 To dt.Rows.Count - 1
                        '未実施分検索SQL文------------------------------------------------------------------------------------
                        strSqlComplete = "SELECT * FROM " & _TableName
                        strSqlComplete &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
                        strSqlComplete &= " AND COMPLETE_STATUS = '" & 0 & "'"
                        ' The query has no ORDER BY, so when several dates are unfinished, the one
                        ' returned is whichever row the database lists first.
                        dtComplete = DB.GetDataTable(strSqlComplete)
                        '------------------------------------------------------------------------------------------------------

                        If dtComplete.Rows.Count > 0 Then
                            refPatientId = NullConvert(dtComplete.Rows(i)("PATIENT_ID"))
                            Return NullConvert(dtComplete.Rows(i)("ORDER_DATE"))
                        Else
                            '実施分有り、未実施分無しの場合の検索-----------------------------------------------------
                            strSqlPrevdate = "SELECT * FROM " & _TableName
                            strSqlPrevdate &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
                            ' Reached only when no row of the order is unfinished; the subquery
                            ' chooses the greatest ORDER_DATE compared as text.
                            strSqlPrevdate &= " AND ORDER_DATE = (SELECT MAX(ORDER_DATE) FROM " & _TableName
                            strSqlPrevdate &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "')"
                            dtOrderDate = DB.GetDataTable(strSqlPrevdate)
                            '---------------------------------------------------------------------------------------

                            If dtOrderDate.Rows.Count > 0 Then
                                refPatientId = NullConvert(dtOrderDate.Rows(i)("PATIENT_ID"))
                                Return NullConvert(dtOrderDate.Rows(i)("ORDER_DATE"))
                            End If

                            ' An empty string is also returned when the max-date query finds
                            ' nothing.
                            Return ""
                            '---------------------------------------------------------------------------------------
                        End If
                    Next
                Else
                    Return ""
                End If

                Return CompleteFlg

            Catch ex As Exception
                ' After logging, the same empty string as for an unknown order number is returned,
                ' so the return value alone does not distinguish the two cases.
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Logic, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                Log.AddErrLog(ex, "")
                Return ""
            End Try

        End Function
        'add 2014/08/20 依頼番号 181の対応　オーダエントリ機能　--- ---

        ''' <summary>
        ''' オーダーNo.の患者ID（日付が複数あれば最新のオーダー日付の行、なければ空文字）
        ''' </summary>
        Public Function GetPatientIdbyOrderId(ByVal prmOrderNo As String) As String
            ' The value is bound to the ? placeholder rather than embedded in the text, so
            ' EscapeSql is not needed here. DESC order puts the greatest ORDER_DATE text first,
            ' and only that row is read.
            Dim strSql As String = "SELECT PATIENT_ID FROM " & _TableName & " WHERE ORDER_NO = ? ORDER BY ORDER_DATE DESC"
            Try
                Dim dt As DataTable = DB.GetDataTable(strSql, New Object() {prmOrderNo})
                ' An unknown order number yields an empty string, as does an exception below.
                If dt.Rows.Count = 0 Then
                    Return ""
                End If
                Return NullConvert(dt.Rows(0)("PATIENT_ID"))
            Catch ex As Exception
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Logic, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                Log.AddErrLog(ex, "")
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' SQL文字列リテラル用エスケープ
        ''' </summary>
        ''' <param name="prmValue">埋め込む値</param>
        ''' <returns>単一引用符をエスケープした値</returns>
        ''' <remarks></remarks>
        Private Shared Function EscapeSql(ByVal prmValue As String) As String
            ' Nothing passes through unchanged; in the concatenations that call this, VB's &
            ' treats Nothing as an empty string, which yields the literal ''.
            If prmValue Is Nothing Then
                Return prmValue
            End If
            ' Doubling each single quote keeps the value inside its quoted literal, so AB'C
            ' becomes AB''C. Only single quotes change; % or _ in a search value still act as LIKE
            ' wildcards.
            Return prmValue.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Plain holder for one DATA_ORDER row, also used as the search filter for
        ''' LoadByOrderSearchCondition. All values, dates and status codes included, are strings,
        ''' and PatientName and PatientKana are filled only by the joined search.
        ''' </summary>
        Public Class Record
            Private _OrderNo As String
            Public Property OrderNo() As String
                Get
                    Return _OrderNo
                End Get
                Set(ByVal value As String)
                    _OrderNo = value
                End Set
            End Property
            ''' <summary>
            ''' Together with OrderNo, forms the table key; the column holds 8 characters of text.
            ''' </summary>
            Private _OrderDate As String
            Public Property OrderDate() As String
                Get
                    Return _OrderDate
                End Get
                Set(ByVal value As String)
                    _OrderDate = value
                End Set
            End Property
            Private _PatientId As String
            Public Property PatientId() As String
                Get
                    Return _PatientId
                End Get
                Set(ByVal value As String)
                    _PatientId = value
                End Set
            End Property
            Private _OrderStatus As String
            Public Property OrderStatus() As String
                Get
                    Return _OrderStatus
                End Get
                Set(ByVal value As String)
                    _OrderStatus = value
                End Set
            End Property
            ''' <summary>
            ''' Order time zone code; as a search filter, "9" means any.
            ''' </summary>
            Private _OrderTz As String
            Public Property OrderTz() As String
                Get
                    Return _OrderTz
                End Get
                Set(ByVal value As String)
                    _OrderTz = value
                End Set
            End Property
            ''' <summary>
            ''' "0" means not carried out and "1" carried out; "2" appears only as a search value,
            ''' meaning either.
            ''' </summary>
            Private _CompleteStatus As String
            Public Property CompleteStatus() As String
                Get
                    Return _CompleteStatus
                End Get
                Set(ByVal value As String)
                    _CompleteStatus = value
                End Set
            End Property
            Private _LastAccessDatetime As String
            Public Property LastAccessDatetime() As String
                Get
                    Return _LastAccessDatetime
                End Get
                Set(ByVal value As String)
                    _LastAccessDatetime = value
                End Set
            End Property
            Private _RegistKbn As String
            Public Property RegistKbn() As String
                Get
                    Return _RegistKbn
                End Get
                Set(ByVal value As String)
                    _RegistKbn = value
                End Set
            End Property
            ''' <summary>
            ''' Set by UpdateCompletebyKey to the current time text when the row is marked complete.
            ''' </summary>
            Private _CompleteDatetime As String
            Public Property CompleteDatetime() As String
                Get
                    Return _CompleteDatetime
                End Get
                Set(ByVal value As String)
                    _CompleteDatetime = value
                End Set
            End Property
            ''' <summary>
            ''' Filled from INF_PATIENT.PATIENT_NM by the search join; also used as a prefix filter
            ''' on that column.
            ''' </summary>
            Private _PatientName As String
            Public Property PatientName() As String
                Get
                    Return _PatientName
                End Get
                Set(ByVal value As String)
                    _PatientName = value
                End Set
            End Property
            ''' <summary>
            ''' Filled from INF_PATIENT.NAME_KANA by the search join; also used as a prefix filter
            ''' on that column.
            ''' </summary>
            Private _PatientKana As String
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
