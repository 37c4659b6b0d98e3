Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_CAUSE(測定データの事由名マスタ)のテーブル作成と全機器共通("0000")の事由名の登録。
    ''' 読む側は 014_PrintMng の DataInfCauseDao(High/Low 区分 HL_DIV、事由ID CAUSE_ID)。
    ''' </summary>
    Public Class DataInfCauseDao
        Inherits BaseDao

        ''' <summary>全機器共通の事由名のシリアルNo</summary>
        Public Const DEF_SERIAL_NO As String = "0000"

        ''' <summary>全機器共通の事由名：High/Low区分, 事由ID, 事由名</summary>
        Private ReadOnly DEF_CAUSES As String(,) = {
            {"L", "1", "Hypoglycemia treated"}, {"L", "2", "Retest"}, {"L", "3", "Doctor notified"},
            {"H", "1", "Insulin given"}, {"H", "2", "Retest"}, {"H", "3", "Doctor notified"}}

        ''' <summary>
        ''' Connection passed in by the constructor. Every method here sends its SQL through it, and
        ''' the class holds no connection of its own.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Cache filled by Load. It starts as an empty DataTable, so GetRecordCount returns 0
        ''' before Load is called rather than failing.
        ''' </summary>
        Private _dt As New DataTable

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_CAUSE"
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTable()
            ' The key is SERIAL_NO, HL_DIV and CAUSE_ID together, so the same CAUSE_ID can exist
            ' once on the L side and once on the H side for each serial number. For example,
            ' "Retest" is ID 2 under both L and H.
            DB.ExecuteSQL("CREATE TABLE INF_CAUSE (" _
                & "   SERIAL_NO  TEXT(20) " _
                & "  ,HL_DIV     TEXT(1) " _
                & "  ,CAUSE_ID   TEXT(15) " _
                & "  ,CAUSE_NAME TEXT(50) " _
                & "  ,CONSTRAINT PK_INF_CAUSE PRIMARY KEY (SERIAL_NO, HL_DIV, CAUSE_ID)" _
                & " )", False)
        End Sub

        Public Sub Load()
            _dt = DB.GetDataTable("SELECT * FROM INF_CAUSE", False)
        End Sub

        Public Function GetRecordCount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 初期登録(全機器共通の事由名)
        ''' </summary>
        Public Sub InitRegist()
            ' GetLength(0) is the first dimension of the 6×3 array, so this runs six INSERTs under
            ' serial "0000". Rows that already exist would collide with the primary key, so check
            ' GetRecordCount after Load first.
            For i As Integer = 0 To DEF_CAUSES.GetLength(0) - 1
                DB.ExecuteSQL("INSERT INTO INF_CAUSE (SERIAL_NO, HL_DIV, CAUSE_ID, CAUSE_NAME) VALUES (?, ?, ?, ?)",
                              New Object() {DEF_SERIAL_NO, DEF_CAUSES(i, 0), DEF_CAUSES(i, 1), DEF_CAUSES(i, 2)})
            Next
        End Sub

        ''' <summary>
        ''' 全機器共通の事由名を既定の名前に戻す(機器ごとの名前はそのまま)
        ''' </summary>
        Public Sub ResetCauseName()
            ' Matches only rows whose serial number is "0000", so names stored under other serial
            ' numbers are left alone. If a default row has been deleted, its UPDATE matches
            ' nothing and the row is not re-created.
            For i As Integer = 0 To DEF_CAUSES.GetLength(0) - 1
                DB.ExecuteSQL("UPDATE INF_CAUSE SET CAUSE_NAME = ? WHERE SERIAL_NO = ? AND HL_DIV = ? AND CAUSE_ID = ?",
                              New Object() {DEF_CAUSES(i, 2), DEF_SERIAL_NO, DEF_CAUSES(i, 0), DEF_CAUSES(i, 1)})
            Next
        End Sub
    End Class
End Namespace
