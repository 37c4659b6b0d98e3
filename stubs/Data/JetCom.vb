' Stand-ins for the Jet COM libraries the parts make with CreateObject / by CLSID, which can't be had
' without COM: ADOX.Catalog (002 DBVersionUp: the tables and their keys) and JRO.JetEngine (009: database
' compaction). Both work on the SQLite file of the data stand-in (stubs/Data/OleDb.vb).
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace Global.ADOX

    <ProgId("ADOX.Catalog")>
    Public NotInheritable Class Catalog
        Private _tables As New List(Of Table)

        ''' <summary>Setting a connection string reads the catalogue of the database it names; reading it gives
        ''' back the connection on that string, which the caller closes.</summary>
        Public Property ActiveConnection As Object
            Get
                Return _connection
            End Get
            Set(value As Object)
                _connection = New ADODB.Connection With {.ConnectionString = CStr(value)}
                _tables = New List(Of Table)
                Using con As SqliteConnection = SqliteDialect.Open(CStr(value), 15)
                    Dim keys As DataTable = SqliteDialect.SchemaTable(con, OleDbSchemaGuid.Primary_Keys, Nothing)
                    For Each row As DataRow In SqliteDialect.SchemaTable(con, OleDbSchemaGuid.Tables, Nothing).Rows
                        Dim t As New Table With {.Name = CStr(row("TABLE_NAME")), .Type = CStr(row("TABLE_TYPE"))}
                        For Each key As String In keys.Select("TABLE_NAME = '" & t.Name.Replace("'", "''") & "'").Select(Function(k) CStr(k("PK_NAME"))).Distinct()
                            t.Keys.Add(New Key With {.Name = key})
                        Next
                        _tables.Add(t)
                    Next
                End Using
            End Set
        End Property
        Private _connection As ADODB.Connection

        Public ReadOnly Property Tables As List(Of Table)
            Get
                Return _tables
            End Get
        End Property
    End Class

    Public NotInheritable Class Table
        Public Property Name As String
        Public Property Type As String
        Public ReadOnly Property Keys As New List(Of Key)
    End Class

    Public NotInheritable Class Key
        Public Property Name As String
    End Class

End Namespace

Namespace Global.JRO

    <ProgId("JRO.JetEngine"), Guid("DE88C160-FF2C-11D1-BB6F-00C04FAE22DA")>
    Public Class JetEngine
        ''' <summary>Writes a compacted copy of the source database to the destination, which must not exist.</summary>
        Public Sub CompactDatabase(ByVal sourceConnection As String, ByVal destConnection As String)
            Dim source As String = SqliteDialect.DataSourceOf(sourceConnection)
            Dim dest As String = SqliteDialect.DataSourceOf(destConnection)
            If System.IO.File.Exists(dest) Then Throw New System.IO.IOException("Database '" & dest & "' already exists.")
            System.IO.File.Copy(source, dest)
            Using con As SqliteConnection = SqliteDialect.Open(destConnection, 15)
                Using cmd As New SqliteCommand("VACUUM", con)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
