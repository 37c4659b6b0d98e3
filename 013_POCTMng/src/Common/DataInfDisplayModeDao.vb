Namespace Common
''' <summary>
''' INF_DISPLAY_MODE（端末ごとの画面の表示モード）テーブル用Daoクラス
''' </summary>
Public Class DataInfDisplayModeDao
    Inherits BaseDao

    ''' <summary>
    ''' 端末の表示モード。各フラグは "1" で有効。
    ''' </summary>
    Public Class InfDisplayMode
        ''' <summary>
        ''' LoadbyTermId queries by this column, so every loaded row carries the requested terminal
        ''' ID.
        ''' </summary>
        Public TermId As String
        ''' <summary>タイトルバーを表示する</summary>
        Public TitleBar As String
        ''' <summary>全画面を最大化する</summary>
        Public EveryMaximized As String
        ''' <summary>画面の位置を保存する（"0" 以外）</summary>
        Public PositionSaveFlg As String
        ''' <summary>画面の大きさを変えられる</summary>
        Public SizeVariableFlg As String
    End Class

    ''' <summary>
    ''' Each LoadbyTermId replaces this list. It is empty until the first load, so GetRecord returns
    ''' Nothing before then.
    ''' </summary>
    Private InfDisplayModes As New List(Of InfDisplayMode)

    ''' <summary>
    ''' コンストラクタ（接続は BaseDao の既定のもの）
    ''' </summary>
    Public Sub New()
        _TableName = "INF_DISPLAY_MODE"
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB">Dbオブジェクト</param>
    Public Sub New(ByVal prmDB As DBCommon)
        ' Queries from this instance run on the caller's connection instead of the BaseDao
        ' default.
        DB = prmDB
        _TableName = "INF_DISPLAY_MODE"
    End Sub

    ''' <summary>
    ''' 端末IDで読み込む
    ''' </summary>
    ''' <param name="prmTermId">端末ID（マシン名）</param>
    Public Sub LoadbyTermId(ByVal prmTermId As String)
        Dim sql As String = "SELECT * FROM " & _TableName & " WHERE TERM_ID = ?"
        Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmTermId})

        InfDisplayModes = New List(Of InfDisplayMode)
        For Each row As DataRow In dt.Rows
            Dim rec As New InfDisplayMode
            ' Each column goes through NullConvert, so a null flag arrives as "" rather than
            ' Nothing.
            rec.TermId = CStr(Text.NullConvert(row("TERM_ID")))
            rec.TitleBar = CStr(Text.NullConvert(row("TITLE_BAR")))
            rec.EveryMaximized = CStr(Text.NullConvert(row("EVERY_MAXIMIZED")))
            rec.PositionSaveFlg = CStr(Text.NullConvert(row("POSITION_SAVE_FLG")))
            rec.SizeVariableFlg = CStr(Text.NullConvert(row("SIZE_VARIABLE_FLG")))
            InfDisplayModes.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' 読み込んだ端末の表示モード
    ''' </summary>
    ''' <returns>端末の行がなければ Nothing（呼び出し側の既定のまま）</returns>
    Public Function GetRecord() As InfDisplayMode
        If InfDisplayModes.Count = 0 Then
            Return Nothing
        End If
        ' If the terminal has several rows, only the first one the query returns is used.
        Return InfDisplayModes(0)
    End Function

End Class
End Namespace
