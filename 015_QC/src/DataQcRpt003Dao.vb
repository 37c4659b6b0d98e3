' Reads and writes rows of DATA_QC_RPT_003 over one DBCommon connection opened in the constructor,
' each row keyed by terminal ID, group sequence and data sequence. Loadbyp fills Lists with the
' rows for one key, and Regist checks Lists to pick Update or Insert, so the same instance must
' load that key first. GetMaxGroupSeqby returns the next group sequence for this machine, and
' Disconnect ends the connection.
Option Explicit On

Imports LogLib.LogWriter
Imports QC.Common.Text

Public Class DataQcRpt003Dao

	Private Const CLASS_NAME As String = "DataQcRpt003Dao"
	Private Const TableName As String = "DATA_QC_RPT_003"

	''' <summary>
	''' Remains Nothing until a load reaches SetDataTable, so calling Regist or ReCordCount earlier
	''' raises NullReferenceException.
	''' </summary>
	Public Lists As List(Of Record)

	Private _db As Common.DBCommon = Nothing

	'コンストラクタ
	Public Sub New()
		' A connection error is only logged, so the instance is still returned and its later
		' queries may fail.
		Try
			_db = Nothing
			_db = New Common.DBCommon
			_db.Connect()
		Catch ex As Exception
			WriteActionLog(OccuerdPointID.DBOpen, CLASS_NAME, EventLogEntryType.Error, ex.Message)
			OutputLog(CLASS_NAME, "New", OutputLogCategory.Exception, ex.Message)
		End Try
	End Sub

	'デストラクタ
	Public Sub Disconnect()
		_db.Disconnect()
	End Sub

    '--------------------------------------------------------------------------
    '   機能：ロード
    '   引数：prmTermId 端末ID、prmGroupSeq グループ連番、prmDataSeq データ連番
    '   戻値：なし
    '   備考：指定キーのレコードを取得する
    '--------------------------------------------------------------------------
	Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String, prmDataSeq As String)

		Try

            Dim sql As String = ""
			sql = " SELECT * FROM " & TableName & " "
			sql = sql & " WHERE TERM_ID ='" & EscapeSql(prmTermId) & "' "
			' CLng turns the text into an unquoted number, e.g. "12" gives 12, and non-numeric
			' text throws and is caught below.
			sql = sql & " AND GROUP_SEQ =" & CLng(prmGroupSeq) & " "
			sql = sql & " AND DATA_SEQ =" & CLng(prmDataSeq) & " "
			sql = sql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"

			_db.GetDataTable(sql)
			' Lists changes only here, so an exception before this step keeps the previous key's
			' rows, or Nothing, for Regist to use.
			SetDataTable(_db.GetDataTable(sql))
		Catch ex As Exception
			WriteActionLog(OccuerdPointID.DBOpen, CLASS_NAME, EventLogEntryType.Error, ex.Message)
			OutputLog(CLASS_NAME, "Loadbyp", OutputLogCategory.Exception, ex.Message)
		End Try

	End Sub

	Public Function GetMaxGroupSeqby() As Long

		Dim Lret As Long = 0
		Dim sql As String = ""

		Dim dt As New DataTable()
		Try

			sql = " SELECT MAX(GROUP_SEQ) FROM DATA_QC_RPT_003 "
			' Only rows for this machine's name count, and GROUP BY TERM_ID makes a machine with
			' no rows give an empty table rather than one NULL row.
			sql = sql & " WHERE TERM_ID ='" & System.Environment.MachineName & "' "
			sql = sql & " GROUP BY TERM_ID"

			dt = _db.GetDataTable(sql)

			If dt IsNot Nothing Then
				If dt.Rows.Count > 0 Then
					Lret = CLng(NullConvertZero(dt.Rows(0).Item(0)))
				End If
			End If

            ' E.g. a stored maximum of 9 returns 10 and no rows returns 1, while an error skips
            ' this step and returns 0.
            Lret = Lret + 1

        Catch ex As Exception
			WriteActionLog(CType(4, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
			OutputLog(CLASS_NAME, "GetMaxGroupSeqby", OutputLogCategory.Exception, ex.Message)
		End Try

		Return Lret
    End Function

    ''' <summary>
    ''' Updates on a match of all three key fields, otherwise inserts. The check looks only at
    ''' Lists, not the table, so Loadbyp for the same key must run first. Errors from Insert or
    ''' Update are logged here and then rethrown.
    ''' </summary>
    Public Sub Regist(prmData As Record)
        Try

            '追加の前に同一キーがないかチェックする
            Dim blnSameKey As Boolean = False
            Dim i As Integer = 0
            For i = 0 To Me.Lists.Count - 1
				' E.g. after Loadbyp("T1","2","5"), a record T1/2/5 is updated, but T1/2/6 is
				' inserted even when the table already has it.
				If Me.Lists(i).TermId = prmData.TermId _
				    And Me.Lists(i).GroupSeq = prmData.GroupSeq _
				    And Me.Lists(i).DataSeq = prmData.DataSeq Then
                    blnSameKey = True
                    Exit For
                End If
            Next

            If blnSameKey = True Then
                Update(prmData)
            Else
                Insert(prmData)
            End If
        Catch ex As Exception
			WriteActionLog(CType(4, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
			OutputLog(CLASS_NAME, "Regist", OutputLogCategory.Exception, ex.Message)
			Throw
		End Try
    End Sub

	''' <summary>
	''' Lists is replaced before the rows are read, so a failure midway, or a Nothing table, leaves
	''' only the rows copied so far.
	''' </summary>
	Private Sub SetDataTable(DbData As DataTable)

		Try
            Lists = New List(Of Record)
            Dim D As Record

            Dim i As Integer = 0
            For i = 0 To DbData.Rows.Count - 1
                D = New Record()
				D.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
				D.GroupSeq = NullConvertZero(DbData.Rows(i)("GROUP_SEQ"))
				D.DataSeq = NullConvertZero(DbData.Rows(i)("DATA_SEQ"))
				D.SetByotoId = NullConvert(DbData.Rows(i)("SET_BYOTO_ID"))
				D.StartDate = NullConvert(DbData.Rows(i)("START_DATE"))
				D.EndDate = NullConvert(DbData.Rows(i)("END_DATE"))
				D.SetMeter = NullConvert(DbData.Rows(i)("SET_METER"))
				D.ByotoId = NullConvertZero(DbData.Rows(i)("BYOTO_ID"))
				D.SerialNo = NullConvert(DbData.Rows(i)("SERIAL_NO"))

                Lists.Add(D)
            Next
		Catch ex As Exception
			WriteActionLog(CType(4, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
			OutputLog(CLASS_NAME, "SetDataTable", OutputLogCategory.Exception, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' This is public and has no Try, so it passes database errors to the caller, as Regist does.
	''' Numbers go in unquoted, and text goes in quoted and escaped.
	''' </summary>
	Public Sub Insert(prmData As Record)
        Dim sql As String
        sql = "INSERT INTO DATA_QC_RPT_003 ("

		sql = sql & "  TERM_ID  "
		sql = sql & " ,GROUP_SEQ  "
		sql = sql & " ,DATA_SEQ "
		sql = sql & " ,SET_BYOTO_ID"
		sql = sql & " ,START_DATE"
		sql = sql & " ,END_DATE"
		sql = sql & " ,SET_METER"
		sql = sql & " ,BYOTO_ID"
		sql = sql & " ,SERIAL_NO"
		sql = sql & " ) "
        sql = sql & " VALUES ("

		sql = sql & " '" & EscapeSql(prmData.TermId) & "'"
		sql = sql & ", " & prmData.GroupSeq & ""
		sql = sql & ", " & prmData.DataSeq & ""
		sql = sql & ", '" & EscapeSql(prmData.SetByotoId) & "'"
		sql = sql & ", '" & EscapeSql(prmData.StartDate) & "'"
		sql = sql & ", '" & EscapeSql(prmData.EndDate) & "'"
		sql = sql & ", '" & EscapeSql(prmData.SetMeter) & "'"
		sql = sql & ", " & prmData.ByotoId & ""
		sql = sql & ", '" & EscapeSql(prmData.SerialNo) & "'"
		sql = sql & " ) "

		_db.ExecuteSQL(sql)

	End Sub

	''' <summary>
	''' The three keys select the row and only the other columns are set, so keys cannot change
	''' here, and a key with no row writes nothing.
	''' </summary>
	Private Sub Update(prmData As Record)

		Dim sql As String = "UPDATE DATA_QC_RPT_003 SET"

		sql = sql & "  SET_BYOTO_ID ='" & EscapeSql(prmData.SetByotoId) & "'"
		sql = sql & " ,START_DATE ='" & EscapeSql(prmData.StartDate) & "'"
		sql = sql & " ,END_DATE ='" & EscapeSql(prmData.EndDate) & "'"
		sql = sql & " ,SET_METER ='" & EscapeSql(prmData.SetMeter) & "'"
		sql = sql & " ,BYOTO_ID =" & prmData.ByotoId & ""
		sql = sql & " ,SERIAL_NO ='" & EscapeSql(prmData.SerialNo) & "'"

		sql = sql & " WHERE TERM_ID ='" & EscapeSql(prmData.TermId) & "' "
		sql = sql & " AND GROUP_SEQ =" & prmData.GroupSeq & " "
		sql = sql & " AND DATA_SEQ =" & prmData.DataSeq & " "

		_db.ExecuteSQL(sql)
	End Sub
	Private Sub delete(prmData As Record)

		Dim sql As String = "DELETE FROM DATA_QC_RPT_003 "

		sql = sql & " WHERE TERM_ID ='" & EscapeSql(prmData.TermId) & "' "
		sql = sql & " AND GROUP_SEQ =" & prmData.GroupSeq & " "
		sql = sql & " AND DATA_SEQ =" & prmData.DataSeq & " "

		_db.ExecuteSQL(sql)
	End Sub
	''' <summary>
	''' Counts the rows from the last load, which is 0 when nothing matched.
	''' </summary>
	Public Function ReCordCount() As Integer
		Return Lists.Count
    End Function

	''' <summary>
	''' Each quote is doubled so the text stays one SQL literal, e.g. x'y becomes x''y, and a
	''' Nothing value ends up as ''.
	''' </summary>
	Private Shared Function EscapeSql(value As String) As String
		Return Replace(value, "'", "''")
	End Function

    ''' <summary>
    ''' Holds one table row with Integer numeric fields, so a Long from GetMaxGroupSeqby must be
    ''' narrowed before it goes into GroupSeq.
    ''' </summary>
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
