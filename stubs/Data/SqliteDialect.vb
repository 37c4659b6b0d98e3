' Part of the data stand-in (stubs/Data): what the OleDb and ADODB stand-ins share. Opens the SQLite file
' a Jet / SQLOLEDB connection string names, rewrites the few forms of Jet SQL / T-SQL that the given SQL
' uses and SQLite lacks, registers the Jet / T-SQL functions it calls, loads result rows into DataTables
' and answers the OLE DB schema rowsets from SQLite's own catalogue.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module SqliteDialect

        Private _registered As Boolean

        ''' <summary>The file a connection string names by "Data Source", as a full path.</summary>
        Public Function DataSourceOf(ByVal connectionString As String) As String
            Dim m As Match = Regex.Match(If(connectionString, ""), "(?:^|;)\s*Data Source\s*=\s*(""[^""]*""|'[^']*'|[^;]*)", RegexOptions.IgnoreCase)
            If Not m.Success Then Return ""
            Dim file As String = m.Groups(1).Value.Trim().Trim(""""c, "'"c).Replace("\"c, Path.DirectorySeparatorChar)
            If file = "" Then Return ""
            If Not Path.IsPathRooted(file) Then file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)
            Return Path.GetFullPath(file)
        End Function

        Public Function Open(ByVal connectionString As String, ByVal timeoutSeconds As Integer) As SqliteConnection
            Dim file As String = DataSourceOf(connectionString)
            If file = "" Then Throw New ArgumentException("The connection string names no Data Source.")
            If Not System.IO.File.Exists(file) Then Throw New FileNotFoundException("Could not find file '" & file & "'.", file)
            RegisterFunctions()
            Dim con As New SqliteConnection("Data Source=" & file & ";FailIfMissing=True;Default Timeout=" & Math.Max(timeoutSeconds, 1))
            con.Open()
            Return con
        End Function

        ''' <summary>
        ''' Jet SQL / T-SQL forms that SQLite lacks: SELECT TOP n (also in a sub-select in parentheses),
        ''' CONVERT(INT, x), "+" joining a day column to a time column (MEAS_DAY + MEAS_TIME, text joined as
        ''' text; SQLite's "+" only adds numbers), and the Jet DDL of 002's version-up (JetDdl), which reads
        ''' the table's definition through the connection.
        ''' </summary>
        Public Function Rewrite(ByVal sql As String, Optional ByVal con As SqliteConnection = Nothing) As String
            If con IsNot Nothing Then sql = JetDdl(sql, con)
            Dim top As Match = Regex.Match(sql, "^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If top.Success Then
                ' LIMIT n returns exactly n rows, while Jet's TOP n also returns every row tied
                ' with the last one on the ORDER BY columns, so the same query can give more rows
                ' under Jet than here.
                sql = top.Groups(1).Value & sql.Substring(top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(2).Value
            End If
            ' The same in parentheses (a sub-select): LIMIT n goes before the parenthesis that closes it.
            Do
                top = Regex.Match(sql, "\(\s*SELECT\s+(?:DISTINCT\s+)?(TOP\s+(\d+)\s+)", RegexOptions.IgnoreCase)
                If Not top.Success Then Exit Do
                Dim depth As Integer = 0
                Dim close As Integer
                For close = top.Index To sql.Length - 1
                    If sql(close) = "("c Then depth += 1
                    If sql(close) = ")"c Then depth -= 1
                    If depth = 0 Then Exit For
                Next
                Dim topN As Group = top.Groups(1)
                sql = sql.Substring(0, topN.Index) & sql.Substring(topN.Index + topN.Length, close - topN.Index - topN.Length).TrimEnd() & " LIMIT " & top.Groups(2).Value & " " & sql.Substring(close)
            Loop
            ' Only a column ending in _DAY followed by one ending in _TIME is joined as text; any
            ' other "+" between text values still adds them as numbers in SQLite, where Jet and
            ' SQL Server join the text.
            sql = Regex.Replace(sql, "\b(\w+_DAY)\s*\+\s*((?:\w+\.)?\w+_TIME)\b", "$1 || $2", RegexOptions.IgnoreCase)
            ' Jet's CINT rounds, so CONVERT(INT, 2.7) gives 3 here, while SQL Server truncates a
            ' number converted to int and gives 2.
            Return Regex.Replace(sql, "\bCONVERT\s*\(\s*INT\s*,", "CINT(", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' Jet DDL that SQLite lacks: a COUNTER (auto-number) column becomes INTEGER (SQLite numbers an INTEGER
        ''' primary key itself); ADD COLUMN with several columns becomes one ADD COLUMN each; ALTER COLUMN,
        ''' DROP CONSTRAINT and ADD CONSTRAINT ... PRIMARY KEY rebuild the table from its definition changed
        ''' accordingly (new table, rows copied, old dropped, new renamed). Other statements pass unchanged.
        ''' </summary>
        Private Function JetDdl(ByVal sql As String, ByVal con As SqliteConnection) As String
            If Regex.IsMatch(sql, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then
                ' SQLite numbers an INTEGER column by itself only when it is the table's INTEGER
                ' PRIMARY KEY, so a COUNTER column that is not the primary key stays unnumbered
                ' here, unlike in Jet.
                Return Regex.Replace(sql, "\bCOUNTER\b", "INTEGER", RegexOptions.IgnoreCase)
            End If
            Dim m As Match = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\[[^\]]+\]|\w+)\s+(ALTER\s+COLUMN|DROP\s+CONSTRAINT|ADD\s+CONSTRAINT|ADD(?:\s+COLUMN)?)\s+(.*?)[\s;]*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return sql
            Dim table As String = m.Groups(1).Value.Trim("["c, "]"c)
            Dim action As String = Regex.Replace(m.Groups(2).Value.ToUpperInvariant(), "\s+", " ")
            Dim rest As String = m.Groups(3).Value.Trim()
            If action = "ADD" OrElse action = "ADD COLUMN" Then
                Dim columns As List(Of String) = SplitTopLevel(rest)
                If columns.Count < 2 Then Return sql
                Return String.Join("; ", columns.Select(Function(c) "ALTER TABLE " & Quote(table) & " ADD COLUMN " & c)) & ";"
            End If

            ' The table's definition: its name, and the column definitions and table constraints in its parentheses.
            Dim create As String = Nothing
            Using cmd As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", con)
                cmd.Parameters.Add(New SqliteParameter With {.Value = table})
                create = TryCast(cmd.ExecuteScalar(), String)
            End Using
            If create Is Nothing Then Throw New SqliteException("no such table: " & table)
            create = Regex.Replace(create, "--[^\r\n]*", "")
            Dim open As Integer = create.IndexOf("("c)
            Dim items As List(Of String) = SplitTopLevel(create.Substring(open + 1, create.LastIndexOf(")"c) - open - 1))
            Dim columnNames As New List(Of String)
            For Each item As String In items
                If Not IsTableConstraint(item) Then columnNames.Add(FirstName(item))
            Next

            Select Case action
                Case "ALTER COLUMN"
                    ' "c type [NOT NULL]": the column keeps its name and constraints; its type (and NOT NULL) change.
                    Dim column As String = FirstName(rest)
                    Dim newType As String = rest.Substring(rest.IndexOf(column, StringComparison.OrdinalIgnoreCase) + column.Length).Trim().Trim("]"c).Trim()
                    Dim index As Integer = items.FindIndex(Function(i) Not IsTableConstraint(i) AndAlso String.Equals(FirstName(i), column, StringComparison.OrdinalIgnoreCase))
                    If index < 0 Then Throw New SqliteException("no such column: " & column)
                    Dim constraints As Match = Regex.Match(items(index), "\s(CONSTRAINT|PRIMARY|UNIQUE|DEFAULT|CHECK|REFERENCES|COLLATE)\b.*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    items(index) = Quote(column) & " " & newType & If(constraints.Success, " " & constraints.Value.Trim(), "")
                Case "DROP CONSTRAINT"
                    Dim name As String = rest.Trim("["c, "]"c)
                    Dim pattern As String = "\bCONSTRAINT\s+\[?" & Regex.Escape(name) & "\]?\s+(PRIMARY\s+KEY|UNIQUE)(\s*\([^)]*\))?"
                    Dim index As Integer = items.FindIndex(Function(i) Regex.IsMatch(i, pattern, RegexOptions.IgnoreCase))
                    If index < 0 Then Throw New SqliteException("no such constraint: " & name)
                    If IsTableConstraint(items(index)) Then
                        items.RemoveAt(index)
                    Else
                        items(index) = Regex.Replace(items(index), pattern, "", RegexOptions.IgnoreCase).Trim()
                    End If
                Case Else
                    ' ADD CONSTRAINT name PRIMARY KEY (columns): one primary key per table, as in Jet.
                    If items.Any(Function(i) Regex.IsMatch(i, "\bPRIMARY\s+KEY\b", RegexOptions.IgnoreCase)) Then
                        Throw New SqliteException("table " & table & " already has a primary key")
                    End If
                    items.Add("CONSTRAINT " & rest)
            End Select

            Dim work As String = Quote(table & "_jet_alter")
            Dim names As String = String.Join(", ", columnNames.Select(Function(c) Quote(c)))
            ' Dropping the old table also drops its indexes and triggers, which the new table does
            ' not get back; Jet's ALTER TABLE keeps the table's other indexes.
            Return "CREATE TABLE " & work & " (" & String.Join(", ", items) & "); " &
                   "INSERT INTO " & work & " (" & names & ") SELECT " & names & " FROM " & Quote(table) & "; " &
                   "DROP TABLE " & Quote(table) & "; " &
                   "ALTER TABLE " & work & " RENAME TO " & Quote(table) & ";"
        End Function

        ''' <summary>Splits a definition list at the commas outside parentheses.</summary>
        Private Function SplitTopLevel(ByVal text As String) As List(Of String)
            Dim result As New List(Of String)
            Dim depth As Integer = 0
            Dim start As Integer = 0
            For i As Integer = 0 To text.Length - 1
                Select Case text(i)
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                    Case ","c
                        If depth = 0 Then
                            result.Add(text.Substring(start, i - start).Trim())
                            start = i + 1
                        End If
                End Select
            Next
            result.Add(text.Substring(start).Trim())
            result.RemoveAll(Function(item) item = "")
            Return result
        End Function

        Private Function IsTableConstraint(ByVal item As String) As Boolean
            Return Regex.IsMatch(item, "^(CONSTRAINT|PRIMARY\s+KEY|UNIQUE|CHECK|FOREIGN\s+KEY)\b", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>The first name of a definition ([name], "name" or name).</summary>
        Private Function FirstName(ByVal item As String) As String
            Return Regex.Match(item, "^\s*(?:\[([^\]]+)\]|""([^""]+)""|(\w+))").Groups.Cast(Of Group).Skip(1).First(Function(g) g.Success).Value
        End Function

        Private Sub RegisterFunctions()
            If _registered Then Return
            SqliteFunction.RegisterFunction(GetType(NowFunction))
            SqliteFunction.RegisterFunction(GetType(GetDateFunction))
            SqliteFunction.RegisterFunction(GetType(CIntFunction))
            _registered = True
        End Sub

        ''' <summary>Copies a result into a DataTable (columns added as the result names them).</summary>
        Public Function Load(ByVal reader As DbDataReader, ByVal table As DataTable) As Integer
            Dim columns As New List(Of DataColumn)
            For i As Integer = 0 To reader.FieldCount - 1
                Dim name As String = reader.GetName(i)
                Dim column As DataColumn = table.Columns(name)
                If column Is Nothing OrElse columns.Contains(column) Then
                    Dim unique As String = name
                    Dim n As Integer = 0
                    Do While table.Columns.Contains(unique)
                        n += 1
                        unique = name & n
                    Loop
                    column = table.Columns.Add(unique, FieldType(reader, i))
                End If
                columns.Add(column)
            Next
            Dim count As Integer = 0
            While reader.Read()
                Dim values(columns.Count - 1) As Object
                For i As Integer = 0 To columns.Count - 1
                    values(i) = ValueOf(reader, i, columns(i).DataType)
                Next
                table.Rows.Add(values)
                count += 1
            End While
            table.AcceptChanges()
            Return count
        End Function

        Private Function FieldType(ByVal reader As DbDataReader, ByVal i As Integer) As Type
            Try
                Return reader.GetFieldType(i)
            Catch
                Return GetType(Object)
            End Try
        End Function

        ''' <summary>
        ''' A cell as the column's type. Dates are read from their text, which the code writes as
        ''' yyyy/MM/dd or yyyy-MM-dd (with or without the time) or yyyyMMddHHmmss.
        ''' </summary>
        Private Function ValueOf(ByVal reader As DbDataReader, ByVal i As Integer, ByVal type As Type) As Object
            If reader.IsDBNull(i) Then Return DBNull.Value
            ' A date column is read from its text, so text that matches none of the DateFormats
            ' throws FormatException; Jet and SQL Server keep dates as date values.
            If type Is GetType(DateTime) Then Return ParseDate(reader.GetString(i))
            Dim value As Object = reader.GetValue(i)
            If type Is GetType(Object) OrElse value.GetType() Is type Then Return value
            Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
        End Function

        Private ReadOnly DateFormats As String() = {"yyyy/MM/dd HH:mm:ss.FFFFFFF", "yyyy/MM/dd HH:mm:ss", "yyyy/MM/dd HH:mm", "yyyy/MM/dd",
            "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
            "yyyyMMddHHmmss", "yyyyMMdd", "yyyy/M/d H:mm:ss", "yyyy/M/d"}

        Public Function ParseDate(ByVal text As String) As DateTime
            Return DateTime.ParseExact(text.Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces)
        End Function

        ''' <summary>The OLE DB schema rowsets Tables, Columns and Primary_Keys, in their column order.</summary>
        Public Function SchemaTable(ByVal con As SqliteConnection, ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim r(3) As String
            If restrictions IsNot Nothing Then
                For i As Integer = 0 To Math.Min(restrictions.Length, 4) - 1
                    If restrictions(i) IsNot Nothing AndAlso Not IsDBNull(restrictions(i)) Then r(i) = restrictions(i).ToString()
                Next
            End If
            Dim result As New DataTable(schema.ToString())
            If schema = OleDbSchemaGuid.Tables Then
                For Each name As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "TABLE_GUID", "DESCRIPTION", "TABLE_PROPID", "DATE_CREATED", "DATE_MODIFIED"}
                    result.Columns.Add(name, GetType(Object))
                Next
                For Each row As DataRow In Catalogue(con).Rows
                    ' Only TABLE or VIEW is given here; the Jet provider also reports other kinds,
                    ' such as SYSTEM TABLE for its own tables.
                    Dim kind As String = If(row("type").ToString() = "view", "VIEW", "TABLE")
                    If Matches(r(2), row("name")) AndAlso Matches(r(3), kind) Then
                        result.Rows.Add(DBNull.Value, DBNull.Value, row("name"), kind)
                    End If
                Next
            ElseIf schema = OleDbSchemaGuid.Columns OrElse schema = OleDbSchemaGuid.Primary_Keys Then
                Dim names As String() = If(schema = OleDbSchemaGuid.Columns,
                    {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "COLUMN_GUID", "COLUMN_PROPID", "ORDINAL_POSITION", "COLUMN_HASDEFAULT", "COLUMN_DEFAULT", "COLUMN_FLAGS", "IS_NULLABLE", "DATA_TYPE", "TYPE_GUID", "CHARACTER_MAXIMUM_LENGTH", "CHARACTER_OCTET_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE", "DATETIME_PRECISION", "CHARACTER_SET_CATALOG", "CHARACTER_SET_SCHEMA", "CHARACTER_SET_NAME", "COLLATION_CATALOG", "COLLATION_SCHEMA", "COLLATION_NAME", "DOMAIN_CATALOG", "DOMAIN_SCHEMA", "DOMAIN_NAME", "DESCRIPTION"},
                    {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "COLUMN_GUID", "COLUMN_PROPID", "ORDINAL", "PK_NAME"})
                For Each name As String In names
                    result.Columns.Add(name, GetType(Object))
                Next
                For Each table As DataRow In Catalogue(con).Rows
                    If table("type").ToString() <> "table" OrElse Not Matches(r(2), table("name")) Then Continue For
                    Dim info As New DataTable
                    Using cmd As New SqliteCommand("PRAGMA table_info(" & Quote(table("name").ToString()) & ")", con)
                        Using reader As SqliteDataReader = cmd.ExecuteReader()
                            info.Load(reader)
                        End Using
                    End Using
                    Dim pkName As Match = Regex.Match(table("sql").ToString(), "CONSTRAINT\s+\[?(\w+)\]?\s+PRIMARY\s+KEY", RegexOptions.IgnoreCase)
                    For Each col As DataRow In info.Rows
                        If schema = OleDbSchemaGuid.Columns Then
                            If Not Matches(r(3), col("name")) Then Continue For
                            Dim length As Match = Regex.Match(col("type").ToString(), "\(\s*(\d+)\s*\)")
                            ' DATA_TYPE holds SQLite's declared type text here, where OLE DB gives
                            ' a numeric type code, and COLUMN_FLAGS and the precision columns stay
                            ' null.
                            result.Rows.Add(DBNull.Value, DBNull.Value, table("name"), col("name"), DBNull.Value, DBNull.Value,
                                CLng(col("cid")) + 1, Not IsDBNull(col("dflt_value")), col("dflt_value"), DBNull.Value,
                                CLng(col("notnull")) = 0, col("type").ToString(), DBNull.Value,
                                If(length.Success, CObj(CLng(length.Groups(1).Value)), DBNull.Value))
                        ElseIf CLng(col("pk")) > 0 Then
                            result.Rows.Add(DBNull.Value, DBNull.Value, table("name"), col("name"), DBNull.Value, DBNull.Value,
                                CLng(col("pk")), If(pkName.Success, pkName.Groups(1).Value, "PrimaryKey"))
                        End If
                    Next
                Next
            Else
                Throw New NotSupportedException("Schema rowset " & schema.ToString() & " is not kept by the SQLite stand-in.")
            End If
            Return result
        End Function

        Private Function Catalogue(ByVal con As SqliteConnection) As DataTable
            Dim dt As New DataTable
            Using cmd As New SqliteCommand("SELECT type, name, IFNULL(sql, '') AS sql FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' ORDER BY name", con)
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    dt.Load(reader)
                End Using
            End Using
            Return dt
        End Function

        Private Function Matches(ByVal restriction As String, ByVal value As Object) As Boolean
            Return restriction Is Nothing OrElse String.Equals(restriction, value.ToString(), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function Quote(ByVal name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

    End Module

    ''' <summary>Jet's Now() and T-SQL's GETDATE(): the local date and time.</summary>
    <SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class NowFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            ' This returns text to the second, which ParseDate reads back; Jet's Now() gives a
            ' date value, and T-SQL's GETDATE() also keeps milliseconds.
            Return DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
        End Function
    End Class

    <SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class GetDateFunction
        Inherits NowFunction
    End Class

    ''' <summary>Jet's CINT(x) (and T-SQL's CONVERT(INT, x), rewritten to it): x as a whole number.</summary>
    <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class CIntFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            ' The result is a Long with no range check; Jet's CINT raises an overflow outside
            ' -32768 to 32767.
            Return CLng(Math.Round(CDbl(args(0)), MidpointRounding.ToEven))
        End Function
    End Class

End Namespace
