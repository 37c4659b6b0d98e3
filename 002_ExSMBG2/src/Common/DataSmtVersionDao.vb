Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' T_SMT_VERSION(スマートフォン連携データの版)へのアクセス処理クラス。1行だけ持つ。
    ''' </summary>
    Public Class DataSmtVersionDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' A single column with no key, so the table itself does not limit the number of rows.
            DB.ExecuteSQL("CREATE TABLE T_SMT_VERSION ( VERSION_NO LONG )", False)
        End Sub

        ''' <summary>
        ''' 版の更新(行が無ければ登録)
        ''' </summary>
        Public Sub VersionUpdate(ByVal prmVersion As Integer)
            ' COUNT(*) always returns exactly one row, so Rows(0)(0) can be read safely.
            Dim dt As DataTable = DB.GetDataTable("SELECT COUNT(*) FROM T_SMT_VERSION", False)
            ' A count of 0 inserts the first row. Any other count runs an UPDATE without WHERE,
            ' which gives every row the same VERSION_NO.
            If CInt(dt.Rows(0)(0)) = 0 Then
                DB.ExecuteSQL("INSERT INTO T_SMT_VERSION (VERSION_NO) VALUES (?)", New Object() {prmVersion})
            Else
                DB.ExecuteSQL("UPDATE T_SMT_VERSION SET VERSION_NO = ?", New Object() {prmVersion})
            End If
        End Sub
    End Class
End Namespace
