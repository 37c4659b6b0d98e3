Namespace Common
''' <summary>
''' INF_AUTO_PRINT（端末ごとの自動印刷設定）テーブルにアクセスするクラス
''' </summary>
''' <remarks>
''' The terminal row the DB upgrade makes (as 002's DataAutoPrintDao of the same name does); the print
''' requests of DATA_AUTO_PRINT are DataDataAutoPrintDao's.
''' </remarks>
Public Class DataAutoPrintDao
    Inherits BaseDao

    ''' <summary>自動印刷対象の初期値の桁数（"0" を並べる）</summary>
    Private Const MAX_DATA_COUNT As Integer = 50

    Public Sub New()
        _TableName = "INF_AUTO_PRINT"
    End Sub

    ''' <summary>
    ''' 端末のレコードがあるか
    ''' </summary>
    ''' <param name="prmTermId">端末ID（マシン名）</param>
    Public Function IsExists(ByVal prmTermId As String) As Boolean
        Dim dt As DataTable = DB.GetDataTable("SELECT COUNT(*) FROM " & _TableName & " WHERE TERM_ID = ?", New Object() {prmTermId})
        Return dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso CInt(dt.Rows(0)(0)) > 0
    End Function

    ''' <summary>
    ''' 初期レコード作成（自動印刷しない）
    ''' </summary>
    Public Sub InitRegist()
        Dim targetDefVal As String = "".PadRight(MAX_DATA_COUNT, "0"c)
        DB.ExecuteSQL("INSERT INTO " & _TableName & " (TERM_ID, AUTO_PRINT_FLG, AUTO_PRINT_TARGET) VALUES (?, ?, ?)",
                      New Object() {Environment.MachineName, "0", targetDefVal})
    End Sub

End Class
End Namespace
