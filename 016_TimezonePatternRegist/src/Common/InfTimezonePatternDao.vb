Namespace Common

''' <summary>
''' INF_TIMEZONE_PATTERN(食事条件パターン)テーブル用Daoクラス
''' </summary>
''' <remarks>
''' Reads and writes through the connection BaseDao.DB holds (MainWindow.Display hands it on). Zone
''' times are stored as HHmm, as ZONE_01 to ZONE_08 are TEXT(4).
''' </remarks>
Public Class InfTimezonePatternDao
    Inherits BaseDao

    ''' <summary>
    ''' Name of the pattern InsertDefaultRecord adds.
    ''' </summary>
    Private Const DefaultPatternName As String = "Default"

    ''' <summary>
    ''' Holds the rows of the most recent Load or Loadby, and each load replaces the previous
    ''' contents, so GetRecord and GetDataCount reflect whichever query ran last.
    ''' </summary>
    Private _List As New List(Of Record)

    ''' <summary>
    ''' Every SQL string in this class is built from _TableName, which comes from BaseDao.
    ''' </summary>
    Public Sub New()
        _TableName = "INF_TIMEZONE_PATTERN"
    End Sub

    ''' <summary>
    ''' 食事条件パターン
    ''' </summary>
    Public Class Record
        ''' <summary>
        ''' PatternId is kept as text, but every query converts it with CInt, so an id that is not
        ''' numeric throws at the point of use.
        ''' </summary>
        Public Property PatternId As String
        Public Property PatternName As String
        Public Property Zone01 As String
        Public Property Zone02 As String
        Public Property Zone03 As String
        Public Property Zone04 As String
        Public Property Zone05 As String
        Public Property Zone06 As String
        Public Property Zone07 As String
        Public Property Zone08 As String
    End Class

    ''' <summary>
    ''' Idx is a zero-based index into the loaded list, and an index outside 0 to GetDataCount() - 1
    ''' throws.
    ''' </summary>
    Public Function GetRecord(ByVal Idx As Integer) As Record
        Return _List.Item(Idx)
    End Function

    Public Function GetDataCount() As Integer
        Return _List.Count
    End Function

    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        ' Each load replaces the previous contents.
        _List.Clear()
        ' Columns are read by name, so the query must return PATTERN_ID, PATTERN_NAME and ZONE_01
        ' to ZONE_08; the SELECT * in both loaders supplies them.
        For i As Integer = 0 To prmdt.Rows.Count - 1
            Dim dr As DataRow = prmdt.Rows(i)
            Dim rec As New Record
            With rec
                .PatternId = Text.NullConvert(dr.Item("PATTERN_ID")).ToString
                .PatternName = Text.NullConvert(dr.Item("PATTERN_NAME")).ToString
                .Zone01 = Text.NullConvert(dr.Item("ZONE_01")).ToString
                .Zone02 = Text.NullConvert(dr.Item("ZONE_02")).ToString
                .Zone03 = Text.NullConvert(dr.Item("ZONE_03")).ToString
                .Zone04 = Text.NullConvert(dr.Item("ZONE_04")).ToString
                .Zone05 = Text.NullConvert(dr.Item("ZONE_05")).ToString
                .Zone06 = Text.NullConvert(dr.Item("ZONE_06")).ToString
                .Zone07 = Text.NullConvert(dr.Item("ZONE_07")).ToString
                .Zone08 = Text.NullConvert(dr.Item("ZONE_08")).ToString
            End With
            _List.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' 全件取得(パターンID順)
    ''' </summary>
    Public Sub Load()
        ' With rows ordered by PATTERN_ID, index 0 is the lowest id.
        Dim sql As String = "SELECT * FROM " & _TableName & " ORDER BY PATTERN_ID"
        LoadDataTable(DB.GetDataTable(sql))
    End Sub

    ''' <summary>
    ''' パターンIDで取得
    ''' </summary>
    Public Sub Loadby(ByVal prmPatternId As String)
        Dim sql As String = "SELECT * FROM " & _TableName & " WHERE PATTERN_ID = ?"
        ' An id that matches no row leaves the list empty. A non-numeric id makes CInt throw, and
        ' this method does not catch it.
        LoadDataTable(DB.GetDataTable(sql, New Object() {CInt(prmPatternId)}))
    End Sub

    ''' <summary>
    ''' 既定のパターンを登録する
    ''' </summary>
    ''' <remarks>
    ''' The default pattern is the master's default zones (INF_MASTER), in the order a new patient
    ''' takes them: TZ_TIME1_0, TZ_TIME2_0, TZ_TIME1_1, TZ_TIME2_1, TZ_TIME1_2, TZ_TIME2_2,
    ''' TZ_TIME1_3, TZ_TIME1_4.
    ''' </remarks>
    Public Function InsertDefaultRecord() As Boolean
        ' The INSERT ... SELECT adds one row for each row in INF_MASTER, so an empty master table
        ' adds nothing.
        Dim sql As String = "INSERT INTO " & _TableName
        sql &= " (PATTERN_ID, PATTERN_NAME, ZONE_01, ZONE_02, ZONE_03, ZONE_04, ZONE_05, ZONE_06, ZONE_07, ZONE_08)"
        sql &= " SELECT ?, ?, TZ_TIME1_0, TZ_TIME2_0, TZ_TIME1_1, TZ_TIME2_1, TZ_TIME1_2, TZ_TIME2_2, TZ_TIME1_3, TZ_TIME1_4"
        sql &= " FROM INF_MASTER"
        ' The id is taken just before the insert: if the highest existing id is 4, the default
        ' pattern gets 5.
        Return DB.ExecuteSQL(sql, New Object() {CInt(GetMaxPatternId()), DefaultPatternName})
    End Function

    ''' <summary>
    ''' 新規パターンID(最大値+1)を返す
    ''' </summary>
    Public Function GetMaxPatternId() As String
        ' MAX over an empty table returns one row holding NULL, so the IsDBNull test is what makes
        ' the first id "1".
        Dim dt As DataTable = DB.GetDataTable("SELECT MAX(PATTERN_ID) AS MAX_ID FROM " & _TableName)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0).Item("MAX_ID")) Then
            Return "1"
        End If
        ' For example, MAX_ID 7 gives "8".
        Return (CInt(dt.Rows(0).Item("MAX_ID")) + 1).ToString
    End Function

    ''' <summary>
    ''' パターン名の重複チェック(自身のパターンIDは除く)
    ''' </summary>
    ''' <returns>True:他のパターンに同じ名前あり</returns>
    Public Function isExistPatternName(ByVal prmPatternId As Integer, ByVal prmPatternName As String) As Boolean
        ' Leaving out the pattern's own id means that saving a pattern under its current name is
        ' not counted as a duplicate. The ? parameters are positional, so the array is name first,
        ' then id.
        Dim sql As String = "SELECT PATTERN_ID FROM " & _TableName & " WHERE PATTERN_NAME = ? AND PATTERN_ID <> ?"
        Return DB.GetDataTable(sql, New Object() {prmPatternName, prmPatternId}).Rows.Count > 0
    End Function

    ''' <summary>
    ''' 登録(パターンIDがあれば更新、なければ追加)
    ''' </summary>
    ''' <returns>True:成功 / False:失敗(ErrMessageに理由)</returns>
    Public Function RegistRec(ByVal prmRec As Record) As Boolean
        Try
            Dim sql As String
            ' This existence check decides between UPDATE and INSERT. Because it sits inside the
            ' Try, a non-numeric PatternId returns False and sets ErrMessage instead of throwing.
            Dim isExist As Boolean = DB.GetDataTable("SELECT PATTERN_ID FROM " & _TableName & " WHERE PATTERN_ID = ?", New Object() {CInt(prmRec.PatternId)}).Rows.Count > 0
            With prmRec
                If isExist Then
                    ' The id is the last parameter in the UPDATE but the first in the INSERT, so
                    ' each array follows its own placeholder order.
                    sql = "UPDATE " & _TableName & " SET PATTERN_NAME = ?, ZONE_01 = ?, ZONE_02 = ?, ZONE_03 = ?, ZONE_04 = ?, ZONE_05 = ?, ZONE_06 = ?, ZONE_07 = ?, ZONE_08 = ? WHERE PATTERN_ID = ?"
                    Return DB.ExecuteSQL(sql, New Object() {.PatternName, .Zone01, .Zone02, .Zone03, .Zone04, .Zone05, .Zone06, .Zone07, .Zone08, CInt(.PatternId)})
                End If
                sql = "INSERT INTO " & _TableName & " (PATTERN_ID, PATTERN_NAME, ZONE_01, ZONE_02, ZONE_03, ZONE_04, ZONE_05, ZONE_06, ZONE_07, ZONE_08) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                Return DB.ExecuteSQL(sql, New Object() {CInt(.PatternId), .PatternName, .Zone01, .Zone02, .Zone03, .Zone04, .Zone05, .Zone06, .Zone07, .Zone08})
            End With
        Catch ex As Exception
            ErrMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' パターンIDで削除
    ''' </summary>
    ''' <returns>True:1件以上削除 / False:該当なし・失敗</returns>
    Public Function DeleteBy(ByVal prmPatternId As String) As Boolean
        Try
            ' The result is read from DB.ExecuteSQLCount after the call, not from ExecuteSQL's
            ' return value. An id with no row gives False, the same as a failure, but only an
            ' exception sets ErrMessage.
            DB.ExecuteSQL("DELETE FROM " & _TableName & " WHERE PATTERN_ID = ?", New Object() {CInt(prmPatternId)})
            Return DB.ExecuteSQLCount > 0
        Catch ex As Exception
            ErrMessage = ex.Message
            Return False
        End Try
    End Function

End Class

End Namespace
