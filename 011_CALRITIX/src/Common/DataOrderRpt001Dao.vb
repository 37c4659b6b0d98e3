' Reads and writes rows of the DATA_ORDER_RPT_001 table through one DBCommon connection, with each
' row identified by TERM_ID, GROUP_SEQ and DATA_SEQ. Loadbyp runs a SELECT for one key, and
' SetDataTable rebuilds the Records list from the result. Regist and ReCordCount both read that
' list, so Loadbyp must run before either of them. Regist chooses between Insert and Update by
' searching that cached list rather than querying the table again. GetMaxGroupSeqby gives the next
' group number for this machine's TERM_ID.
Namespace Common
Public Class DataOrderRpt001Dao
    Inherits BaseDao

    ' テーブル/フィールド名定数
    Private Const TableName As String = "DATA_ORDER_RPT_001"

    ''' <summary>
    ''' レコードのカラム内容（プロパティ）
    ''' </summary>
    Public Class Record

        ''' <summary>
        ''' Together with GroupSeq and DataSeq, this forms the key that Loadbyp filters on, that
        ''' Regist matches on, and that Update and delete use in their WHERE clause.
        ''' </summary>
        Public TermId As String
        Public GroupSeq As Integer
        Public DataSeq As Integer
        Public OrderNo As String
        Public OrderDate As String
        Public PatientId As String
        Public OrderStatus As String
        Public OrderTz As String
        Public RegistKbn As String
        Public LastAccessDatetime As String
        Public CompleteStatus As String
        Public CompleteDatetime As String

    End Class

    ' レコードを保持するリスト
    Public Records As List(Of Record)

    ''' <summary>
    ''' Supplied by the caller rather than created here; every query and statement in this class
    ''' goes through this one instance, and Disconnect acts on it too.
    ''' </summary>
    Private _db As DBCommon = Nothing

    Public Sub New(ByVal prmDB As DBCommon)

        _db = prmDB

    End Sub

    Public Sub Disconnect()

        _db.Disconnect()

    End Sub

    ''' <summary>
    ''' The key parts arrive as strings, and SqlNum turns a non-numeric GROUP_SEQ or DATA_SEQ into
    ''' NULL. A comparison with NULL is never true, so for example prmGroupSeq "x" leaves Records
    ''' empty.
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)

        Dim strSQL As String = ""
        strSQL = " SELECT * FROM DATA_ORDER_RPT_001 "
        strSQL &= " WHERE TERM_ID ='" & SqlStr(prmTermId) & "' "
        strSQL &= " AND GROUP_SEQ =" & SqlNum(prmGroupSeq) & " "
        strSQL &= " AND DATA_SEQ =" & SqlNum(prmDataSeq) & " "
        strSQL &= " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"

        _db.GetDataTable(strSQL)
        ' Records is replaced entirely, so a second call discards whatever the first call loaded.
        SetDataTable(_db.GetDataTable(strSQL))

    End Sub

    ''' <summary>
    ''' Returns one more than the highest GROUP_SEQ stored where TERM_ID equals this computer's
    ''' name. With a stored maximum of 5 it returns 6. With no rows for this machine the GROUP BY
    ''' yields no row, so it returns 1.
    ''' </summary>
    Public Function GetMaxGroupSeqby() As Long

        Dim dtMstUpdate As DataTable
        Dim MaxGroupSeq As Long = 0
        Dim strSQL As String = ""
        dtMstUpdate = New DataTable

        strSQL = " SELECT MAX(GROUP_SEQ) FROM DATA_ORDER_RPT_001 "
        strSQL &= " WHERE TERM_ID ='" & Environment.MachineName & "' "
        strSQL &= " GROUP BY TERM_ID"
        dtMstUpdate = _db.GetDataTable(strSQL)
        If Not dtMstUpdate Is Nothing AndAlso dtMstUpdate.Rows.Count > 0 Then
            MaxGroupSeq = CALRITIX.Common.Text.NullConvertZero(dtMstUpdate.Rows(0).Item(0))
        End If

        MaxGroupSeq += 1
        Return MaxGroupSeq

    End Function

    ''' <summary>
    ''' Upsert keyed on TermId, GroupSeq and DataSeq, checked only against the Records list from the
    ''' latest Loadbyp. Records must already be loaded, or the loop fails on Nothing. A row added to
    ''' the table after that load is not seen. The record is also not appended to Records, so
    ''' registering the same key twice without reloading goes to Insert both times.
    ''' </summary>
    Public Sub Regist(ByVal prmData As Record)

        Dim existFlg As Boolean = False

        ' 登録するデータの重複チェック
        For i As Integer = 0 To Records.Count - 1

            ' And evaluates all three comparisons before deciding; the first matching entry ends
            ' the search.
            If Records(i).TermId = prmData.TermId And _
                    Records(i).GroupSeq = prmData.GroupSeq And _
                    Records(i).DataSeq = prmData.DataSeq Then

                existFlg = True
                Exit For

            End If
        Next

        If existFlg Then
            Update(prmData)
        Else
            Insert(prmData)
        End If

    End Sub

    ''' <summary>
    ''' Each column is read by name, so the SELECT result must contain every column listed here;
    ''' DataRow raises an error for an unknown column name.
    ''' </summary>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' リスト生成
        Records = New List(Of Record)

        For i As Integer = 0 To DbData.Rows.Count - 1
            Dim Record As New Record
            Record.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            Record.GroupSeq = NullConvertZero(DbData.Rows(i)("GROUP_SEQ"))
            Record.DataSeq = NullConvertZero(DbData.Rows(i)("DATA_SEQ"))
            Record.OrderNo = NullConvert(DbData.Rows(i)("ORDER_NO"))
            Record.OrderDate = NullConvert(DbData.Rows(i)("ORDER_DATE"))
            Record.PatientId = NullConvert(DbData.Rows(i)("PATIENT_ID"))
            Record.OrderStatus = NullConvert(DbData.Rows(i)("ORDER_STATUS"))
            Record.OrderTz = NullConvert(DbData.Rows(i)("ORDER_TZ"))
            Record.RegistKbn = NullConvert(DbData.Rows(i)("REGIST_KBN"))
            Record.LastAccessDatetime = NullConvert(DbData.Rows(i)("LAST_ACCESS_DATETIME"))
            Record.CompleteStatus = NullConvert(DbData.Rows(i)("COMPLETE_STATUS"))
            Record.CompleteDatetime = NullConvert(DbData.Rows(i)("COMPLETE_DATETIME"))

            '   データをセット
            Records.Add(Record)
        Next

    End Sub

    ''' <summary>
    ''' Public, so callers can reach it without the duplicate check in Regist. The two sequence keys
    ''' are written as unquoted numbers and every other field as a quoted string; a Nothing field
    ''' becomes an empty string literal through SqlStr.
    ''' </summary>
    Public Sub Insert(ByVal prmData As Record)

        Dim strSQL As String = "INSERT INTO DATA_ORDER_RPT_001 ("

        strSQL &= "  TERM_ID  "
        strSQL &= " ,GROUP_SEQ  "
        strSQL &= " ,DATA_SEQ "
        strSQL &= " ,ORDER_NO"
        strSQL &= " ,ORDER_DATE"
        strSQL &= " ,PATIENT_ID"
        strSQL &= " ,ORDER_STATUS"
        strSQL &= " ,ORDER_TZ"
        strSQL &= " ,REGIST_KBN"
        strSQL &= " ,LAST_ACCESS_DATETIME"
        strSQL &= " ,COMPLETE_STATUS"
        strSQL &= " ,COMPLETE_DATETIME"
        strSQL &= " ) "
        strSQL &= " VALUES ("
        strSQL &= " '" & SqlStr(prmData.TermId) & "'"
        strSQL &= ", " & prmData.GroupSeq & ""
        strSQL &= ", " & prmData.DataSeq & ""
        strSQL &= ", '" & SqlStr(prmData.OrderNo) & "'"
        strSQL &= ", '" & SqlStr(prmData.OrderDate) & "'"
        strSQL &= ", '" & SqlStr(prmData.PatientId) & "'"
        strSQL &= ", '" & SqlStr(prmData.OrderStatus) & "'"
        strSQL &= ", '" & SqlStr(prmData.OrderTz) & "'"
        strSQL &= ", '" & SqlStr(prmData.RegistKbn) & "'"
        strSQL &= ", '" & SqlStr(prmData.LastAccessDatetime) & "'"
        strSQL &= ", '" & SqlStr(prmData.CompleteStatus) & "'"
        strSQL &= ", '" & SqlStr(prmData.CompleteDatetime) & "'"
        strSQL &= " ) "

        _db.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Overwrites every non-key column from prmData, including with empty strings where a field is
    ''' Nothing. The three key columns only select the row and are never changed.
    ''' </summary>
    Private Sub Update(ByVal prmData As Record)

        Dim strSQL As String = "UPDATE DATA_ORDER_RPT_001 SET"

        strSQL &= "  ORDER_NO ='" & SqlStr(prmData.OrderNo) & "'"
        strSQL &= " ,ORDER_DATE ='" & SqlStr(prmData.OrderDate) & "'"
        strSQL &= " ,PATIENT_ID ='" & SqlStr(prmData.PatientId) & "'"
        strSQL &= " ,ORDER_STATUS ='" & SqlStr(prmData.OrderStatus) & "'"
        strSQL &= " ,ORDER_TZ ='" & SqlStr(prmData.OrderTz) & "'"
        strSQL &= " ,REGIST_KBN ='" & SqlStr(prmData.RegistKbn) & "'"
        strSQL &= " ,LAST_ACCESS_DATETIME ='" & SqlStr(prmData.LastAccessDatetime) & "'"
        strSQL &= " ,COMPLETE_STATUS ='" & SqlStr(prmData.CompleteStatus) & "'"
        strSQL &= " ,COMPLETE_DATETIME ='" & SqlStr(prmData.CompleteDatetime) & "'"
        strSQL &= " WHERE TERM_ID ='" & SqlStr(prmData.TermId) & "' "
        strSQL &= " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSQL &= " AND DATA_SEQ =" & prmData.DataSeq & " "


        _db.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Removes the rows matching the record's three key values; the Records list is left as it was.
    ''' </summary>
    Private Sub delete(ByVal prmData As Record)

        Dim strSQL As String = "DELETE FROM DATA_ORDER_RPT_001 "
        strSQL &= " WHERE TERM_ID ='" & SqlStr(prmData.TermId) & "' "
        strSQL &= " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSQL &= " AND DATA_SEQ =" & prmData.DataSeq & " "
        _db.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Counts the list from the latest Loadbyp, not the table; before any load Records is Nothing
    ''' and this call fails.
    ''' </summary>
    Public Function ReCordCount() As Integer

        Return Records.Count

    End Function

    ' 文字列リテラル用に単一引用符をエスケープ
    Private Function SqlStr(ByVal value As String) As String

        ' Doubling each quote keeps the value inside its literal, so a'b becomes a''b. Nothing
        ' yields an empty string, so callers store '' rather than NULL.
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")

    End Function

    ' 数値として解釈できる値のみを埋め込む
    Private Function SqlNum(ByVal value As String) As String

        Dim num As Long
        ' TryParse accepts a sign and surrounding whitespace, so " 7" becomes 7 and "-3" becomes
        ' -3. Empty, Nothing, decimal or out-of-range text falls through to NULL.
        If Long.TryParse(value, num) Then
            Return num.ToString()
        End If
        Return "NULL"

    End Function

End Class

End Namespace
