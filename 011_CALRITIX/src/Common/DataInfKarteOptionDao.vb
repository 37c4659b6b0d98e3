' Reads one INF_KARTE_OPTION row for a terminal id and keeps it as an InfkarteOption record that
' callers fetch with GetRecord. LoadByTemId builds the query and runs it through the inherited DB
' member. It then hands the table to ConvertDataTbale, whose result replaces the cached record.
' setRecord can replace that record without touching the database. Columns read inside the Try
' fall back to fixed defaults when reading any of them throws.
Namespace Common
Public Class DataInfKarteOptionDao
	Inherits BaseDao

#Region "CONSTS"
	''' <summary>
	''' Default for KnjDbtype when the column comes back empty, and for the type and output flag
	''' fields when reading the optional columns throws.
	''' </summary>
	Public Const DEF_KNJ_DBTYPE As String = "0"
	Public Const InitSavePath As String = "C:\SMBGViewer\SaveData\"
#End Region

#Region "CLASS VARIABLES"
	''' <summary>
	''' Nothing until a load or setRecord runs, and Nothing again after a load that matched no row.
	''' </summary>
	Private _record As InfkarteOption
#End Region


#Region "STRUCTURES"
	Public Class InfkarteOption
		Public Property TermId As String
		Public Property KnjDbPath As String
		Public Property KnjTblName As String
		Public Property KnjDbtype As String
		Public Property KnjServer As String
		Public Property KnjDbname As String
		Public Property KnjUser As String
		Public Property KnjPass As String
		Public Property KarteOption As String
		Public Property CsvOutputFlg As String
		Public Property CsvOutputFlg2 As String
		Public Property Hl7OutputFlg As String
		Public Property CsvSavePath As String
		Public Property CsvSavePath2 As String
		Public Property hl7SavePath As String

	End Class
#End Region


#Region "CONSTRUCTORS"

	Public Sub New()

	End Sub


	Public Sub New(ByVal prmDB As Object)
		DB = prmDB
	End Sub

#End Region


#Region "FUNCTIONS"
	Public Function GetRecord() As InfkarteOption
		Return _record
	End Function

	Public Sub LoadByTemId(ByVal prmTermId As String)
		Dim dt As DataTable
		Dim SQLSTR As String = ""

		' Single quotes in the id are doubled, so an id a'b becomes TERM_ID='a''b' and stays
		' inside the literal.
		SQLSTR = "SELECT * FROM INF_KARTE_OPTION WHERE TERM_ID='" & Replace(prmTermId, "'", "''") & "'"

		dt = DB.GetDataTable(SQLSTR)
		_record = ConvertDataTbale(dt)

	End Sub


	Private Function ConvertDataTbale(ByVal prmDt As DataTable) As InfkarteOption
		Dim wkRecord As InfkarteOption = Nothing

		' Only the first row is converted, and an empty table yields Nothing. TERM_ID, KNJ_DBPATH
		' and KNJ_TBL_NAME are read outside the Try, so a failure on them reaches the caller.
		If prmDt.Rows.Count > 0 Then
			wkRecord = New InfkarteOption
			With wkRecord
				.TermId = Text.NullConvert(prmDt.Rows(0)("TERM_ID"))
				.KnjDbPath = Text.NullConvert(prmDt.Rows(0)("KNJ_DBPATH"))
				.KnjTblName = Text.NullConvert(prmDt.Rows(0)("KNJ_TBL_NAME"))
				Try
					'DBType係の追加の為エラー対処追加
					.KnjDbtype = Text.NullConvert(prmDt.Rows(0)("KNJ_DBTYPE"))
					If .KnjDbtype = "" Then
						.KnjDbtype = DEF_KNJ_DBTYPE
					End If
					.KnjServer = Text.NullConvert(prmDt.Rows(0)("KNJ_SERVER"))
					.KnjDbname = Text.NullConvert(prmDt.Rows(0)("KNJ_DBNAME"))
					.KnjUser = Text.NullConvert(prmDt.Rows(0)("KNJ_USER"))
					.KnjPass = Text.NullConvert(prmDt.Rows(0)("KNJ_PASS"))
					.KarteOption = Text.NullConvert(prmDt.Rows(0)("KARTE_OPTION"))
					.CsvOutputFlg = Text.NullConvert(prmDt.Rows(0)("CSV_OUTPUT_FLG"))
					.CsvOutputFlg2 = Text.NullConvert(prmDt.Rows(0)("CSV_OUTPUT_FLG2"))
					.Hl7OutputFlg = Text.NullConvert(prmDt.Rows(0)("HL7_OUTPUT_FLG"))
					.CsvSavePath = Text.NullConvert(prmDt.Rows(0)("CSV_SAVE_PATH"))
					.CsvSavePath2 = Text.NullConvert(prmDt.Rows(0)("CSV_SAVE_PATH2"))
					.hl7SavePath = Text.NullConvert(prmDt.Rows(0)("HL7_SAVE_PATH"))

				Catch ex As Exception
					' Fields assigned before the failing column are reset only where this block
					' sets them. For example, if reading KNJ_SERVER throws, KnjDbtype goes back to
					' the default, while KnjServer, KnjDbname, KnjUser and KnjPass stay Nothing.
					.KnjDbtype = DEF_KNJ_DBTYPE
					.KarteOption = DEF_KNJ_DBTYPE

					'取り込み用CSV出力　出力設定を追加
					.CsvOutputFlg = DEF_KNJ_DBTYPE

					'*************************************************
					' 出荷用CSVプロジェクト追加
					'*************************************************
					.CsvOutputFlg2 = DEF_KNJ_DBTYPE

					.Hl7OutputFlg = DEF_KNJ_DBTYPE
					.CsvSavePath = InitSavePath
					.CsvSavePath2 = InitSavePath
					.hl7SavePath = InitSavePath
				End Try

			End With
		End If
		Return wkRecord
	End Function

	Public Sub setRecord(ByVal prmRecord As InfkarteOption)
		_record = prmRecord
	End Sub

#End Region

End Class
End Namespace
