' Mirrors the WORK_POCT_UNAME_SYNC table, pairs of USER_ID and USER_KANANAME, into an in-memory
' list. Load reads all rows ordered by USER_ID then USER_KANANAME, and LoadDataTable clears and
' refills the list that GetAll returns. isExist and DeleteData work on the database directly.
Namespace Common
Public Class DataWorkPoctUnameSyncDao
	Inherits BaseDao


	'--CONST
	'---CLASS VARIABLES.
	Private _List As New List(Of Record)


	'--Structures
    Public Class Record
        Public Property UserId As String
        Public Property UserKananame As String

    End Class


	'--Constructor
	Public Sub New(ByVal prmDB As DBCommon)
		DB = prmDB
		_TableName = "WORK_POCT_UNAME_SYNC"
	End Sub

	'--Functions
    Public Function GetAll() As List(Of DataWorkPoctUnameSyncDao.Record)
		Return _List
	End Function

	Public Function GetDataCount() As Integer
		Return _List.Count
	End Function

    'パラメータ設定テーブル丸ごと読み込み
    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        Dim wkRecord As Record

        ' Clearing first makes each Load a full replacement, while the same list instance stays
        ' shared with callers of GetAll.
        _List.Clear()

        '読み込み内容をすべてトランスファーする
        For ii As Integer = 0 To prmdt.Rows.Count - 1
            Dim Row As DataRow = prmdt.Rows(ii)

            wkRecord = New Record

            With wkRecord
                .UserId = Text.NullConvertNothing(Row("USER_ID"))
                .UserKananame = Text.NullConvertNothing(Row("USER_KANANAME"))
            End With
            _List.Add(wkRecord)
        Next
    End Sub



    Public Sub Load()

        'SQL作成
        Dim SQLSTR As String = String.Empty

        SQLSTR = "SELECT * "
        SQLSTR += " FROM " & _TableName
        SQLSTR += " ORDER BY USER_ID, USER_KANANAME"

        Dim dt As DataTable = Nothing
        dt = DB.GetDataTable(SQLSTR)

        LoadDataTable(dt)

    End Sub

    Public Function isExist(ByVal UserId As String) As Boolean
        Dim dt As DataTable

        Dim sql As String = "SELECT * FROM  " + _TableName
        ' Single quotes in the id are doubled before it is placed between quotes.
        sql += " WHERE USER_ID ='" + Replace(UserId, "'", "''") + "'"

        dt = DB.GetDataTable(sql)
        isExist = dt.Rows.Count > 0
    End Function

    Public Function DeleteData() As Integer
        Try
            Dim rtn As Integer = 0

            'SQL作成
            Dim SQLSTR As String = ""

            SQLSTR = "DELETE FROM " & _TableName

            DB.ExecuteSQL(SQLSTR)

            ' The affected-row count is read from DB.ExecuteSQLCount after ExecuteSQL. The method
            ' returns -1 only when an exception is thrown.
            rtn = DB.ExecuteSQLCount
            Return rtn

        Catch ex As Exception

            Return -1

        End Try

    End Function


End Class
End Namespace
