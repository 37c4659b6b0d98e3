' Looks up ward names in INF_POCT_BYOTO, either through a patient's ward code or directly by ward
' id. Both lookups run a query and take BYOTO_NAME from the first row returned. Both fall back to
' the fixed text "Ward is not set" when the query gives no table or no rows. None of the shown
' methods fills DataInfByotos, so RecordCount reports 0 unless the list is assigned from outside.
Namespace Common
Public Class InfPoctByotoDao
    Inherits BaseDao

    Private Const TableName As String = "INF_POCT_BYOTO"

    Public Class DataInfByoto
        Public ByotoId As String
        Public ByotoName As String
        Public KeyWord1 As String
        Public KeyWord2 As String
        Public KeyWord3 As String
    End Class

    Public DataInfByotos As List(Of DataInfByoto)

    Public Sub New()

        '実際にテーブルへのアクセスが必要になるのは、コンストラクタではなく、明示的に使用するタイミングであるべきだろう。

    End Sub

    ''' <summary>
    ''' Joins the patient row to ward rows whose KEY_WORD1, KEY_WORD2 or KEY_WORD3 equals the
    ''' patient's BYOTO_CODE. For a patient with code 3W and a ward row with KEY_WORD2 = 3W, that
    ''' ward's name is returned.
    ''' </summary>
    Public Function GetByotoName(ByVal prmPatientId As String) As String
        ' SQL文を作成する
        Dim strSql As String = ""
        Dim dt As New DataTable()
        Dim strByotoName As String = String.Empty

        strSql = " SELECT BYOTO_NAME"
        strSql &= " FROM"
        strSql &= "   INF_POCT_BYOTO "
        strSql &= "   ,INF_PATIENT IP"
        strSql &= " WHERE"
        strSql &= "   IP.PATIENT_ID = '" & Replace(prmPatientId, "'", "''") & "'"
        strSql &= "   AND ( "
        strSql &= "     IP.BYOTO_CODE = KEY_WORD1 "
        strSql &= "     OR IP.BYOTO_CODE = KEY_WORD2 "
        strSql &= "     OR IP.BYOTO_CODE = KEY_WORD3"
        strSql &= "   ) "
        ' Excludes patients with an empty ward code, so they get the fallback text rather than
        ' matching keyword columns that are empty.
        strSql &= "   AND IP.BYOTO_CODE <> ''"

        dt = DB.GetDataTable(strSql)

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                ' If several ward rows match, only the first row returned is used, and the query
                ' has no ORDER BY.
                strByotoName = Text.NullConvert(dt.Rows(0).Item("BYOTO_NAME"))
            Else
                strByotoName = "Ward is not set"
            End If
        Else
            strByotoName = "Ward is not set"
        End If

        Return strByotoName

    End Function

    Public Function GetByotoNamebyByotoId(ByVal prmByotoId As String) As String
        ' SQL文を作成する
        Dim strSql As String = ""
        Dim dt As New DataTable()
        Dim strByotoName As String = String.Empty

        strSql = " SELECT BYOTO_NAME"
        strSql &= " FROM"
        strSql &= "   INF_POCT_BYOTO "
        strSql &= " WHERE"
        ' The ward id is compared as a quoted string, with any single quotes doubled.
        strSql &= " BYOTO_ID = '" & Replace(prmByotoId, "'", "''") & "'"

        dt = DB.GetDataTable(strSql)

        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                strByotoName = Text.NullConvert(dt.Rows(0).Item("BYOTO_NAME"))
            Else
                strByotoName = "Ward is not set"
            End If
        Else
            strByotoName = "Ward is not set"
        End If

        Return strByotoName

    End Function

    ''' <summary>
    ''' 取得データ数
    ''' </summary>
    Public Function RecordCount() As Integer
        ' Returns 0 instead of failing while the list has not been assigned.
        If DataInfByotos Is Nothing Then
            Return 0
        Else
            Return DataInfByotos.Count
        End If
    End Function

End Class
End Namespace
