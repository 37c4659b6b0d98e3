' Reads and deletes patient rows in one of two table layouts, chosen by the table name given to
' the constructor. EASCKJ_EATBKJ, compared without case, uses KJID and KJ* columns, and any other
' name maps to KARTE_PATIENT. All queries go through the caller's DBCommonKarte. LoadByPatientId
' fills a private list of DataPatient records, which GetRecordCount and GetRecord then read, so
' those two need a prior load. The delete and count methods catch exceptions and report failure as
' False or -1.
Namespace Common
Public Class DataKartePatientDao
	Implements IDisposable

#Region "Structures"
	Public Class DataPatient
		Public PatientId As String
		Public PatientNm As String
		Public NameKana As String
		Public NameKanji As String
		Public Seibetu As String
		Public Birthday As String
		Public NyuinDate As String
		Public TaiinDate As String
		Public ByotoCode As String
		Public RoomNo As String
	End Class
#End Region

	'--class parameters
	Public _TableName As String

	Private _ErrMessage As String
	Property ErrMessage As String
		Get
			Return _ErrMessage
		End Get
		Set(value As String)
			_ErrMessage = value
		End Set
	End Property

	''' <summary>
	''' Nothing until LoadByPatientId runs, and each call replaces it with a new list.
	''' </summary>
	Private DataPatients As List(Of DataPatient)

	Private TableName As String

#Region "ローカル変数"
	Private DB As DBCommonKarte
#End Region


	''' <summary>
	''' Does nothing, so the DB object passed to the constructor stays open here.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose

	End Sub



	''' <summary>
	''' Uses the public _TableName field, which is separate from the TableName the constructor
	''' stores.
	''' </summary>
	Public Function isExistTable() As Boolean
		Dim rtnBool As Boolean = DB.IsExistsTable(_TableName)
		Return rtnBool
	End Function

	Public Sub New(ByVal prmDB As DBCommonKarte, ByVal prmTableName As String)
		DB = prmDB
		TableName = prmTableName
	End Sub

	Public Function DeleteKartePatientData(ByVal PatientID As String) As Boolean

		Try
			Dim SQLSTR As String = ""
			Dim bkRtn As Boolean = False

			If TableName.ToUpper = "EASCKJ_EATBKJ" Then
				Dim kjId As Decimal
				' Only plain numbers pass: surrounding spaces, a sign and a decimal point are
				' allowed under invariant culture. So " 123 " gives KJID = 123, while "1,000" or
				' "abc" return False before any SQL runs.
				If Not Decimal.TryParse(PatientID, Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint, Globalization.CultureInfo.InvariantCulture, kjId) Then
					Return False
				End If
				SQLSTR = " DELETE FROM EASCKJ_EATBKJ"
				SQLSTR += " WHERE KJID = " & kjId.ToString(Globalization.CultureInfo.InvariantCulture) & ""
			Else
				' Every other table name deletes from KARTE_PATIENT, with single quotes in the id
				' doubled.
				SQLSTR = " DELETE FROM KARTE_PATIENT"
				SQLSTR += " WHERE PATIENT_ID = '" & Replace(PatientID, "'", "''") & "'"
			End If

			' The ExecuteSQL result is returned as is, and any exception returns False.
			bkRtn = DB.ExecuteSQL(SQLSTR, False)

			If Not bkRtn Then
				Return bkRtn
			End If

			Return True

		Catch ex As Exception

			Return False

		End Try

	End Function


	Public Function DeleteAllKartePatientData() As Boolean

		Try
			Dim SQLSTR As String = ""
			Dim bkRtn As Boolean = False

			' With no WHERE clause, every row of the chosen table is removed.
			If TableName.ToUpper = "EASCKJ_EATBKJ" Then
				SQLSTR = " DELETE FROM EASCKJ_EATBKJ"
			Else
				SQLSTR = " DELETE FROM KARTE_PATIENT"
			End If

			bkRtn = DB.ExecuteSQL(SQLSTR, False)

			If Not bkRtn Then
				Return bkRtn
			End If

			Return True


		Catch ex As Exception

			Return False

		End Try

	End Function


	Public Function GetCountKartePatientData() As Integer
		Dim rtn As Integer = 0
		Dim DataCnt As Integer = 0

		Try
			Dim SQLSTR As String = ""
			Dim dt As New DataTable

            If TableName.ToUpper = "EASCKJ_EATBKJ" Then
                SQLSTR = " SELECT COUNT(*) AS REC_NUM FROM EASCKJ_EATBKJ"
            Else
                SQLSTR = " SELECT COUNT(*) AS REC_NUM FROM KARTE_PATIENT"
            End If

            dt = DB.GetDataTable(SQLSTR, False)
            ' No row leaves the count at 0. The method returns -1 only when an exception is
            ' thrown, so callers can tell a failure from an empty table.
            If dt.Rows.Count > 0 Then

                DataCnt = dt.Rows(0)("REC_NUM")

            End If

            rtn = DataCnt

            Return rtn

        Catch ex As Exception

            Return -1

        End Try

    End Function

    'KarteBODYの患者の病棟一覧を作成する
    Public Function GetByotoCodeList(ByVal TableName As String, ByRef aryByotoCodeList As ArrayList) As Boolean

        Try
            Dim SQLSTR As String = ""
            Dim dt As New DataTable

            ' This uses the TableName parameter, which hides the field, and the else branch puts
            ' that parameter into the SQL as the table name.
            If TableName.ToUpper = "EASCKJ_EATBKJ" Then

                'EasCK用
                SQLSTR = "SELECT KJBYTCD FROM EASCKJ_EATBKJ"     '一括取込用（）
                SQLSTR += " WHERE NOT KJBYTCD = '' AND KJBYTCD IS NOT NULL "
                SQLSTR += " GROUP BY KJBYTCD ORDER BY KJBYTCD"
                dt = DB.GetDataTable(SQLSTR, False)
                ' Codes are appended to the caller's list rather than replacing it, and GROUP BY
                ' gives each non-empty code once, in sorted order. If an exception occurs partway,
                ' rows already added stay in the list and the method returns False.
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        aryByotoCodeList.Add(dt.Rows(i)("KJBYTCD") & "")
                    Next
                End If
            Else
                'KARTE_PATIENTから取得
                SQLSTR = "SELECT BYOTO_CODE FROM " & TableName
                SQLSTR += " WHERE NOT BYOTO_CODE = '' AND BYOTO_CODE IS NOT NULL "
                SQLSTR += " GROUP BY BYOTO_CODE ORDER BY BYOTO_CODE"
                dt = DB.GetDataTable(SQLSTR, False)
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        aryByotoCodeList.Add(dt.Rows(i)("BYOTO_CODE") & "")
                    Next
                End If
            End If
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

	''' <summary>
	''' 患者IDに一致するカルテ患者を読み込む（EASCKJ_EATBKJ は KJID と KJ* の列、それ以外は KARTE_PATIENT）
	''' </summary>
	Public Sub LoadByPatientId(ByVal prmPatientId As String)
		' The id is passed as a query parameter here instead of being spliced into the SQL.
		Dim isKj As Boolean = (TableName.ToUpper = "EASCKJ_EATBKJ")
		Dim SQLSTR As String = If(isKj, "SELECT * FROM EASCKJ_EATBKJ WHERE KJID = ?", "SELECT * FROM KARTE_PATIENT WHERE PATIENT_ID = ?")
		Dim dt As DataTable = DB.GetDataTable(SQLSTR, New Object() {prmPatientId})

		DataPatients = New List(Of DataPatient)
		For Each row As DataRow In dt.Rows
			Dim rec As New DataPatient
			' PatientId is copied from the argument, not from the row, and NameKanji repeats
			' PatientNm.
			rec.PatientId = prmPatientId
			rec.PatientNm = Text.NullConvert(row(If(isKj, "KJNM", "PATIENT_NM")))
			rec.NameKana = Text.NullConvert(row(If(isKj, "KJKNM", "NAME_KANA")))
			rec.NameKanji = rec.PatientNm
			rec.Seibetu = Text.NullConvert(row(If(isKj, "KJSEX", "SEIBETU")))
			rec.Birthday = Text.NullConvert(row(If(isKj, "KJBIRTH", "BIRTHDAY")))
			' The EASCKJ_EATBKJ layout has no admission or discharge date columns, so these fields
			' stay Nothing for it.
			If Not isKj Then
				rec.NyuinDate = Text.NullConvert(row("NYUIN_DATE"))
				rec.TaiinDate = Text.NullConvert(row("TAIIN_DATE"))
			End If
			rec.ByotoCode = Text.NullConvert(row(If(isKj, "KJBYTCD", "BYOTO_CODE")))
			rec.RoomNo = Text.NullConvert(row(If(isKj, "ROOM", "ROOM_NO")))
			DataPatients.Add(rec)
		Next
	End Sub

	Public Function GetRecordCount() As Integer
		Return DataPatients.Count
	End Function

	''' <summary>
	''' index must run from 0 to GetRecordCount - 1, otherwise the list throws.
	''' </summary>
	Public Function GetRecord(ByVal index As Integer) As DataPatient
		Return DataPatients(index)
	End Function

End Class
End Namespace
