' Mirrors the whole WORK_POCT_PNAME_SYNC table into an in-memory list of Record objects. Load
' selects every row ordered by BYOTO_ID then SYNC_ID and passes the table to LoadDataTable.
' LoadDataTable clears the list and copies each row into it, and GetAll and GetDataCount read that
' list. isExist and DeleteData query the database directly and leave the list unchanged. The
' inherited DB and _TableName members are set by the constructor.
Namespace Common
Public Class DataWorkPoctPnameSyncDao
	Inherits BaseDao


	'--CONST
	'---CLASS VARIABLES.
	Private _List As New List(Of Record)


	'--Structures
    Public Class Record
        ''' <summary>
        ''' One row of the table, with every column held as a String, including the eight time-block
        ''' columns and the two target limits.
        ''' </summary>
        Public Property ByotoId As String
        Public Property SyncId As String
        Public Property PatientKana As String
        Public Property PnameDisplay As String
        Public Property IdType As String
        Public Property MeasTimeblock1 As String
        Public Property MeasTimeblock2 As String
        Public Property MeasTimeblock3 As String
        Public Property MeasTimeblock4 As String
        Public Property MeasTimeblock5 As String
        Public Property MeasTimeblock6 As String
        Public Property MeasTimeblock7 As String
        Public Property MeasTimeblock8 As String
        Public Property TargetLowerLimit As String
        Public Property TargetUpperLimit As String

    End Class


	'--Constructor
	Public Sub New(ByVal prmDB As DBCommon)
		DB = prmDB
		_TableName = "WORK_POCT_PNAME_SYNC"
	End Sub

	'--Functions
    Public Function GetAll() As List(Of DataWorkPoctPnameSyncDao.Record)
		Return _List
	End Function

	Public Function GetDataCount() As Integer
		Return _List.Count
	End Function

    'パラメータ設定テーブル丸ごと読み込み
    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        Dim wkRecord As Record

        ' Clearing first means a reload replaces the rows instead of appending to them, and an
        ' empty table leaves the list empty.
        _List.Clear()

        '読み込み内容をすべてトランスファーする
        For ii As Integer = 0 To prmdt.Rows.Count - 1
            Dim Row As DataRow = prmdt.Rows(ii)

            wkRecord = New Record

            With wkRecord
                .ByotoId = Text.NullConvertNothing(Row("BYOTO_ID"))
                .SyncId = Text.NullConvertNothing(Row("SYNC_ID"))
                .PatientKana = Text.NullConvertNothing(Row("PATIENT_KANA"))
                .PnameDisplay = Text.NullConvertNothing(Row("PNAME_DISPLAY"))
                .IdType = Text.NullConvertNothing(Row("ID_TYPE"))
                .MeasTimeblock1 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK1"))
                .MeasTimeblock2 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK2"))
                .MeasTimeblock3 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK3"))
                .MeasTimeblock4 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK4"))
                .MeasTimeblock5 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK5"))
                .MeasTimeblock6 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK6"))
                .MeasTimeblock7 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK7"))
                .MeasTimeblock8 = Text.NullConvertNothing(Row("MEAS_TIMEBLOCK8"))
                .TargetLowerLimit = Text.NullConvertNothing(Row("TARGET_LOWER_LIMIT"))
                .TargetUpperLimit = Text.NullConvertNothing(Row("TARGET_UPPER_LIMIT"))
            End With
            _List.Add(wkRecord)
        Next
    End Sub



    Public Sub Load()

        'SQL作成
        Dim SQLSTR As String = String.Empty

        SQLSTR = "SELECT * "
        SQLSTR += " FROM " & _TableName
        SQLSTR += " ORDER BY BYOTO_ID,SYNC_ID "

        Dim dt As DataTable = Nothing
        dt = DB.GetDataTable(SQLSTR)

        LoadDataTable(dt)

    End Sub

    ''' <summary>
    ''' Any row with the given BYOTO_ID counts as a match. Quotes are doubled, so a'b is matched as
    ''' 'a''b'.
    ''' </summary>
    Public Function isExist(ByVal ByotoId As String) As Boolean
        Dim dt As DataTable

        Dim sql As String = "SELECT * FROM  " + _TableName
        sql += " WHERE BYOTO_ID ='" + Replace(ByotoId, "'", "''") + "'"

        dt = DB.GetDataTable(sql)
        isExist = dt.Rows.Count > 0
    End Function

    Public Function DeleteData() As Integer
        Try
            Dim rtn As Integer = 0

            'SQL作成
            Dim SQLSTR As String = ""

            SQLSTR = "DELETE FROM " & _TableName

            ' The ExecuteSQL return value is ignored and the count is read afterwards from
            ' DB.ExecuteSQLCount. A result of -1 means an exception was thrown.
            DB.ExecuteSQL(SQLSTR)

            rtn = DB.ExecuteSQLCount
            Return rtn

        Catch ex As Exception

            Return -1

        End Try

    End Function


End Class
End Namespace
