Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_DOC_COMMENT(48時間チャレンジで医師が選ぶ定型コメント)へのアクセス処理クラス
    ''' </summary>
    Public Class DataInfDocComment
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordCount returns 0 until Load runs.
        ''' </summary>
        Private _dt As New DataTable

        ''' <summary>定型コメントの件数(初期登録は空の欄)</summary>
        Private Const COMMENT_COUNT As Integer = 5

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' COMMENT_NO is the key, and each comment holds up to 250 characters.
            DB.ExecuteSQL("CREATE TABLE INF_DOC_COMMENT (" _
                & "   COMMENT_NO  LONG " _
                & "  ,DOC_COMMENT TEXT(250) " _
                & "  ,CONSTRAINT PrimaryKey PRIMARY KEY (COMMENT_NO)" _
                & " )", False)
        End Sub

        Public Sub Load()
            ' Sorted by COMMENT_NO, so the cached rows follow comment order.
            _dt = DB.GetDataTable("SELECT * FROM INF_DOC_COMMENT ORDER BY COMMENT_NO", False)
        End Sub

        Public Function GetRecordCount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 初期登録(コメント欄1～5を空で用意)
        ''' </summary>
        Public Sub InitRegist()
            ' The loop includes both ends, so it inserts COMMENT_NO 1 to 5, each with empty text.
            ' Changing COMMENT_COUNT affects only tables set up later, not rows that already
            ' exist.
            For i As Integer = 1 To COMMENT_COUNT
                DB.ExecuteSQL("INSERT INTO INF_DOC_COMMENT (COMMENT_NO, DOC_COMMENT) VALUES (?, ?)", New Object() {i, ""})
            Next
        End Sub
    End Class
End Namespace
