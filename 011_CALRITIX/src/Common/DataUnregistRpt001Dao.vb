' Reads and writes rows of the DATA_UNREGIST_RPT_001 table through one DBCommon connection, with
' each row identified by TERM_ID, GROUP_SEQ and DATA_SEQ. Loadbyp selects the rows for one key,
' and SetDataTable turns them into the DataUnregistRpt001s list. Regist and ReCordCount work only
' from that list, so Loadbyp has to run first. Regist picks Update when the key is already in the
' list and Insert otherwise. GetMaxGroupSeqby supplies the next GROUP_SEQ for this machine's
' TERM_ID.
Namespace Common
Public Class DataUnregistRpt001Dao
    Inherits BaseDao

    ' テーブル/フィールド名定数
    Private Const TableName As String = "DATA_UNREGIST_RPT_001"

    ''' <summary>
    ''' レコードのカラム内容（プロパティ）
    ''' </summary>
    Public Class DataUnregistRpt001

        ''' <summary>
        ''' First of the three key fields; with GroupSeq and DataSeq it forms the WHERE clause of
        ''' Loadbyp, Update and delete, and the match test in Regist.
        ''' </summary>
        Public TermId As String
        Public GroupSeq As Integer
        Public DataSeq As Integer
        Public SerialNo As String
        Public MeasSeq As String
        Public ByotoId As String
        Public OrderNo As String
        Public OrderDate As String
        Public PatientId As String
        Public UserId As String
        Public MeasDay As String
        Public MeasTime As String
        Public SensorLotno As String
        Public MeasTz As String
        ''' <summary>
        ''' Numeric like the two sequence fields, so Insert and Update write it unquoted, unlike the
        ''' string fields around it.
        ''' </summary>
        Public Glucose As Integer
        Public HostsendFlg As String
        Public HlFlg As String
        Public Mark As String
        Public CauseFlg As String

    End Class

    ' レコードを保持するリスト
    Public DataUnregistRpt001s As List(Of DataUnregistRpt001)

    ''' <summary>
    ''' Owned by the caller and only borrowed here; Disconnect acts on this same instance.
    ''' </summary>
    Private _db As DBCommon = Nothing

    Public Sub New(ByVal prmDB As DBCommon)

        _db = prmDB

    End Sub

    Public Sub Disconnect()

        _db.Disconnect()

    End Sub

    ''' <summary>
    ''' A GROUP_SEQ or DATA_SEQ that is not an integer becomes NULL through SqlNum, which no row can
    ''' equal. For example, "abc" gives an empty list rather than an error.
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)

        Dim strSQL As String = ""
        strSQL = " SELECT * FROM DATA_UNREGIST_RPT_001 "
        strSQL &= " WHERE TERM_ID ='" & SqlStr(prmTermId) & "' "
        strSQL &= " AND GROUP_SEQ =" & SqlNum(prmGroupSeq) & " "
        strSQL &= " AND DATA_SEQ =" & SqlNum(prmDataSeq) & " "
        strSQL &= " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        _db.GetDataTable(strSQL)
        ' The list is rebuilt from scratch, so the previous load's entries are dropped.
        SetDataTable(_db.GetDataTable(strSQL))

    End Sub

    ''' <summary>
    ''' Next group number for TERM_ID equal to this computer's name. If the stored maximum is 12 it
    ''' returns 13. If this machine has no rows, the grouped query returns nothing, the count stays
    ''' 0, and it returns 1.
    ''' </summary>
    Public Function GetMaxGroupSeqby() As Long

        Dim dtMstUpdate As DataTable
        Dim MaxGroupSeq As Long = 0
        Dim strSQL As String = ""
        dtMstUpdate = New DataTable

        strSQL = " SELECT MAX(GROUP_SEQ) FROM DATA_UNREGIST_RPT_001 "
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
    ''' Chooses Update or Insert by the key match against the list from the latest Loadbyp, not
    ''' against the table. The list must be loaded first, or the loop fails on Nothing. The new
    ''' record is not added to the list, so repeating the call with the same key before reloading
    ''' inserts again.
    ''' </summary>
    Public Sub Regist(ByVal prmData As DataUnregistRpt001)

        Dim existFlg As Boolean = False

        ' 登録するデータの重複チェック
        For i As Integer = 0 To DataUnregistRpt001s.Count - 1
            ' All three comparisons are evaluated, since And does not short-circuit; the loop
            ' stops at the first match.
            If DataUnregistRpt001s(i).TermId = prmData.TermId And _
                    DataUnregistRpt001s(i).GroupSeq = prmData.GroupSeq And _
                    DataUnregistRpt001s(i).DataSeq = prmData.DataSeq Then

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
    ''' Each column is fetched by name, so the result set must contain all nineteen columns below;
    ''' DataRow raises an error for an unknown name.
    ''' </summary>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' リスト生成
        DataUnregistRpt001s = New List(Of DataUnregistRpt001)

        For i As Integer = 0 To DbData.Rows.Count - 1
            Dim DataUnregistRpt001 As New DataUnregistRpt001
            DataUnregistRpt001.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            DataUnregistRpt001.GroupSeq = NullConvertZero(DbData.Rows(i)("GROUP_SEQ"))
            DataUnregistRpt001.DataSeq = NullConvertZero(DbData.Rows(i)("DATA_SEQ"))
            DataUnregistRpt001.SerialNo = NullConvert(DbData.Rows(i)("SERIAL_NO"))
            DataUnregistRpt001.MeasSeq = NullConvert(DbData.Rows(i)("MEAS_SEQ"))
            DataUnregistRpt001.ByotoId = NullConvert(DbData.Rows(i)("BYOTO_ID"))
            DataUnregistRpt001.OrderNo = NullConvert(DbData.Rows(i)("ORDER_NO"))
            DataUnregistRpt001.OrderDate = NullConvert(DbData.Rows(i)("ORDER_DATE"))
            DataUnregistRpt001.PatientId = NullConvert(DbData.Rows(i)("PATIENT_ID"))
            DataUnregistRpt001.UserId = NullConvert(DbData.Rows(i)("USER_ID"))
            DataUnregistRpt001.MeasDay = NullConvert(DbData.Rows(i)("MEAS_DAY"))
            DataUnregistRpt001.MeasTime = NullConvert(DbData.Rows(i)("MEAS_TIME"))
            DataUnregistRpt001.SensorLotno = NullConvert(DbData.Rows(i)("SENSOR_LOTNO"))
            DataUnregistRpt001.MeasTz = NullConvert(DbData.Rows(i)("MEAS_TZ"))
            DataUnregistRpt001.Glucose = NullConvertZero(DbData.Rows(i)("GLUCOSE"))
            DataUnregistRpt001.HostsendFlg = NullConvert(DbData.Rows(i)("HOSTSEND_FLG"))
            DataUnregistRpt001.HlFlg = NullConvert(DbData.Rows(i)("HL_FLG"))
            DataUnregistRpt001.Mark = NullConvert(DbData.Rows(i)("MARK"))
            DataUnregistRpt001.CauseFlg = NullConvert(DbData.Rows(i)("CAUSE_FLG"))

            '   データをセット
            DataUnregistRpt001s.Add(DataUnregistRpt001)
        Next

    End Sub

    ''' <summary>
    ''' Public, so it can be called directly, skipping Regist's duplicate check. The column list and
    ''' the VALUES list must stay in the same order. GroupSeq, DataSeq and Glucose go in unquoted,
    ''' and every string field is quoted, with Nothing stored as an empty string.
    ''' </summary>
    Public Sub Insert(ByVal prmData As DataUnregistRpt001)

        Dim strSQL As String = "INSERT INTO DATA_UNREGIST_RPT_001 ("

        strSQL &= "  TERM_ID  "
        strSQL &= " ,GROUP_SEQ  "
        strSQL &= " ,DATA_SEQ "
        strSQL &= " ,SERIAL_NO"
        strSQL &= " ,MEAS_SEQ"
        strSQL &= " ,BYOTO_ID"
        strSQL &= " ,ORDER_NO"
        strSQL &= " ,ORDER_DATE"
        strSQL &= " ,PATIENT_ID"
        strSQL &= " ,USER_ID"
        strSQL &= " ,MEAS_DAY"
        strSQL &= " ,MEAS_TIME"
        strSQL &= " ,SENSOR_LOTNO"
        strSQL &= " ,MEAS_TZ"
        strSQL &= " ,GLUCOSE"
        strSQL &= " ,HOSTSEND_FLG"
        strSQL &= " ,HL_FLG"
        strSQL &= " ,MARK"
        strSQL &= " ,CAUSE_FLG"
        strSQL &= " ) "
        strSQL &= " VALUES ("
        strSQL &= " '" & SqlStr(prmData.TermId) & "'"
        strSQL &= ", " & prmData.GroupSeq & ""
        strSQL &= ", " & prmData.DataSeq & ""
        strSQL &= ", '" & SqlStr(prmData.SerialNo) & "'"
        strSQL &= ", '" & SqlStr(prmData.MeasSeq) & "'"
        strSQL &= ", '" & SqlStr(prmData.ByotoId) & "'"
        strSQL &= ", '" & SqlStr(prmData.OrderNo) & "'"
        strSQL &= ", '" & SqlStr(prmData.OrderDate) & "'"
        strSQL &= ", '" & SqlStr(prmData.PatientId) & "'"
        strSQL &= ", '" & SqlStr(prmData.UserId) & "'"
        strSQL &= ", '" & SqlStr(prmData.MeasDay) & "'"
        strSQL &= ", '" & SqlStr(prmData.MeasTime) & "'"
        strSQL &= ", '" & SqlStr(prmData.SensorLotno) & "'"
        strSQL &= ", '" & SqlStr(prmData.MeasTz) & "'"
        strSQL &= ", " & prmData.Glucose & ""
        strSQL &= ", '" & SqlStr(prmData.HostsendFlg) & "'"
        strSQL &= ", '" & SqlStr(prmData.HlFlg) & "'"
        strSQL &= ", '" & SqlStr(prmData.Mark) & "'"
        strSQL &= ", '" & SqlStr(prmData.CauseFlg) & "'"
        strSQL &= " ) "


        _db.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Sets all sixteen non-key columns from prmData, so a field left as Nothing overwrites the
    ''' stored value with an empty string. The key columns only locate the row.
    ''' </summary>
    Private Sub Update(ByVal prmData As DataUnregistRpt001)

        Dim strSQL As String = "UPDATE DATA_UNREGIST_RPT_001 SET"

        strSQL &= "  SERIAL_NO ='" & SqlStr(prmData.SerialNo) & "'"
        strSQL &= " ,MEAS_SEQ ='" & SqlStr(prmData.MeasSeq) & "'"
        strSQL &= " ,BYOTO_ID ='" & SqlStr(prmData.ByotoId) & "'"
        strSQL &= " ,ORDER_NO ='" & SqlStr(prmData.OrderNo) & "'"
        strSQL &= " ,ORDER_DATE ='" & SqlStr(prmData.OrderDate) & "'"
        strSQL &= " ,PATIENT_ID ='" & SqlStr(prmData.PatientId) & "'"
        strSQL &= " ,USER_ID ='" & SqlStr(prmData.UserId) & "'"
        strSQL &= " ,MEAS_DAY ='" & SqlStr(prmData.MeasDay) & "'"
        strSQL &= " ,MEAS_TIME ='" & SqlStr(prmData.MeasTime) & "'"
        strSQL &= " ,SENSOR_LOTNO ='" & SqlStr(prmData.SensorLotno) & "'"
        strSQL &= " ,MEAS_TZ ='" & SqlStr(prmData.MeasTz) & "'"
        strSQL &= " ,GLUCOSE =" & prmData.Glucose & ""
        strSQL &= " ,HOSTSEND_FLG ='" & SqlStr(prmData.HostsendFlg) & "'"
        strSQL &= " ,HL_FLG ='" & SqlStr(prmData.HlFlg) & "'"
        strSQL &= " ,MARK ='" & SqlStr(prmData.Mark) & "'"
        strSQL &= " ,CAUSE_FLG ='" & SqlStr(prmData.CauseFlg) & "'"
        strSQL &= " WHERE TERM_ID ='" & SqlStr(prmData.TermId) & "' "
        strSQL &= " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSQL &= " AND DATA_SEQ =" & prmData.DataSeq & " "

        _db.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Deletes the rows matching the three key values of prmData; the cached list is not updated.
    ''' </summary>
    Private Sub delete(ByVal prmData As DataUnregistRpt001)

        Dim strSQL As String = "DELETE FROM DATA_UNREGIST_RPT_001 "
        strSQL &= " WHERE TERM_ID ='" & SqlStr(prmData.TermId) & "' "
        strSQL &= " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSQL &= " AND DATA_SEQ =" & prmData.DataSeq & " "
        _db.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Reports the size of the cached list, not of the table; it fails if Loadbyp has not run.
    ''' </summary>
    Public Function ReCordCount() As Integer

        Return DataUnregistRpt001s.Count

    End Function

    ' 文字列リテラル用に単一引用符をエスケープ
    Private Function SqlStr(ByVal value As String) As String

        ' Doubling each single quote keeps the text inside its literal, so x'y becomes x''y.
        ' Nothing becomes an empty string, so a missing value is stored as '' instead of NULL.
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")

    End Function

    ' 数値として解釈できる値のみを埋め込む
    Private Function SqlNum(ByVal value As String) As String

        Dim num As Long
        ' Long.TryParse allows a leading sign and surrounding spaces, so " 42 " becomes 42. Empty
        ' text, Nothing, decimals or values beyond the Long range return NULL.
        If Long.TryParse(value, num) Then
            Return num.ToString()
        End If
        Return "NULL"

    End Function

End Class

End Namespace
