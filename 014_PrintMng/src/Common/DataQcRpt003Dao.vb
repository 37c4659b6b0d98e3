' Reads and deletes rows of the DATA_QC_RPT_003 table for one terminal and group, and gives the
' next free group number for this machine. The Loadbyp overloads build SQL text, run it through
' the inherited DB connection, and pass the resulting DataTable to SetDataTable, which rebuilds
' the public Records list. ReCordCount reads that list, so a Loadbyp must run first. Text values
' go through SqlText and numbers through SqlNumber before they enter the SQL.
Namespace Common
Public Class DataQcRpt003Dao : Inherits BaseDao
    Private Const TableName As String = "DATA_QC_RPT_003"
    ''' <summary>
    ''' Nothing until a Loadbyp call fills it; each load replaces the whole list rather than adding
    ''' to it.
    ''' </summary>
    Public Records As List(Of Record)

    ''' <summary>
    ''' Loads the single row for one terminal, group and data number; when the query returns no
    ''' rows, Records becomes an empty list.
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)
        Dim strSql As String = ""
        strSql = " SELECT * FROM DATA_QC_RPT_003 "
        strSql = strSql & " WHERE TERM_ID ='" & SqlText(prmTermId) & "' "
        strSql = strSql & " AND GROUP_SEQ =" & SqlNumber(prmGroupSeq) & " "
        strSql = strSql & " AND DATA_SEQ =" & SqlNumber(prmDataSeq) & " "
        strSql = strSql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))
    End Sub

    ''' <summary>
    ''' Loads every data row of one group, ordered by DATA_SEQ.
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = ""
        strSql = " SELECT * FROM DATA_QC_RPT_003 "
        strSql = strSql & " WHERE TERM_ID ='" & SqlText(prmTermId) & "' "
        strSql = strSql & " AND GROUP_SEQ =" & SqlNumber(prmGroupSeq) & " "
        strSql = strSql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))
    End Sub

    ''' <summary>
    ''' Returns the highest GROUP_SEQ stored under this machine's name plus one, so a new group can
    ''' be numbered: a stored maximum of 4 gives 5, and no rows for this machine give 1.
    ''' </summary>
    Public Function GetMaxGroupSeqby() As Long
        Dim dt As DataTable
        Dim strSql As String = ""
        Dim maxGroupSeq As Long = 0

        dt = New DataTable
        strSql = " SELECT MAX(GROUP_SEQ) FROM DATA_QC_RPT_003 "
        strSql = strSql & " WHERE TERM_ID ='" & Environment.MachineName & "' "
        strSql = strSql & " GROUP BY TERM_ID"
        dt = DB.GetDataTable(strSql)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            maxGroupSeq = CLng(Text.NullConvertZero(dt.Rows(0)(0)))
        End If
        maxGroupSeq += 1

        Return maxGroupSeq
    End Function

    Private Sub SetDataTable(ByVal DbData As DataTable)
        Dim record As Record

        Records = New List(Of Record)

        For i As Integer = 0 To DbData.Rows.Count - 1
            record = New Record

            record.TermId = CStr(Text.NullConvert(DbData.Rows(i).Item("TERM_ID")))
            record.GroupSeq = CInt(Text.NullConvertZero(DbData.Rows(i).Item("GROUP_SEQ")))
            record.DataSeq = CInt(Text.NullConvertZero(DbData.Rows(i).Item("DATA_SEQ")))
            record.SetByotoId = CStr(Text.NullConvert(DbData.Rows(i).Item("SET_BYOTO_ID")))
            record.StartDate = CStr(Text.NullConvert(DbData.Rows(i).Item("START_DATE")))
            record.EndDate = CStr(Text.NullConvert(DbData.Rows(i).Item("END_DATE")))
            record.SetMeter = CStr(Text.NullConvert(DbData.Rows(i).Item("SET_METER")))
            record.ByotoId = CInt(Text.NullConvertZero(DbData.Rows(i).Item("BYOTO_ID")))
            record.SerialNo = CStr(Text.NullConvert(DbData.Rows(i).Item("SERIAL_NO")))

            Records.Add(record)
        Next
    End Sub

    ''' <summary>
    ''' Throws NullReferenceException if no Loadbyp has run yet, since Records is still Nothing.
    ''' </summary>
    Public Function ReCordCount() As Integer
        Return Records.Count
    End Function

    Public Sub deletebyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = ""
        strSql = "DELETE FROM DATA_QC_RPT_003 "
        strSql = strSql & " WHERE TERM_ID ='" & SqlText(prmTermId) & "' "
        strSql = strSql & " AND GROUP_SEQ =" & SqlNumber(prmGroupSeq) & " "
        DB.ExecuteSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its SQL string literal, e.g. ab'c
    ''' becomes ab''c.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Only text that parses as a Long gets through, re-printed, e.g. " 12" gives 12; anything else
    ''' becomes NULL, and a comparison with NULL matches no row.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As String) As String
        Dim number As Long
        If Long.TryParse(value, number) Then
            Return number.ToString()
        End If
        Return "NULL"
    End Function

    Public Class Record
        Public TermId As String
        Public GroupSeq As Integer
        Public DataSeq As Integer
        Public SetByotoId As String
        Public StartDate As String
        Public EndDate As String
        Public SetMeter As String
        Public ByotoId As Integer
        Public SerialNo As String
    End Class
End Class
End Namespace
