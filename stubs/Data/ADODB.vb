' Stand-in for the ADODB COM library (Microsoft ActiveX Data Objects), which 002_ExSMBG2 reaches its Access /
' SQL Server database through: there is no COM here. The types and members 002 calls, over the same SQLite
' stand-in as System.Data.OleDb (stubs/Data/OleDb.vb): a recordset holds the rows of its query.
Imports System.Data.OleDb

Namespace Global.ADODB

    Friend Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Friend Enum SchemaEnum
        adSchemaColumns = 4
        adSchemaTables = 20
        adSchemaPrimaryKeys = 28
    End Enum

    Friend NotInheritable Class [Property]
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>The provider properties of a connection, by name or by position.</summary>
    Friend NotInheritable Class Properties
        Private ReadOnly _items As New List(Of [Property])

        Friend Sub New(ByVal ParamArray names As String())
            For Each name As String In names
                _items.Add(New [Property] With {.Name = name})
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As [Property]
            Get
                If TypeOf index Is String Then
                    Dim found As [Property] = _items.Find(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                    Return found
                End If
                Return _items(CInt(index))
            End Get
        End Property
    End Class

    Friend NotInheritable Class Connection
        Private ReadOnly _con As New OleDbConnection
        Private _transaction As OleDbTransaction

        ''' <summary>
        ''' Only this one provider property exists here, and a value set on it is stored but never
        ''' reaches SQLite; ADO lists every property of the provider and passes a set value on to
        ''' it.
        ''' </summary>
        Public ReadOnly Property Properties As New Properties("Jet OLEDB:Max Locks Per File")

        Public Property ConnectionString As String
            Get
                Return _con.ConnectionString
            End Get
            Set(value As String)
                _con.ConnectionString = value
            End Set
        End Property

        Public Property ConnectionTimeout As Integer
            Get
                Return _con.ConnectionTimeout
            End Get
            Set(value As Integer)
                _con.ConnectionTimeout = value
            End Set
        End Property

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(_con.State = ConnectionState.Open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public Sub Open()
            _con.Open()
        End Sub

        Public Sub Close()
            _con.Close()
        End Sub

        ''' <summary>Runs the SQL; a query's rows come back in the recordset.</summary>
        Public Function Execute(ByVal sql As String) As Recordset
            Return Execute(sql, Nothing)
        End Function

        ''' <summary>The same, with values bound to the "?" markers in order (Command.Execute).</summary>
        Friend Function Execute(ByVal sql As String, ByVal values As Object()) As Recordset
            Dim table As New DataTable
            Dim cmd As New OleDbCommand(sql, _con, _transaction)
            For Each value As Object In If(values, New Object() {})
                cmd.Parameters.Add(New OleDbParameter("?", value))
            Next
            Using adapter As New OleDbDataAdapter(cmd)
                adapter.Fill(table)
            End Using
            ' The recordset comes back open even for a statement that returns no rows; ADO returns
            ' a closed recordset in that case.
            Return New Recordset(table)
        End Function

        Public Function OpenSchema(ByVal schema As SchemaEnum) As Recordset
            Select Case schema
                Case SchemaEnum.adSchemaTables
                    Return New Recordset(_con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing))
                Case SchemaEnum.adSchemaColumns
                    Return New Recordset(_con.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, Nothing))
                ' Any other schema gets the primary-key rowset here, while ADO answers each
                ' SchemaEnum value with its own rowset.
                Case Else
                    Return New Recordset(_con.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, Nothing))
            End Select
        End Function

        Public Function BeginTrans() As Integer
            _transaction = _con.BeginTransaction()
            Return 1
        End Function

        Public Sub CommitTrans()
            _transaction.Commit()
            _transaction = Nothing
        End Sub

        Public Sub RollbackTrans()
            _transaction.Rollback()
            _transaction = Nothing
        End Sub
    End Class

    ''' <summary>A command on a connection; Execute takes the values of its "?" parameters as an array.</summary>
    Friend NotInheritable Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String

        ''' <summary>
        ''' RecordsAffected is never set in this stub; ADO stores the number of affected records in
        ''' it.
        ''' </summary>
        Public Function Execute(ByRef RecordsAffected As Object, ByRef Parameters As Object) As Recordset
            Return ActiveConnection.Execute(CommandText, CType(Parameters, Object()))
        End Function
    End Class

    Friend NotInheritable Class Field
        Private ReadOnly _owner As Recordset
        Private ReadOnly _column As DataColumn

        Friend Sub New(ByVal owner As Recordset, ByVal column As DataColumn)
            _owner = owner
            _column = column
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _column.ColumnName
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return _owner.Current(_column)
            End Get
        End Property
    End Class

    Friend NotInheritable Class Fields
        Private ReadOnly _owner As Recordset

        Friend Sub New(ByVal owner As Recordset)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _owner.Table.Columns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Dim column As DataColumn = If(TypeOf index Is String, _owner.Table.Columns(CStr(index)), _owner.Table.Columns(CInt(index)))
                If column Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(_owner, column)
            End Get
        End Property
    End Class

    ''' <summary>A forward-only recordset over the rows its query returned.</summary>
    Friend NotInheritable Class Recordset
        Private _position As Integer
        Private _open As Boolean

        ''' <summary>A recordset not opened yet (State closed).</summary>
        Public Sub New()
            Table = New DataTable
        End Sub

        Friend Sub New(ByVal table As DataTable)
            Me.Table = table
            _open = True
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(_open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Friend Property Table As DataTable

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _position >= Table.Rows.Count
            End Get
        End Property

        Friend ReadOnly Property Current(ByVal column As DataColumn) As Object
            Get
                If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Return Table.Rows(_position)(column)
            End Get
        End Property

        Public Sub MoveNext()
            ' Moving past the end only raises the position here; ADO raises an error when MoveNext
            ' is called while EOF is already true.
            _position += 1
        End Sub

        Public Sub Close()
            ' Closing only changes State, so Fields and MoveNext still work on the rows afterward;
            ' ADO refuses any such operation on a closed recordset.
            _open = False
        End Sub

        ''' <summary>OleDbDataAdapter.Fill(table, recordset): the remaining rows, columns added as needed.</summary>
        Friend Function CopyTo(ByVal target As DataTable) As Integer
            For Each column As DataColumn In Table.Columns
                If Not target.Columns.Contains(column.ColumnName) Then target.Columns.Add(column.ColumnName, column.DataType)
            Next
            Dim count As Integer = 0
            Do While Not EOF
                Dim row As DataRow = target.NewRow()
                For Each column As DataColumn In Table.Columns
                    row(column.ColumnName) = Table.Rows(_position)(column)
                Next
                target.Rows.Add(row)
                count += 1
                MoveNext()
            Loop
            target.AcceptChanges()
            Return count
        End Function
    End Class

End Namespace
