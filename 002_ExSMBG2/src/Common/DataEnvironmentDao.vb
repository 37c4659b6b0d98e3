Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_ENVIRONMENT(端末ごとの環境設定)の項目追加と読込、端末の行の初期登録
    ''' </summary>
    Public Class DataEnvironmentDao
        Inherits BaseDao

        Private DB As DBCommonVer2
        ''' <summary>
        ''' Empty until the first LoadByTermId, and replaced by each later call.
        ''' </summary>
        Private DataEnvironments As New List(Of DataEnvironment)

        ''' <summary>INF_ENVIRONMENTの1行(このプログラムが読む項目)</summary>
        Public Class DataEnvironment
            Public TermId As String
            Public CsvSavePath As String
            Public CsvSavePath2 As String
            Public Hl7SavePath As String
        End Class

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_ENVIRONMENT"
        End Sub

        ''' <summary>
        ''' 端末IDで読込
        ''' </summary>
        Public Sub LoadByTermId(ByVal prmTermId As String)
            ' Every row matching the terminal is kept, so the count can be zero, one or more.
            Dim dt As DataTable = DB.GetDataTable("SELECT * FROM INF_ENVIRONMENT WHERE TERM_ID = ?", New Object() {prmTermId})
            ' A fresh list, so rows from an earlier call never mix with this one.
            DataEnvironments = New List(Of DataEnvironment)
            For Each row As DataRow In dt.Rows
                Dim rec As New DataEnvironment
                rec.TermId = NullConvert(row("TERM_ID"))
                ' The path columns are read through ColumnValue. A database that does not yet have
                ' these columns yields "" instead of an error; the add methods below create them.
                rec.CsvSavePath = ColumnValue(row, "CSV_SAVE_PATH")
                rec.CsvSavePath2 = ColumnValue(row, "CSV_SAVE_PATH2")
                rec.Hl7SavePath = ColumnValue(row, "HL7_SAVE_PATH")
                DataEnvironments.Add(rec)
            Next
        End Sub

        Private Function ColumnValue(ByVal row As DataRow, ByVal column As String) As String
            ' Checks the columns of the result set itself. For example, before addColumnBGM has
            ' run, CSV_SAVE_PATH2 is absent and "" is returned.
            If Not row.Table.Columns.Contains(column) Then Return ""
            Return NullConvert(row(column))
        End Function

        Public Function GetRecordCount() As Integer
            Return DataEnvironments.Count
        End Function

        Public Function GetRecord(ByVal index As Integer) As DataEnvironment
            ' There is no range check; index must lie between 0 and GetRecordCount() - 1.
            Return DataEnvironments(index)
        End Function

        ''' <summary>
        ''' この端末の行が無ければ初期内容(ロック無し)で登録する
        ''' </summary>
        Public Sub SetInitContents()
            ' COUNT(*) always returns exactly one row, so Rows(0)(0) exists even when no row
            ' matches this machine.
            Dim dt As DataTable = DB.GetDataTable("SELECT COUNT(*) FROM INF_ENVIRONMENT WHERE TERM_ID = ?", New Object() {System.Environment.MachineName})
            If CInt(dt.Rows(0)(0)) = 0 Then
                ' Writes "0" as text into LOCK_STATUS, so AddColumnLockStatus must have run on
                ' this database first.
                DB.ExecuteSQL("INSERT INTO INF_ENVIRONMENT (TERM_ID, LOCK_STATUS) VALUES (?, ?)", New Object() {System.Environment.MachineName, "0"})
            End If
        End Sub

        ''' <summary>
        ''' カラム追加(フリー文字列)
        ''' </summary>
        Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            ' Written in the non-SQL Server form only. For example, ("MEMO", 100) adds MEMO as
            ' TEXT(100).
            DB.ExecuteSQL("ALTER TABLE INF_ENVIRONMENT ADD COLUMN " & prmColumnName & " TEXT(" & prmColumnLength & ")", False)
        End Sub

        ''' <summary>
        ''' CSV保存先
        ''' </summary>
        Public Sub AddColumnCsvSave()
            DB.ExecuteSQL("ALTER TABLE INF_ENVIRONMENT ADD COLUMN CSV_SAVE_PATH TEXT(255)", False)
        End Sub

        ''' <summary>
        ''' CSV保存先2(シリアル)・HL7保存先
        ''' </summary>
        Public Sub addColumnBGM()
            ' Adds both path columns in a single ALTER statement, so they are created together.
            DB.ExecuteSQL("ALTER TABLE INF_ENVIRONMENT ADD COLUMN CSV_SAVE_PATH2 TEXT(255), HL7_SAVE_PATH TEXT(255)", False)
        End Sub

        ''' <summary>
        ''' コンテンツの保存先
        ''' </summary>
        Public Sub addColumnContentsPath()
            DB.ExecuteSQL("ALTER TABLE INF_ENVIRONMENT ADD COLUMN CONTENTS_PATH TEXT(255)", False)
        End Sub

        ''' <summary>
        ''' GT-1830対応(全件ダウンロード)
        ''' </summary>
        Public Sub addColumnForGt1830()
            DB.ExecuteSQL("ALTER TABLE INF_ENVIRONMENT ADD COLUMN ALL_DOWNLOAD TEXT(1)", False)
        End Sub

        ''' <summary>
        ''' ロック状態(SQLServerはnvarchar)
        ''' </summary>
        Public Sub AddColumnLockStatus(Optional ByVal isSqlserver As Boolean = False)
            ' With isSqlserver the statement becomes "ALTER TABLE INF_ENVIRONMENT ADD  LOCK_STATUS
            ' nvarchar(1)".
            Dim sql As String = "ALTER TABLE INF_ENVIRONMENT ADD COLUMN LOCK_STATUS TEXT(1)"
            If isSqlserver Then
                sql = sql.Replace("COLUMN", "").Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub
    End Class
End Namespace
