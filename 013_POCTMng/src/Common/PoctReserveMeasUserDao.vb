' Manages POCT_RESERVE_MEAS_USER rows, each tying a USER_ID to a BYOTO_ID with a registration
' date. Loadbyp fills Records with one BYOTO_ID's rows through SetDataTable. IsExists counts rows
' for a BYOTO_ID and USER_ID pair, Insert adds a pair, and deleteOldRegistDatebyByoto removes the
' oldest entries for a BYOTO_ID. Records is only the snapshot from the last load; the other
' methods work directly on the database.
Namespace Common
Public Class PoctReserveMeasUserDao
    Inherits BaseDao

    Private Const TableName As String = "POCT_RESERVE_MEAS_USER"

    Public Class Record
        Public ByotoId As String
        Public UserId As String
        Public RegistDate As String
    End Class
    Public Records As List(Of Record)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal dba As DBCommon)
        My.Application.DB = dba
    End Sub
    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Loadbyp(ByVal prmByotoId As String)
        Dim sql As String = ""
        sql = " SELECT * FROM POCT_RESERVE_MEAS_USER "
        sql = sql & " WHERE BYOTO_ID ='" & Replace(prmByotoId, "'", "''") & "' "

        My.Application.DB.GetDataTable(sql)
        SetDataTable(My.Application.DB.GetDataTable(sql))
    End Sub
    ''' <summary>
    ''' DBから取得したデータをセット
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        ' Rebuilt on each load, so Records holds only the last BYOTO_ID queried; an empty result
        ' gives an empty list, not Nothing.
        Records = New List(Of Record)

        For i = 0 To DbData.Rows.Count - 1
            Dim rec As New Record
            rec.ByotoId = NullConvert(DbData.Rows(i)("BYOTO_ID"))
            rec.UserId = NullConvert(DbData.Rows(i)("USER_ID"))
            rec.RegistDate = NullConvert(DbData.Rows(i)("REGIST_DATE"))
            Records.Add(rec)
        Next i
    End Sub
    ''' <summary>
    ''' レコード件数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RecordCount() As Integer
        If Records Is Nothing Then
            Return 0
        Else
            Return Records.Count
        End If
    End Function
    Public Function IsExists(ByVal prmByotoId As String, ByVal prmUserId As String) As Boolean
        Dim sql As String = ""
        Dim dt As New DataTable

        sql = " SELECT COUNT(*) FROM POCT_RESERVE_MEAS_USER "
        sql = sql & " WHERE BYOTO_ID ='" & Replace(prmByotoId, "'", "''") & "' "
        ' The user ID goes through ConvertStr, while BYOTO_ID uses the quote-doubling Replace seen
        ' throughout these files.
        sql = sql & " AND USER_ID ='" & ConvertStr(prmUserId) & "' "

        dt = My.Application.DB.GetDataTable(sql)
        If dt IsNot Nothing Then
            ' COUNT(*) yields one row; any count above 0, such as 1 for an existing pair, means
            ' the pair is registered.
            If NullConvertZero(dt.Rows(0).Item(0)) > 0 Then
                Return True
            Else
                Return False
            End If
        End If
        Return False

    End Function
    Public Sub Insert(ByVal prmData As Record)
        Dim sql As String

        sql = "INSERT INTO POCT_RESERVE_MEAS_USER ("
        sql = sql & "  BYOTO_ID  "
        sql = sql & " ,USER_ID  "
        sql = sql & " ,REGIST_DATE  "
        sql = sql & " ) "
        sql = sql & " VALUES ("
        sql = sql & " '" & Replace(prmData.ByotoId, "'", "''") & "'"
        ' Insert adds the row unconditionally; IsExists is the separate check for an existing
        ' pair.
        sql = sql & ", '" & ConvertStr(prmData.UserId) & "'"
        sql = sql & ", '" & Replace(prmData.RegistDate, "'", "''") & "'"
        sql = sql & " ) "

        My.Application.DB.ExecuteSQL(sql)
    End Sub
    ''' <summary>
    ''' 指定病棟ID内の古い登録日時のデータを削除
    ''' </summary>
    ''' <param name="prmData"></param>
    ''' <remarks></remarks>
    Public Sub deleteOldRegistDatebyByoto(ByVal prmData As Record)

        Dim sql As String

        sql = "DELETE FROM POCT_RESERVE_MEAS_USER "
        sql = sql & " WHERE BYOTO_ID ='" & Replace(prmData.ByotoId, "'", "''") & "' "
        ' The subquery finds the smallest REGIST_DATE within the same BYOTO_ID, and every row of
        ' that BYOTO_ID with that date is deleted. With dates A < B < C, only the A rows go, and
        ' if two rows share A, both are removed. Only prmData.ByotoId is used.
        sql = sql & " AND REGIST_DATE = ("
        sql = sql & " SELECT"
        sql = sql & " MIN(REGIST_DATE)"
        sql = sql & " FROM POCT_RESERVE_MEAS_USER "
        sql = sql & " WHERE "
        sql = sql & " BYOTO_ID = '" & Replace(prmData.ByotoId, "'", "''") & "' "
        sql = sql & " GROUP BY BYOTO_ID)"

        My.Application.DB.ExecuteSQL(sql)
    End Sub
End Class
End Namespace
