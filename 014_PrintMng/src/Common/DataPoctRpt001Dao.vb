' Reads and deletes rows of the DATA_POCT_RPT_001 table for one TERM_ID and GROUP_SEQ pair.
' Loadbyp and LoadR002byp build the same filtered query with different sort orders. Both hand the
' result to SetDataTable, which rebuilds DataPoctRpt001s from scratch, so each load replaces what
' the previous one held. ReCordCount reports the size of that list and needs a load to have run
' first. deletebyp removes the whole group in one statement, while delete narrows the match to one
' DATA_SEQ.
Namespace Common
Public Class DataPoctRpt001Dao
    Inherits BaseDao

    ' 検査データ

    ' テーブル定数
    Private Const TableName As String = "DATA_POCT_RPT_001"

    ''' <summary>
    ''' One table row held as strings, including the numeric sequence columns. SetDataTable fills it
    ''' field by field.
    ''' </summary>
    Public Class DataPoctRpt001
        Public TermId As String
        Public GroupSeq As String
        Public DataSeq As String
        Public SerialNo As String
        Public MeasSeq As String
        Public PatientId As String
        Public MeasDay As String
        Public MeasTime As String
        Public SaveTz As String
        Public Glucose As String
        Public HostsendFlg As String
        Public HlFlg As String
        Public Mark As String
        Public CauseFlg As String
        Public MeasUserid As String
        Public SensorLotno As String
        Public SendTargetFlg As String


    End Class

    ''' <summary>
    ''' Nothing until the first Loadbyp or LoadR002byp call; each load assigns a fresh list.
    ''' </summary>
    Public DataPoctRpt001s As List(Of DataPoctRpt001)

    Public Sub New()

        '実際にテーブルへのアクセスが必要になるのは、コンストラクタではなく、明示的に使用するタイミングであるべきだろう。

    End Sub

    ''' <summary>
    ''' 該当テーブルを検索する
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        ' SQL文を作成する
        Dim strSql As String

        strSql = ""
        strSql = " SELECT * FROM DATA_POCT_RPT_001 "
        ' Single quotes are doubled so the term id stays inside its SQL literal, e.g. A'B becomes
        ' 'A''B'.
        strSql = strSql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        ' Val reads the leading number, so "5" gives 5, "7x" gives 7, and an empty string gives 0,
        ' which then matches GROUP_SEQ = 0.
        strSql = strSql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "
        ' Sorted by meter serial first, so each meter's readings come out together in time order.
        strSql &= " ORDER BY SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ"
        ' SQL文実行
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))

    End Sub
    Public Sub LoadR002byp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        ' SQL文を作成する
        Dim strSql As String

        strSql = ""
        strSql = " SELECT * FROM DATA_POCT_RPT_001 "
        strSql = strSql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql = strSql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "
        ' Same filter as Loadbyp, but sorted by patient so each patient's readings come out
        ' together in time order.
        strSql &= " ORDER BY PATIENT_ID, MEAS_DAY, MEAS_TIME, MEAS_SEQ"
        ' SQL文実行
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))

    End Sub

    Public Sub deletebyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        ' SQL文を作成する
        Dim strSql As String

        ' Removes every row of the group in one statement, whatever its DATA_SEQ.
        strSql = "DELETE FROM DATA_POCT_RPT_001 "
        strSql = strSql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql = strSql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "

        ' SQL文実行
        DB.ExecuteSQL(strSql, False)

    End Sub

    ''' <summary>
    ''' Rebuilds DataPoctRpt001s in the row order of the query, which keeps the sort chosen by the
    ''' calling load method.
    ''' </summary>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' 移送されてきた件数分ループ
        DataPoctRpt001s = New List(Of DataPoctRpt001)
        For index As Integer = 0 To DbData.Rows.Count - 1
            Dim datadata As New DataPoctRpt001
            datadata.TermId = Text.NullConvert(DbData.Rows(index).Item("TERM_ID"))
            ' GROUP_SEQ and DATA_SEQ go through NullConvertZero, while the other columns use
            ' NullConvert.
            datadata.GroupSeq = Text.NullConvertZero(DbData.Rows(index).Item("GROUP_SEQ"))
            datadata.DataSeq = Text.NullConvertZero(DbData.Rows(index).Item("DATA_SEQ"))
            datadata.SerialNo = Text.NullConvert(DbData.Rows(index).Item("SERIAL_NO"))
            datadata.MeasSeq = Text.NullConvert(DbData.Rows(index).Item("MEAS_SEQ"))
            datadata.PatientId = Text.NullConvert(DbData.Rows(index).Item("PATIENT_ID"))
            datadata.MeasDay = Text.NullConvert(DbData.Rows(index).Item("MEAS_DAY"))
            datadata.MeasTime = Text.NullConvert(DbData.Rows(index).Item("MEAS_TIME"))
            datadata.SaveTz = Text.NullConvert(DbData.Rows(index).Item("SAVE_TZ"))
            datadata.Glucose = Text.NullConvert(DbData.Rows(index).Item("GLUCOSE"))
            datadata.HostsendFlg = Text.NullConvert(DbData.Rows(index).Item("HOSTSEND_FLG"))
            datadata.HlFlg = Text.NullConvert(DbData.Rows(index).Item("HL_FLG"))
            datadata.Mark = Text.NullConvert(DbData.Rows(index).Item("MARK"))
            datadata.CauseFlg = Text.NullConvert(DbData.Rows(index).Item("CAUSE_FLG"))
            datadata.MeasUserid = Text.NullConvert(DbData.Rows(index).Item("MEAS_USERID"))
            datadata.SensorLotno = Text.NullConvert(DbData.Rows(index).Item("SENSOR_LOTNO"))
            datadata.SendTargetFlg = Text.NullConvert(DbData.Rows(index).Item("SEND_TARGET_FLG"))
            DataPoctRpt001s.Add(datadata)
        Next

    End Sub

    ''' <summary>
    ''' Deletes a single row, identified by term, group and DATA_SEQ, using the values held in a
    ''' loaded record.
    ''' </summary>
    Private Sub delete(ByVal prmData As DataPoctRpt001)
        ' SQL文を作成する
        Dim strSql As String

        strSql = "DELETE FROM DATA_POCT_RPT_001 "
        strSql = strSql & " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        strSql = strSql & " AND GROUP_SEQ =" & Val(prmData.GroupSeq) & " "
        strSql = strSql & " AND DATA_SEQ =" & Val(prmData.DataSeq) & " "

        ' SQL文実行
        DB.ExecuteSQL(strSql, False)

    End Sub

    ''' <summary>
    ''' 取得済み件数を取得する
    ''' </summary>
    Public Function ReCordCount() As Integer
        ' Throws if no load has run yet, because the list is still Nothing then. After a load that
        ' matched no rows it returns 0.
        Return DataPoctRpt001s.Count
    End Function

End Class
End Namespace
