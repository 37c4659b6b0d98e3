' Reads and appends rows of the DATA_AUTO_PRINT table, which pairs a terminal ID and a
' registration timestamp with a patient code and a start and end date. Load and LoadDataByTermId
' each build a SELECT and fetch a DataTable through My.Application.DB. LoadDataTable then copies
' every row into the shared _List, which GetAll hands out. Insert writes one record as quoted
' string literals, and each value passes through EscapeSql first.
Namespace Common

''' <summary>
''' 自動印刷管理テーブルにアクセスするクラス
''' </summary>
Public Class DataDataAutoPrintDao
    Inherits BaseDao

    ''' <summary>
    ''' レコードクラス
    ''' </summary>
    Public Class Record
        ''' <summary>端末ID</summary>
        Public Property TermId As String
        ''' <summary>登録日時(YYYYMMDDHHMISS)</summary>
        Public Property RegistDatetime As String
        ''' <summary>患者コード</summary>
        Public Property PatientId As String
        ''' <summary>開始日付(YYYYMMDD)</summary>
        Public Property StartDate As String
        ''' <summary>終了日付(YYYYMMDD)</summary>
        Public Property EndDate As String

    End Class

    ''' <summary>レコードリスト </summary>
    Private _List As New List(Of Record)

    ''' <summary> コンストラクタ</summary>
    Public Sub New()
        'テーブル名の設定
        _TableName = "DATA_AUTO_PRINT"

    End Sub

    ''' <summary>
    ''' SQL文字列リテラル用に引用符をエスケープする
    ''' </summary>
    Private Shared Function EscapeSql(ByVal prmValue As String) As String
        ' Each single quote is doubled so the value stays inside its quoted SQL literal; for
        ' example O'Neil becomes O''Neil.
        Return Replace(prmValue, "'", "''")
    End Function

    ''' <summary>
    ''' レコードリストを返す 
    ''' </summary>
    Public Function GetAll() As List(Of Record)
        ' This returns the field itself, not a copy, so a later Load or LoadDataByTermId clears
        ' and refills a list the caller already holds.
        Return _List
    End Function

    ''' <summary>
    ''' データテーブルの列値をオブジェクトに設定
    ''' </summary>
    ''' <param name="prmdt">データテーブル</param>
    Private Sub LoadDataTable(ByVal prmdt As DataTable)

        '最初にクリア
        _List.Clear()

        ' The list is cleared before the loop, so the result reflects only the latest query, and a
        ' query with zero rows leaves _List empty.
        For i = 0 To prmdt.Rows.Count - 1
            Dim dr As DataRow = prmdt.Rows(i)

            '対象１レコードを読み込み
            Dim rec As New Record
            With rec
                '端末ID
                .TermId = NullConvertNothing(dr("TERM_ID"))
                ' Columns are read by name, so the SELECT * result must contain all five columns
                ' or the DataRow lookup throws.
                .RegistDatetime = NullConvertNothing(dr("REGIST_DATETIME"))
                .PatientId = NullConvertNothing(dr("PATIENT_ID"))
                .StartDate = NullConvertNothing(dr("START_DATE"))
                .EndDate = NullConvertNothing(dr("END_DATE"))
            End With

            'リストに追加
            _List.Add(rec)
        Next

    End Sub

    ''' <summary>
    ''' 全てのレコードをロードする
    ''' </summary>
    Public Sub Load()

        '検索SQL
        Dim selectSQL As String = String.Empty
        '
        selectSQL = "SELECT * "
        selectSQL = selectSQL & " FROM " & _TableName
        'データ取得
        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

        'レコードリストにロード
        LoadDataTable(dt)

    End Sub

    ''' <summary>
    ''' レコードをロードする (TERM_ID)
    ''' </summary>
    Public Sub LoadDataByTermId(ByVal prmTermId As String)

        '検索SQL
        Dim selectSQL As String = String.Empty
        '
        selectSQL = "SELECT * "
        selectSQL = selectSQL & " FROM " & _TableName
        ' The terminal ID is escaped and quoted. REGIST_DATETIME is a YYYYMMDDHHMISS string, which
        ' sorts chronologically as text, so rows come back oldest first.
        selectSQL = selectSQL & " WHERE TERM_ID ='" & EscapeSql(prmTermId) & "'"
        selectSQL = selectSQL & " ORDER BY REGIST_DATETIME ASC"

        'データ取得
        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

        'VOにロード
        LoadDataTable(dt)

    End Sub

#Region "更新系処理"

    ''' <summary>
    ''' 新規登録処理
    ''' </summary>
    ''' <param name="prmRec">レコードオブジェクト</param>
    Public Sub Insert(prmRec As Record)

        Try

            ' All five columns are inserted as quoted text, and the timestamp and dates are stored
            ' exactly as the caller formatted them.
            Dim insertSQL As String = "INSERT INTO " & _TableName & " ( "
            insertSQL = insertSQL & "  TERM_ID"
            insertSQL = insertSQL & ", REGIST_DATETIME" '登録日時(YYYYMMDDHHMISS)
            insertSQL = insertSQL & ", PATIENT_ID" '患者コード
            insertSQL = insertSQL & ", START_DATE" '開始日付(YYYYMMDD)
            insertSQL = insertSQL & ", END_DATE" '終了日付(YYYYMMDD)
            insertSQL = insertSQL & ") VALUES("
            insertSQL = insertSQL & " '" & EscapeSql(prmRec.TermId) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.RegistDatetime) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.PatientId) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.StartDate) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.EndDate) & "'"
            insertSQL = insertSQL & ") "
            My.Application.DB.ExecuteSQL(insertSQL)

        Catch ex As Exception
            ' The message is kept in ErrMessage, and the exception is then rethrown unchanged, so
            ' the caller still sees the failure.
            ErrMessage = ex.Message
            Throw
        End Try

    End Sub

#End Region

End Class
End Namespace
