' Stand-in for System.Data.OleDb (the Jet and SQLOLEDB providers), which Mono does not implement
' ("OleDb is not implemented") and whose databases can't be had here. The same type names, with the
' members the parts call, over SQLite through Mono.Data.Sqlite: the database file is the connection
' string's "Data Source" (a relative path is taken from the program's folder); the other keys
' (Provider, Jet password, SQL Server login) are not checked. Compiled into each part that sets
' UseDataStandIn (Directory.Build.props); a source type wins over the framework's of the same name.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class OleDbConnection
        Implements IDisposable

        Private _inner As SqliteConnection
        Private _transaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String = ""
        ''' <summary>
        ''' This property can be set here and is passed to SQLite as its default timeout; the
        ''' framework's OleDbConnection.ConnectionTimeout is read-only and comes from the connection
        ''' string.
        ''' </summary>
        Public Property ConnectionTimeout As Integer = 15

        Public ReadOnly Property State As ConnectionState
            Get
                If _inner Is Nothing Then Return ConnectionState.Closed
                Return _inner.State
            End Get
        End Property

        Friend ReadOnly Property Inner As SqliteConnection
            Get
                If State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
                Return _inner
            End Get
        End Property

        Friend ReadOnly Property CurrentTransaction As OleDbTransaction
            Get
                If _transaction IsNot Nothing AndAlso _transaction.IsDone Then _transaction = Nothing
                Return _transaction
            End Get
        End Property

        Public Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            _inner = SqliteDialect.Open(ConnectionString, ConnectionTimeout)
        End Sub

        Public Sub Close()
            If _inner IsNot Nothing Then
                _inner.Dispose()
                _inner = Nothing
            End If
            _transaction = Nothing
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            If CurrentTransaction IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection does not support parallel transactions.")
            _transaction = New OleDbTransaction(Me, Inner.BeginTransaction())
            Return _transaction
        End Function

        ''' <summary>Schema rowsets in the OLE DB column layout, read from SQLite's own catalogue.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Return SqliteDialect.SchemaTable(Inner, schema, restrictions)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Friend NotInheritable Class OleDbTransaction
        Implements IDisposable

        Private ReadOnly _inner As SqliteTransaction

        Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As SqliteTransaction)
            Me.Connection = connection
            _inner = inner
        End Sub

        Public ReadOnly Property Connection As OleDbConnection
        Friend Property IsDone As Boolean

        Friend ReadOnly Property Inner As SqliteTransaction
            Get
                Return _inner
            End Get
        End Property

        Public Sub Commit()
            _inner.Commit()
            IsDone = True
        End Sub

        Public Sub Rollback()
            _inner.Rollback()
            IsDone = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not IsDone Then Rollback()
        End Sub
    End Class

    Friend NotInheritable Class OleDbParameter
        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Property ParameterName As String = ""
        Public Property Value As Object
    End Class

    ''' <summary>OLE DB parameters are positional ("?"): they are bound in the order they were added.</summary>
    Friend NotInheritable Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Overloads Function Add(ByVal parameter As OleDbParameter) As OleDbParameter
            MyBase.Add(parameter)
            Return parameter
        End Function

        Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function
    End Class

    Friend NotInheritable Class OleDbCommand
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal sql As String)
            CommandText = sql
        End Sub

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            CommandText = sql
            Me.Connection = connection
        End Sub

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.New(sql, connection)
            Me.Transaction = transaction
        End Sub

        Public Property CommandText As String = ""
        Public Property CommandTimeout As Integer = 30
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteReader() As DbDataReader
            Return Build().ExecuteReader()
        End Function

        Friend Function Build() As SqliteCommand
            If Connection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            Dim cmd As SqliteCommand = Connection.Inner.CreateCommand()
            cmd.CommandText = SqliteDialect.Rewrite(CommandText, Connection.Inner)
            cmd.CommandTimeout = CommandTimeout
            ' A command with no transaction joins the connection's open one here; the framework's
            ' OleDbCommand throws InvalidOperationException when the connection has a pending
            ' local transaction that the command does not name.
            Dim trn As OleDbTransaction = If(Transaction, Connection.CurrentTransaction)
            If trn IsNot Nothing AndAlso Not trn.IsDone Then cmd.Transaction = trn.Inner
            For Each p As OleDbParameter In Parameters
                ' A parameter value of Nothing is bound as NULL here; the framework's OleDbCommand
                ' sends no value for it, so the provider reports a missing parameter.
                cmd.Parameters.Add(New SqliteParameter With {.Value = If(p.Value, DBNull.Value)})
            Next
            Return cmd
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend NotInheritable Class OleDbDataAdapter
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            SelectCommand = New OleDbCommand(sql, connection)
        End Sub

        Public Property SelectCommand As OleDbCommand

        Public Function Fill(ByVal table As DataTable) As Integer
            Using cmd As SqliteCommand = SelectCommand.Build(), reader As DbDataReader = cmd.ExecuteReader()
                Return SqliteDialect.Load(reader, table)
            End Using
        End Function

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim table As DataTable = If(dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
            Return Fill(table)
        End Function

        ''' <summary>Copies the rows of an ADODB recordset (002's DBCommonVer2).</summary>
        Public Function Fill(ByVal table As DataTable, ByVal recordset As Object) As Integer
            ' Only the stub's own Recordset is accepted, and only its remaining rows are read; the
            ' framework's overload takes an ADO Recordset COM object.
            Return CType(recordset, Global.ADODB.Recordset).CopyTo(table)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The schema rowsets the parts ask for.</summary>
    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Primary_Keys As New Guid("c8b522c5-5cf3-11ce-ade5-00aa0044773d")
    End Class

End Namespace
