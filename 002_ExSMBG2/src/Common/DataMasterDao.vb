Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_MASTER(ユーザーマスター)の項目追加と、カルテ・出力設定の読込
    ''' </summary>
    Public Class DataMasterDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordCount returns 0 before Load.
        ''' </summary>
        Private DataMasters As New List(Of DataMaster)

        ''' <summary>INF_MASTERの1行(このプログラムが読む項目)</summary>
        Public Class DataMaster
            Public ClinicName As String
            Public KarteOption As String
            Public CsvOutputFlg As String
            Public CsvOutputFlg2 As String
            Public Hl7OutputFlg As String
            Public Hl7SavePath As String
        End Class

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_MASTER"
        End Sub

        ''' <summary>
        ''' 全件読込
        ''' </summary>
        Public Sub Load()
            ' SELECT * returns whatever columns the table has now, which lets ColumnValue detect
            ' columns that are absent.
            Dim dt As DataTable = DB.GetDataTable("SELECT * FROM INF_MASTER", False)
            ' A new list on every Load, so reloading replaces the earlier rows instead of adding
            ' to them.
            DataMasters = New List(Of DataMaster)
            For Each row As DataRow In dt.Rows
                Dim rec As New DataMaster
                ' CLINIC_NAME is read directly, so it must exist. The other five fields go through
                ' ColumnValue.
                rec.ClinicName = NullConvert(row("CLINIC_NAME"))
                rec.KarteOption = ColumnValue(row, "KARTE_OPTION")
                rec.CsvOutputFlg = ColumnValue(row, "CSV_OUTPUT_FLG")
                rec.CsvOutputFlg2 = ColumnValue(row, "CSV_OUTPUT_FLG2")
                rec.Hl7OutputFlg = ColumnValue(row, "HL7_OUTPUT_FLG")
                rec.Hl7SavePath = ColumnValue(row, "HL7_SAVE_PATH")
                DataMasters.Add(rec)
            Next
        End Sub

        ''' <summary>
        ''' バージョンアップ前のテーブルに無い項目は空文字
        ''' </summary>
        Private Function ColumnValue(ByVal row As DataRow, ByVal column As String) As String
            ' Checks the schema of the query result. For example, before HL7_SAVE_PATH is added,
            ' Hl7SavePath becomes "" instead of the indexer throwing.
            If Not row.Table.Columns.Contains(column) Then Return ""
            Return NullConvert(row(column))
        End Function

        Public Function GetRecordCount() As Integer
            Return DataMasters.Count
        End Function

        Public Function GetRecord(ByVal index As Integer) As DataMaster
            ' index runs from 0 to GetRecordCount − 1. Any value outside that range makes the List
            ' indexer throw.
            Return DataMasters(index)
        End Function

        ''' <summary>
        ''' カラム追加(フリー文字列)
        ''' </summary>
        Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            ' Same joined DDL as the other AddTextColumn methods. An existing column makes the
            ' statement fail.
            DB.ExecuteSQL("ALTER TABLE INF_MASTER ADD COLUMN " & prmColumnName & " TEXT(" & prmColumnLength & ")", False)
        End Sub

        ''' <summary>
        ''' eSMBG連携(ESMBG / SMART_ESMBG)
        ''' </summary>
        Public Sub addColumnSMBG()
            ' Adds two one-character columns in one statement. If either already exists, the
            ' statement fails.
            DB.ExecuteSQL("ALTER TABLE INF_MASTER ADD COLUMN ESMBG TEXT(1), SMART_ESMBG TEXT(1)", False)
        End Sub

        ''' <summary>
        ''' GT-1830対応(送信設定区分)
        ''' </summary>
        Public Sub addColumnForGt1830()
            ' Adds one one-character column. Running it again fails because the column exists.
            DB.ExecuteSQL("ALTER TABLE INF_MASTER ADD COLUMN SEND_SETTING_KBN TEXT(1)", False)
        End Sub

        ''' <summary>
        ''' 比較グラフのダウンロード間隔
        ''' </summary>
        Public Sub AddColumnIntervalHikaku()
            ' Adds one one-character column. Running it again fails because the column exists.
            DB.ExecuteSQL("ALTER TABLE INF_MASTER ADD COLUMN DL_INTERVAL_HIKAKU TEXT(1)", False)
        End Sub

        ''' <summary>
        ''' 患者IDの桁数・ゼロ埋め(入力時 / ファイル名)
        ''' </summary>
        Public Sub AddColumnRelation()
            ' ID_MAX_LENGTH holds up to two characters, and the two padding columns hold one each.
            ' All three are added in one statement, so any existing column makes it fail.
            DB.ExecuteSQL("ALTER TABLE INF_MASTER ADD COLUMN ID_MAX_LENGTH TEXT(2), ID_ZERO_PADDING_ENTRY TEXT(1), ID_ZERO_PADDING_FILENAME TEXT(1)", False)
        End Sub

        ''' <summary>
        ''' 患者情報連携
        ''' </summary>
        Public Sub AddColumnPatientLink()
            ' Adds one one-character column. Running it again fails because the column exists.
            DB.ExecuteSQL("ALTER TABLE INF_MASTER ADD COLUMN PATIENT_INFO_LINK TEXT(1)", False)
        End Sub
    End Class
End Namespace
