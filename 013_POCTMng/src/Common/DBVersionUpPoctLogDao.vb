' Writes one row to DBVersionUpPoctLog, recording a database version, a message, this machine's
' name and the current time, through the connection given to the constructor.
Namespace Common
Public Class DBVersionUpPoctLogDao
    Inherits BaseDao

    Private DB As DBCommon

    Public Sub New(ByVal prmDB As DBCommon)
        ' Me.DB here is this class's own private field, which hides the inherited DB property, so
        ' Regist runs its INSERT on prmDB.
        Me.DB = prmDB
        Me._TableName = "DBVersionUpPoctLog"
    End Sub

    Public Sub Regist(ByVal prmVersion As String, _
                      ByVal prmMessage As String, _
                      ByVal prmIsSqlServer As Boolean)

        Dim Sql As String

        ' The two branches differ only in the timestamp function: GETDATE() for SQL Server, Now()
        ' otherwise.
        If (prmIsSqlServer) Then
            Sql = "INSERT INTO " & Me._TableName & " ( "
            Sql &= "  InsertDateTime"
            Sql &= ", DBVersion"
            Sql &= ", Message"
            Sql &= ", TERM_ID"
            Sql &= ") VALUES("
            Sql &= " GETDATE()"
            Sql &= ",'" & EscapeSql(prmVersion) & "'"
            Sql &= ",'" & EscapeSql(prmMessage) & "'"
            Sql &= ",'" & EscapeSql(Environment.MachineName) & "'"
            Sql &= ") "
        Else
            Sql = "INSERT INTO " & Me._TableName & " ( "
            Sql &= "  InsertDateTime"
            Sql &= ", DBVersion"
            Sql &= ", Message"
            Sql &= ", TERM_ID"
            Sql &= ") VALUES("
            Sql &= " Now()"
            Sql &= ",'" & EscapeSql(prmVersion) & "'"
            Sql &= ",'" & EscapeSql(prmMessage) & "'"
            Sql &= ",'" & EscapeSql(Environment.MachineName) & "'"
            Sql &= ") "
        End If

        DB.ExecuteSQL(Sql)

    End Sub

End Class

End Namespace
