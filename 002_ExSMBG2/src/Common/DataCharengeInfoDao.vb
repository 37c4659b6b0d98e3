Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' T_C48_INFO(48時間チャレンジの記録)の項目追加と型変更
    ''' </summary>
    Public Class DataCharengeInfoDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "T_C48_INFO"
        End Sub

        ''' <summary>
        ''' 文字列カラム追加(SQLServerはnvarchar)
        ''' </summary>
        Public Sub addtxtColumn(ByVal prmColumnName As String, ByVal prmLength As Integer, Optional ByVal isSqlserver As Boolean = False)
            ' Example: ("NOTE", 50) gives "ALTER TABLE T_C48_INFO ADD COLUMN NOTE TEXT(50)". With
            ' isSqlserver, the replacements give "ALTER TABLE T_C48_INFO ADD  NOTE nvarchar(50)".
            Dim sql As String = "ALTER TABLE " & _TableName & " ADD COLUMN " & prmColumnName & " TEXT(" & prmLength & ")"
            If isSqlserver Then
                sql = sql.Replace("COLUMN", "").Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' 指定カラム(Int)の型を文字列に変更
        ''' </summary>
        Public Sub AlterStrColumn(ByVal prmColumnName As String)
            ' The new type is fixed at TEXT(10), written in the non-SQL Server form only.
            DB.ExecuteSQL("ALTER TABLE " & _TableName & " ALTER COLUMN " & prmColumnName & " TEXT(10)", False)
        End Sub
    End Class
End Namespace
