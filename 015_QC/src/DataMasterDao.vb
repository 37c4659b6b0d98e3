' Reads the unit flag from the master table over a DBCommon connection opened by the constructor.
' A connection error there is only logged, so GetUnitFlg may fail afterwards, and Disconnect
' closes the connection when done.
Imports LogLib.LogWriter
Imports QC.Common.Text
Public Class DataMasterDao

	Private Const CLASS_NAME As String = "DataMasterDao"
	Private Const TableName As String = "INF_MASTER"

	Private _db As Common.DBCommon = Nothing

	'コンストラクタ
	Public Sub New()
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

	Public Function GetUnitFlg() As String
		Dim Lret As String = ""
		Dim sql As String = ""
		Dim dt As DataTable

		sql = " SELECT UNIT_FLG FROM INF_MASTER "
		dt = _db.GetDataTable(sql)
		If dt IsNot Nothing Then
			If dt.Rows.Count > 0 Then
				' Only the first row counts, and no rows gives an empty string.
				Lret = ConvertStr(dt.Rows(0)("UNIT_FLG"))
			End If
		End If

        Return Lret
    End Function

End Class
