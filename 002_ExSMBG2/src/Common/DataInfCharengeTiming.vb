Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_CHARENGE_TIMING(48時間チャレンジのチェックの時間帯：開始・終了 HHmm)へのアクセス処理クラス
    ''' </summary>
    Public Class DataInfCharengeTiming
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor and used by every method here.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordCount returns 0 until Load replaces it.
        ''' </summary>
        Private _dt As New DataTable

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' TIMING_NO is the only key. START_TIME and END_TIME are four-character text, holding
            ' the HHmm strings that InitRegist writes.
            DB.ExecuteSQL("CREATE TABLE INF_CHARENGE_TIMING (" _
                & "   TIMING_NO   LONG " _
                & "  ,TIMING_NAME TEXT(50) " _
                & "  ,START_TIME  TEXT(4) " _
                & "  ,END_TIME    TEXT(4) " _
                & "  ,CONSTRAINT PrimaryKey PRIMARY KEY (TIMING_NO)" _
                & " )", False)
        End Sub

        Public Sub Load()
            ' Sorted by TIMING_NO, so the cached rows come back in slot order.
            _dt = DB.GetDataTable("SELECT * FROM INF_CHARENGE_TIMING ORDER BY TIMING_NO", False)
        End Sub

        Public Function GetRecordCount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 初期登録(朝・昼・夕の食事の時間帯)
        ''' </summary>
        Public Sub InitRegist()
            ' Each row holds a name, a start time and an end time, all as HHmm text.
            Dim timings As String(,) = {{"Breakfast", "0600", "1000"}, {"Lunch", "1100", "1400"}, {"Dinner", "1700", "2100"}}
            ' i + 1 gives TIMING_NO values 1 to 3: Breakfast 0600–1000 is 1, Lunch 1100–1400 is 2
            ' and Dinner 1700–2100 is 3. Inserting again would repeat these keys, so run this only
            ' on an empty table.
            For i As Integer = 0 To timings.GetLength(0) - 1
                DB.ExecuteSQL("INSERT INTO INF_CHARENGE_TIMING (TIMING_NO, TIMING_NAME, START_TIME, END_TIME) VALUES (?, ?, ?, ?)",
                              New Object() {i + 1, timings(i, 0), timings(i, 1), timings(i, 2)})
            Next
        End Sub
    End Class
End Namespace
