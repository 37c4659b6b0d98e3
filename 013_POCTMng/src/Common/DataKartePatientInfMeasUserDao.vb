Namespace Common
''' <summary>
''' 電子カルテの測定者情報（INF_MEAS_USER）を参照するDaoクラス
''' </summary>
''' <remarks>Reads the measurers of the hospital records database through DBCommonKarte.</remarks>
Public Class DataKartePatientInfMeasUserDao
    Implements IDisposable

    ''' <summary>
    ''' 測定者レコード
    ''' </summary>
    Public Class Record
        Public UserId As String
        Public UserName As String
        Public UserKananame As String
        Public UseStartDate As String
        Public UseEndDate As String
        Public UserType As String
    End Class

    Private Const TABLE_NAME As String = "INF_MEAS_USER"

    ''' <summary>
    ''' The caller supplies this connection already open. This class never opens or closes it.
    ''' </summary>
    Private DB As DBCommonKarte
    ''' <summary>
    ''' GetMeasUserNameby fills this list. GetRecordCount and GetRecord read whatever the last
    ''' lookup left, so that lookup must come first.
    ''' </summary>
    Private Records As New List(Of Record)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB">接続済みの電子カルテDB</param>
    Public Sub New(ByVal prmDB As DBCommonKarte)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' There is nothing to release: the connection belongs to the caller, and the list needs no
    ''' cleanup.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' 測定者テーブルが電子カルテDBにあるか
    ''' </summary>
    Public Function isExistTable() As Boolean
        ' Callers can check for the table first, because GetMeasUserNameby queries it without
        ' checking.
        Return DB.IsExistsTable(TABLE_NAME)
    End Function

    ''' <summary>
    ''' 測定者IDで読み込み、その測定者名を返す
    ''' </summary>
    ''' <param name="prmUserId">測定者ID</param>
    ''' <returns>測定者名（いなければ空文字）</returns>
    Public Function GetMeasUserNameby(ByVal prmUserId As String) As String
        Dim sql As String = "SELECT USER_ID, USER_NAME, USER_KANANAME, USE_START_DATE, USE_END_DATE, USER_TYPE FROM " & TABLE_NAME & " WHERE USER_ID = ?"
        Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmUserId})

        ' Each lookup replaces the records of the previous one, even when it finds nothing.
        Records = New List(Of Record)
        For Each dr As DataRow In dt.Rows
            Dim rec As New Record
            ' NullConvert turns null columns into "", so every field of a record holds text.
            rec.UserId = Text.NullConvert(dr("USER_ID"))
            rec.UserName = Text.NullConvert(dr("USER_NAME"))
            rec.UserKananame = Text.NullConvert(dr("USER_KANANAME"))
            rec.UseStartDate = Text.NullConvert(dr("USE_START_DATE"))
            rec.UseEndDate = Text.NullConvert(dr("USE_END_DATE"))
            rec.UserType = Text.NullConvert(dr("USER_TYPE"))
            Records.Add(rec)
        Next

        If Records.Count = 0 Then
            ' An unknown ID gives "" rather than Nothing, and Records is left empty.
            Return String.Empty
        End If
        ' If several rows share the ID, the name from the first row returned is used.
        Return Records(0).UserName
    End Function

    Public Function GetRecordCount() As Integer
        Return Records.Count
    End Function

    Public Function GetRecord(ByVal prmIndex As Integer) As Record
        ' prmIndex must be between 0 and GetRecordCount() - 1. Any other value makes the List
        ' indexer throw ArgumentOutOfRangeException.
        Return Records(prmIndex)
    End Function

End Class
End Namespace
