' Reads the INF_POCT_TERM_LOCATION rows for one TERM_ID into Records, each row pairing that
' terminal with a BYOTO_ID. Loadbyp runs the query on the shared My.Application.DB, and
' SetDataTable replaces Records with the result, so Records holds only the last terminal loaded.
' RecordCount returns 0 while nothing has been loaded.
Namespace Common
Public Class InfPoctTermLocationDao
    Inherits BaseDao

    Private Const TableName As String = "INF_POCT_TERM_LOCATION"

    Public Class Record
        Public TermId As String
        Public ByotoId As String
    End Class
    Public Records As List(Of Record)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal dba As DBCommon)
        ' Replaces the application-wide connection used by every DAO here, not only by this one.
        My.Application.DB = dba
    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Loadbyp(ByVal prmTermId As String)
        Dim sql As String = ""
        sql = " SELECT * FROM INF_POCT_TERM_LOCATION "
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "

        My.Application.DB.GetDataTable(sql)
        SetDataTable(My.Application.DB.GetDataTable(sql))
    End Sub
    ''' <summary>
    ''' DBから取得したデータをセット
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        Records = New List(Of Record)

        For i = 0 To DbData.Rows.Count - 1
            Dim rec As New Record
            rec.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            rec.ByotoId = NullConvert(DbData.Rows(i)("BYOTO_ID"))
            Records.Add(rec)
        Next i
    End Sub
    Public Function RecordCount() As Integer
        If Records Is Nothing Then
            Return 0
        Else
            Return Records.Count
        End If
    End Function

End Class
End Namespace
