Imports System.IO
Imports System.Xml
Imports Mono.Data.Sqlite

''' <summary>
''' A fresh database for a test: made from db/schema.sql (and the karte stand-in from stubs/karte.sql)
''' in a temporary folder, with bin/SMBG.config's dataSources pointed at it the way a program reads it.
''' </summary>
Public NotInheritable Class TestDb

    ''' <summary>
    ''' Root is the folder one level above the test binaries, where db/schema.sql and
    ''' stubs/karte.sql are read from.
    ''' </summary>
    Public Shared ReadOnly Property Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
    Public Shared Property DbPath As String
    Public Shared Property KartePath As String

    ''' <summary>
    ''' Each call makes a new folder under the temp path, named by a fresh GUID, so every test
    ''' starts with empty databases. DbPath and KartePath are shared static state that Exec, Scalar
    ''' and Table default to, so Create must run before them.
    ''' </summary>
    Public Shared Function Create() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "EnterpriseTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        DbPath = Path.Combine(folder, "SMBG.db")
        KartePath = Path.Combine(folder, "KARTE.db")
        Run(DbPath, File.ReadAllText(Path.Combine(Root, "db", "schema.sql")))
        Run(KartePath, File.ReadAllText(Path.Combine(Root, "stubs", "karte.sql")))
        ' Rewrites the SMBG.config beside the test binaries in place, so the programs under test
        ' open this run's file until the next Create changes it.
        SetConfig("SMBG.config", "dataSources", "DBKind", "ACCESS")
        SetConfig("SMBG.config", "dataSources", "connectionString", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=")
        SetConfig("SMBG.config", "dataSources", "dbPath", DbPath)
        Return DbPath
    End Function

    ''' <summary>Sets one &lt;add Key Value&gt; of a settings file beside the programs (bin/).</summary>
    Public Shared Sub SetConfig(ByVal file As String, ByVal section As String, ByVal key As String, ByVal value As String)
        Dim configPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)
        Dim doc As New XmlDocument
        doc.Load(configPath)
        ' The section name is used as a relative XPath, so only a direct child of the root element
        ' matches; if there is none, the section is appended.
        Dim sectionNode As XmlElement = CType(doc.DocumentElement.SelectSingleNode(section), XmlElement)
        If sectionNode Is Nothing Then sectionNode = CType(doc.DocumentElement.AppendChild(doc.CreateElement(section)), XmlElement)
        ' Matches on the attribute named Key. A missing add element is created, otherwise only its
        ' Value is replaced, so setting one key twice still leaves a single element.
        Dim add As XmlElement = CType(sectionNode.SelectSingleNode("add[@Key='" & key & "']"), XmlElement)
        If add Is Nothing Then
            add = CType(sectionNode.AppendChild(doc.CreateElement("add")), XmlElement)
            add.SetAttribute("Key", key)
        End If
        add.SetAttribute("Value", value)
        doc.Save(configPath)
    End Sub

    ''' <summary>
    ''' With no file given it runs against DbPath; pass KartePath to reach the karte database.
    ''' </summary>
    Public Shared Sub Exec(ByVal sql As String, Optional ByVal file As String = Nothing)
        Run(If(file, DbPath), sql)
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row as SQLite yields it, for example a Long for
    ''' COUNT(*).
    ''' </summary>
    Public Shared Function Scalar(ByVal sql As String, Optional ByVal file As String = Nothing) As Object
        Using con As New SqliteConnection("Data Source=" & If(file, DbPath))
            con.Open()
            Using cmd As New SqliteCommand(sql, con)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Shared Function Table(ByVal sql As String, Optional ByVal file As String = Nothing) As DataTable
        Using con As New SqliteConnection("Data Source=" & If(file, DbPath))
            con.Open()
            Using cmd As New SqliteCommand(sql, con)
                Dim dt As New DataTable
                ' Load reads every row before the reader and connection are disposed, so the
                ' returned table stays usable afterwards.
                dt.Load(cmd.ExecuteReader())
                Return dt
            End Using
        End Using
    End Function

    Private Shared Sub Run(ByVal file As String, ByVal sql As String)
        Using con As New SqliteConnection("Data Source=" & file)
            con.Open()
            Using cmd As New SqliteCommand(sql, con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Class
