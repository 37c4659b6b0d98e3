' Reads, numbers and deletes rows of the DATA_METER_RPT_001 table through the DB object inherited
' from BaseDao. Each Loadbyp overload builds a SELECT keyed by term id and group sequence, runs it
' and hands the resulting table to SetDataTable. SetDataTable rebuilds DataMeterRpt001s, which in
' turn fixes what ReCordCount reports. GetMaxGroupSeqby gives the next group number for this
' machine's term id, and deletebyp clears a whole group.
Namespace Common
''' <summary>
''' DATA_METER_RPT_001アクセスクラス
''' </summary>
Public Class DataMeterRpt001Dao : Inherits BaseDao
    Private Const TableName As String = "DATA_METER_RPT_001"

    ''' <summary>
    ''' One table row. The numeric keys GroupSeq and DataSeq are held as text and turned back into
    ''' numbers with Val when they are used in SQL.
    ''' </summary>
    Public Class DataMeterRpt001
        Public TermId As String
        Public GroupSeq As String
        Public DataSeq As String
        Public SetByotoId As String
        Public SetTerm As String
        Public ByotoId As String
        Public SerialNo As String
    End Class

    ''' <summary>
    ''' Stays Nothing until the first Loadbyp, and each load replaces it with a new list.
    ''' </summary>
    Public DataMeterRpt001s As List(Of DataMeterRpt001)


    Public Sub New()

    End Sub
    ''' <summary>
    ''' SELECT文実行し、DataMeterRpt001Daoメンバにデータを保持する
    ''' </summary>
    Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String, prmDataSeq As String)
        Dim sql As String = ""
        sql = " SELECT * FROM DATA_METER_RPT_001 "
        ' Single quotes in the term id are doubled so the value stays inside its SQL literal. The
        ' group and data sequences go through Val, so "12a" becomes 12 and an empty string becomes
        ' 0.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "
        sql = sql & " AND DATA_SEQ =" & Val(prmDataSeq) & " "

        sql = sql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(sql)
        SetDataTable(DB.GetDataTable(sql))

    End Sub

    Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String)
        Dim sql As String = ""
        sql = " SELECT * FROM DATA_METER_RPT_001 "
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "

        sql = sql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(sql)
        SetDataTable(DB.GetDataTable(sql))

    End Sub

    Public Function GetMaxGroupSeqby() As Long
        Dim seq As Long = 0
        Dim sql As String = ""
        Dim dt As New DataTable

        ' Because of GROUP BY TERM_ID, a machine with no rows gets no result row, so seq stays 0
        ' and the method returns 1. A current maximum of 5 returns 6.
        sql = " SELECT MAX(GROUP_SEQ) FROM DATA_METER_RPT_001 "
        sql = sql & " WHERE TERM_ID ='" & Environment.MachineName & "' "
        sql = sql & " GROUP BY TERM_ID"

        dt = DB.GetDataTable(sql)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                seq = Text.NullConvertZero(dt.Rows(0)(0))
            End If

        End If

        seq += 1

        Return seq
    End Function

    ''' <summary>
    ''' データセットされたテーブルをメンバ変数(DataMeterRpt001s)へ保持する
    ''' </summary>
    Private Sub SetDataTable(DbData As DataTable)
        ' A new list is built on every call, so rows from an earlier load are dropped. A result
        ' with zero rows leaves an empty list, and ReCordCount then returns 0.
        DataMeterRpt001s = New List(Of DataMeterRpt001)
        Dim intI As Integer
        For intI = 0 To DbData.Rows.Count - 1
            Dim data As New DataMeterRpt001
            data.TermId = Text.NullConvert(DbData.Rows(intI).Item("TERM_ID"))
            data.GroupSeq = Text.NullConvertZero(DbData.Rows(intI).Item("GROUP_SEQ"))
            data.DataSeq = Text.NullConvertZero(DbData.Rows(intI).Item("DATA_SEQ"))
            data.SetByotoId = Text.NullConvert(DbData.Rows(intI).Item("SET_BYOTO_ID"))
            data.SetTerm = Text.NullConvert(DbData.Rows(intI).Item("SET_TERM"))
            data.ByotoId = Text.NullConvert(DbData.Rows(intI).Item("BYOTO_ID"))
            data.SerialNo = Text.NullConvert(DbData.Rows(intI).Item("SERIAL_NO"))

            DataMeterRpt001s.Add(data)
        Next
    End Sub

    ''' <summary>
    ''' DataMeterRpt001関連レコードを削除する
    ''' </summary>
    Private Sub delete(prmData As DataMeterRpt001)

        Dim sql As String
        sql = "DELETE FROM DATA_METER_RPT_001 "

        ' Matches one record by all three keys, while deletebyp removes every data sequence in the
        ' group.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmData.GroupSeq) & " "
        sql = sql & " AND DATA_SEQ =" & Val(prmData.DataSeq) & " "

        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' DataMeterRpt001関連レコードを削除する
    ''' </summary>
    Public Sub deletebyp(prmTermId As String, prmGroupSeq As String)

        Dim sql As String
        sql = "DELETE FROM DATA_METER_RPT_001 "

        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "

        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' 読込んだレコードの件数を取得する
    ''' </summary>
    ''' <returns>読込んだレコードの件数</returns>
    Public Function ReCordCount() As Integer
        ' Needs a prior Loadbyp. The list is Nothing before then, so Count would raise a
        ' NullReferenceException.
        Return DataMeterRpt001s.Count
    End Function
End Class
End Namespace
