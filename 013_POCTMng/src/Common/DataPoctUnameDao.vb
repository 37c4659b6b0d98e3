' Reads the METER_POCT_UNAME table, which links a serial number to a user ID and its kana name.
' Load fills the shared _List through LoadDataTable, and GetAll and GetDataCount then report that
' result. isExist checks separately whether a serial number and user ID pair is already stored.
Namespace Common

Public Class DataPoctUnameDao
    Inherits BaseDao

    ''' <summary>
    ''' レコードクラス
    ''' </summary>
    Public Class Record
        ''' <summary>シリアルNo</summary>
        Public Property SerialNo As String
        ''' <summary>登録用</summary>
        Public Property UserId As String
        ''' <summary>登録用かな名</summary>
        Public Property UserKananame As String

    End Class

    ''' <summary>
    ''' レコードリスト
    ''' </summary>
    Private _List As New List(Of Record)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        'テーブル名の設定
        _TableName = "METER_POCT_UNAME"

    End Sub

    ''' <summary>
    ''' SQL文字列リテラル用に引用符をエスケープする
    ''' </summary>
    Private Shared Function EscapeSql(ByVal prmValue As String) As String
        ' Single quotes are doubled so the value stays inside its literal; for example A'B becomes
        ' A''B.
        Return Replace(prmValue, "'", "''")
    End Function

    ''' <summary>
    ''' レコードリストを返す 
    ''' </summary>
    Public Function GetAll() As List(Of Record)
        ' The returned list is the same instance that Load clears and refills.
        Return _List
    End Function

    ''' <summary>
    ''' データ件数を返す
    ''' </summary>
    Public Function GetDataCount() As Integer
        Return _List.Count
    End Function

    ''' <summary>
    ''' データテーブルの列値をオブジェクトに設定
    ''' </summary>
    ''' <param name="prmdt">データテーブル</param>
    Private Sub LoadDataTable(ByVal prmdt As DataTable)

        '最初にクリア
        _List.Clear()

        ' Clearing first means an empty table leaves the list empty rather than holding earlier
        ' rows.
        For i = 0 To prmdt.Rows.Count - 1
            Dim dr As DataRow = prmdt.Rows(i)

            Dim rec As New Record

            With rec
                '登録用
                .SerialNo = NullConvertNothing(dr("SERIAL_NO"))
                .UserId = NullConvertNothing(dr("USER_ID"))
                .UserKananame = NullConvertNothing(dr("USER_KANANAME"))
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
        ' All users of one serial number come out together, ordered next by user ID and then by
        ' kana name.
        selectSQL = selectSQL & " ORDER BY SERIAL_NO, USER_ID, USER_KANANAME"
        'データ取得
        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

        'VOにロード
        LoadDataTable(dt)

    End Sub

    'これ以降は更新登録処理のためのメソッド

    ''' <summary>
    ''' レコードキーのレコードがあるかどうかを返す
    ''' </summary>
    ''' <param name="SerialNo">シリアルNo</param>
    ''' <param name="UserId">USER_ID</param>
    ''' <returns>TRUE:あり。FALSE:なし</returns>
    Public Function isExist(SerialNo As String, UserId As String) As Boolean
        ' SERIAL_NO and USER_ID together form the lookup key; the user ID goes through ConvertStr
        ' from BaseDao rather than EscapeSql.
        Dim selectSQL As String = "SELECT * FROM  " & _TableName
        selectSQL = selectSQL & " WHERE SERIAL_NO ='" & EscapeSql(SerialNo) & "'"
        selectSQL = selectSQL & "  AND USER_ID  ='" & ConvertStr(UserId) & "'"

        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

        ' Any number of matching rows gives True, and only an empty result gives False.
        Return dt.Rows.Count > 0

    End Function

End Class

End Namespace
