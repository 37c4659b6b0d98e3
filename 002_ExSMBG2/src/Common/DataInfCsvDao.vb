Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_CSV(他システム向けCSV出力の設定)へのアクセス処理クラス
    ''' </summary>
    Public Class DataInfCsvDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordcount returns 0 until Load runs.
        ''' </summary>
        Private _dt As New DataTable

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_CSV"
        End Sub

        Public Sub Load()
            ' Replaces the cache with every INF_CSV row, in no particular order.
            _dt = DB.GetDataTable("SELECT * FROM INF_CSV", False)
        End Sub

        Public Function GetRecordcount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 初期登録(出力しない、ヘッダー有り、ファイル名は日時)
        ''' </summary>
        ''' <param name="prmOtherSysName">出力先の他システム名</param>
        Public Sub initInsert(ByVal prmOtherSysName As String)
            ' The nine values line up with the nine columns by position. OTHER_SYSNAME comes from
            ' the parameter, HEADER_OUTPUT is "1", OUTPUT_TYPE and AUTO_OUTPUT are "0", and
            ' FILE_NM_FMT is a year-to-second date pattern. Each call adds one row and checks
            ' nothing first.
            DB.ExecuteSQL("INSERT INTO INF_CSV (CLINIC_NAME, OTHER_SYSNAME, OUTPUT_TYPE, AUTO_OUTPUT, HEADER_OUTPUT, FILE_NM_FMT, FILE_NM_ADD, FILE_NM_PREFIX, FILE_NM_SUFFIX)" _
                          & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                          New Object() {"", prmOtherSysName, "0", "0", "1", "yyyyMMddHHmmss", "0", "", ""})
        End Sub
    End Class
End Namespace
