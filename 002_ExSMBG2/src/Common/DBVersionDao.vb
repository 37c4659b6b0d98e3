Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' DBVersion(DBのスキーマのバージョン 0.0.n)へのアクセス処理クラス。1行だけ持つ。
    ''' </summary>
    Public Class DBVersionDao
        Inherits BaseDao

        ''' <summary>
        ''' The connection is handed in by the caller; this DAO neither opens nor closes it.
        ''' </summary>
        Private DB As DBCommonVer2

        ''' <summary>DBVersionの1行</summary>
        Public Class Record
            Public DBMajorNo As String
            Public DBMinorNo As String
            Public DBRevisionNo As String
        End Class

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "DBVersion"
        End Sub

        ''' <summary>
        ''' 登録
        ''' </summary>
        Public Sub Regist(ByVal prmMajor As String, ByVal prmMinor As String, ByVal prmRevision As String)
            ' The values bind by position to the three placeholders, in column order. Each call
            ' adds one row, so to keep the single row, this is run only against an empty table.
            DB.ExecuteSQL("INSERT INTO DBVersion (DBMajorNo, DBMinorNo, DBRevisionNo) VALUES (?, ?, ?)",
                          New Object() {prmMajor, prmMinor, prmRevision})
        End Sub

        ''' <summary>
        ''' 更新(1行のみのテーブル)
        ''' </summary>
        Public Sub Update(ByVal prmMajor As String, ByVal prmMinor As String, ByVal prmRevision As String)
            ' There is no WHERE clause, so every row takes the values. On an empty table the
            ' statement changes nothing, and Regist is needed first.
            DB.ExecuteSQL("UPDATE DBVersion SET DBMajorNo = ?, DBMinorNo = ?, DBRevisionNo = ?",
                          New Object() {prmMajor, prmMinor, prmRevision})
        End Sub

        ''' <summary>
        ''' 記録したバージョンの取得(行が無ければNothing)
        ''' </summary>
        Public Function GetDBVersionString() As Record
            ' Only the first row is read, matching the single-row layout of the table.
            Dim dt As DataTable = DB.GetDataTable("SELECT * FROM DBVersion", False)
            If dt.Rows.Count = 0 Then
                Return Nothing
            End If
            Dim rec As New Record
            rec.DBMajorNo = NullConvert(dt.Rows(0)("DBMajorNo"))
            rec.DBMinorNo = NullConvert(dt.Rows(0)("DBMinorNo"))
            rec.DBRevisionNo = NullConvert(dt.Rows(0)("DBRevisionNo"))
            Return rec
        End Function
    End Class
End Namespace
