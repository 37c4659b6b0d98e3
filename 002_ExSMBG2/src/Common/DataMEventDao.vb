Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' M_EVENT(測定イベントマスタ)へのアクセス処理クラス
    ''' </summary>
    Public Class DataMEventDao
        Inherits BaseDao

        ''' <summary>初期の測定イベント(区分1～9)</summary>
        Private ReadOnly DEF_EVENTS As String() = {"Before meal", "After meal", "Before bed", "Fasting", "Exercise", "Insulin", "Sick day", "Hypoglycemia", "Other"}
        ''' <summary>後から追加した測定イベント(区分10)</summary>
        Private Const ADD_EVENT_KBN As Integer = 10
        ''' <summary>
        ''' Kind 10 comes after the nine defaults, which InitRegist numbers 1 to 9, so AreRegist
        ''' does not clash with them.
        ''' </summary>
        Private Const ADD_EVENT_NAME As String = "Nighttime"

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordCount and IsExistEventKbn see no rows until Load runs.
        ''' </summary>
        Private _dt As New DataTable

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "M_EVENT"
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTable()
            ' EVENT_KBN is the key, so each kind number can exist only once.
            DB.ExecuteSQL("CREATE TABLE M_EVENT (" _
                & "   EVENT_KBN  LONG " _
                & "  ,EVENT_NAME TEXT(50) " _
                & "  ,CONSTRAINT PrimaryKey PRIMARY KEY (EVENT_KBN)" _
                & " )", False)
        End Sub

        Public Sub Load()
            ' Sorted by EVENT_KBN, so the cache follows kind-number order.
            _dt = DB.GetDataTable("SELECT * FROM M_EVENT ORDER BY EVENT_KBN", False)
        End Sub

        Public Function GetRecordCount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 読み込んだ中に指定の区分があるか
        ''' </summary>
        Public Function IsExistEventKbn(ByVal prmEventKbn As Integer) As Boolean
            ' Looks only at the cached rows, not the database. Call Load first, or the result is
            ' False.
            Return _dt.Rows.Cast(Of DataRow).Any(Function(r) CInt(r("EVENT_KBN")) = prmEventKbn)
        End Function

        ''' <summary>
        ''' 測定イベント初期値登録
        ''' </summary>
        Public Sub InitRegist()
            ' i + 1 makes "Before meal" kind 1 through "Other" kind 9. A second run repeats these
            ' keys.
            For i As Integer = 0 To DEF_EVENTS.Length - 1
                Insert(i + 1, DEF_EVENTS(i))
            Next
        End Sub

        ''' <summary>
        ''' 測定イベント追加(区分10)
        ''' </summary>
        Public Sub AreRegist()
            ' Inserting kind 10 when it already exists violates the key, so after Load, check that
            ' IsExistEventKbn(10) returns False first.
            Insert(ADD_EVENT_KBN, ADD_EVENT_NAME)
        End Sub

        Private Sub Insert(ByVal prmEventKbn As Integer, ByVal prmEventName As String)
            ' The single INSERT used by both InitRegist and AreRegist.
            DB.ExecuteSQL("INSERT INTO M_EVENT (EVENT_KBN, EVENT_NAME) VALUES (?, ?)", New Object() {prmEventKbn, prmEventName})
        End Sub
    End Class
End Namespace
