' Reads, numbers and deletes rows of DATA_METER_RPT_002 through the DB object inherited from
' BaseDao. Each row pairs a meter serial number with an error id, error text and error date. Both
' Loadbyp overloads select by term id and group sequence, and one of them also narrows to a single
' data sequence; results are sorted by the key columns. Both pass the result to SetDataTable,
' which rebuilds DataMeterRpt002s, and ReCordCount reads that list. GetMaxGroupSeqby proposes the
' next group number for the local machine, and deletebyp removes a group.
Namespace Common
''' <summary>
''' DATA_METER_RPT_002アクセスクラス
''' </summary>
Public Class DataMeterRpt002Dao : Inherits BaseDao
    Private Const TableName As String = "DATA_METER_RPT_002"

    ''' <summary>
    ''' One row, with every column held as a string, including the sequence keys and ErrorDate.
    ''' </summary>
    Public Class DataMeterRpt002
        Public TermId As String
        Public GroupSeq As String
        Public DataSeq As String
        Public SetByotoId As String
        Public SerialNo As String
        Public ErrorId As String
        Public ErrorInfo As String
        Public ErrorDate As String

    End Class
    ''' <summary>
    ''' Nothing until a Loadbyp runs; each load swaps in a fresh list.
    ''' </summary>
    Public DataMeterRpt002s As List(Of DataMeterRpt002)


    Public Sub New()

    End Sub
    ''' <summary>
    ''' SELECT文実行し、DataMeterRpt002Daoメンバにデータを保持する
    ''' </summary>
    Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String, prmDataSeq As String)
        Dim sql As String = ""
        sql = " SELECT * FROM DATA_METER_RPT_002 "
        ' Doubling single quotes keeps the term id inside its quoted literal. Val reads the
        ' leading number of the group and data sequences and gives 0 for text that does not start
        ' with one.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "
        sql = sql & " AND DATA_SEQ =" & Val(prmDataSeq) & " "

        sql = sql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(sql)
        SetDataTable(DB.GetDataTable(sql))

    End Sub

    ''' <summary>
    ''' Same query without the data sequence filter, so it returns every row of the group ordered by
    ''' DATA_SEQ.
    ''' </summary>
    Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String)
        Dim sql As String = ""
        sql = " SELECT * FROM DATA_METER_RPT_002 "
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

        ' Only rows whose TERM_ID is this computer's name are counted. When there are none, the
        ' grouped query returns no row and the result is 1; otherwise the result is the maximum
        ' plus 1.
        sql = " SELECT MAX(GROUP_SEQ) FROM DATA_METER_RPT_002 "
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
    ''' データセットされたテーブルをメンバ変数(DataMeterRpt002s)へ保持する
    ''' </summary>
    Private Sub SetDataTable(DbData As DataTable)
        DataMeterRpt002s = New List(Of DataMeterRpt002)
        Dim intI As Integer
        For intI = 0 To DbData.Rows.Count - 1
            Dim data As New DataMeterRpt002
            data.TermId = Text.NullConvert(DbData.Rows(intI).Item("TERM_ID"))
            data.GroupSeq = Text.NullConvertZero(DbData.Rows(intI).Item("GROUP_SEQ"))
            ' The sequence columns go through NullConvertZero while the text and date columns go
            ' through NullConvert.
            data.DataSeq = Text.NullConvertZero(DbData.Rows(intI).Item("DATA_SEQ"))
            data.SetByotoId = Text.NullConvert(DbData.Rows(intI).Item("SET_BYOTO_ID"))
            data.SerialNo = Text.NullConvert(DbData.Rows(intI).Item("SERIAL_NO"))
            data.ErrorId = Text.NullConvert(DbData.Rows(intI).Item("ERROR_ID"))
            data.ErrorInfo = Text.NullConvert(DbData.Rows(intI).Item("ERROR_INFO"))
            data.ErrorDate = Text.NullConvert(DbData.Rows(intI).Item("ERROR_DATE"))

            DataMeterRpt002s.Add(data)
        Next
    End Sub

    ''' <summary>
    ''' DataMeterRpt002関連レコードを削除する
    ''' </summary>
    Private Sub delete(prmData As DataMeterRpt002)

        Dim sql As String
        sql = "DELETE FROM DATA_METER_RPT_002 "

        ' Uses all three keys, so it removes at most the rows of one data sequence.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmData.GroupSeq) & " "
        sql = sql & " AND DATA_SEQ =" & Val(prmData.DataSeq) & " "

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' DataMeterRpt002関連レコードを削除する
    ''' </summary>
    Public Sub deletebyp(prmTermId As String, prmGroupSeq As String)

        Dim sql As String
        sql = "DELETE FROM DATA_METER_RPT_002 "

        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "

        DB.ExecuteSQL(sql, False)

    End Sub

    ''' <summary>
    ''' 読込んだレコードの件数を取得する
    ''' </summary>
    ''' <returns>読込んだレコードの件数</returns>
    Public Function ReCordCount() As Integer
        ' Valid only after a Loadbyp, because the list is Nothing before the first load.
        Return DataMeterRpt002s.Count
    End Function
End Class
End Namespace
