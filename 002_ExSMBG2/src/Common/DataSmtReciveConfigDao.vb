' Creates SMT_RECIVE_CONFIG, with one RECIVE_MODE row per TERM_ID, then grows it one column at a
' time. Each add method builds an ALTER TABLE ... ADD COLUMN statement in the default dialect.
' When its flag is True, the method strips COLUMN and turns TEXT into nvarchar for SQL Server. All
' statements take the table name from _TableName, which the constructor sets, and go through the
' same DBCommonVer2.
Imports ExSMBG2.Common

Namespace Common
    Public Class DataSmtReciveConfigDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "SMT_RECIVE_CONFIG"
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String

            sql = "CREATE TABLE " & _TableName & " (" _
                & "   TERM_ID       TEXT(30)  " _
                & "  ,RECIVE_MODE   TEXT(1) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID)" _
                & " )"

            DB.ExecuteSQL(sql, False)
        End Sub
        ''' <summary>
        ''' Adding a column that already exists is an error in both dialects, so each add method
        ''' succeeds only once per database, and callers must know the current schema before
        ''' calling.
        ''' </summary>
        Public Sub addColumnUseExternalNetwork(Optional ByVal isSqlsever As Boolean = False)
            Dim sql = ""
            sql = "ALTER TABLE " & _TableName & " ADD COLUMN "
            sql = sql & "   USE_EXTERNAL_NETWORK TEXT(1)  "

            ' For example, "ALTER TABLE SMT_RECIVE_CONFIG ADD COLUMN   USE_EXTERNAL_NETWORK
            ' TEXT(1)  " becomes "ALTER TABLE SMT_RECIVE_CONFIG ADD    USE_EXTERNAL_NETWORK
            ' nvarchar(1)  ". The extra spaces are harmless.
            If (isSqlsever) Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)

        End Sub
        Public Sub addColumnSecurityValue(Optional ByVal isSqlsever As Boolean = False)
            Dim sql = ""
            sql = "ALTER TABLE " & _TableName & " ADD COLUMN "
            sql = sql & "   SECURITY_VALUE TEXT(1)  "

            If (isSqlsever) Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)

        End Sub
        Public Sub addColumnNetWorkSSid(Optional ByVal isSqlserver As Boolean = False)
            Dim sql = ""

            sql = "ALTER TABLE " & _TableName & " ADD COLUMN "
            sql = sql & "   NETWORK_SSID TEXT(20)  "

            If (isSqlserver) Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

        Public Sub addColumnPassWord(Optional ByVal isSqlserver As Boolean = False)
            Dim sql = ""

            sql = "ALTER TABLE " & _TableName & " ADD COLUMN "
            sql = sql & "   PASS_WORD TEXT(20)  "

            If (isSqlserver) Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

        Public Sub AddColumnIpAddress(Optional ByVal isSqlserver As Boolean = False)
            Dim sql = ""

            sql = "ALTER TABLE " & _TableName & " ADD COLUMN "
            sql = sql & "   IP_ADDRESS TEXT(15)  "

            If (isSqlserver) Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

    End Class
End Namespace
