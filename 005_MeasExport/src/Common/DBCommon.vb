' Wraps a single OleDb connection to either a password-protected Jet/Access file or a SQL Server
' source, chosen from setting values or from a path given through SetMdb. Callers connect first,
' then run queries and updates through the shared connection, optionally between BeginTransaction
' and CommitTransaction or RollbackTransaction. Every command is bound to the pending transaction
' field, so statements issued between those calls join it. A failed update rolls back any open
' transaction before rethrowing. Shared helpers build a SQL Server connection string and parse its
' parts back out, relying on the exact separators that builder writes.
Option Explicit On

Imports System.Data
Imports System.Data.OleDb

Namespace Common
Public Class DBCommon

    ''' <summary>
    ''' The one connection used by every instance method; it is created lazily and reused after
    ''' Disconnect, and reset to Nothing only when ConnectAndCheck fails.
    ''' </summary>
    Dim _con As OleDbConnection = Nothing
    ''' <summary>
    ''' Pending transaction, passed to every command; Nothing means statements run without a
    ''' transaction.
    ''' </summary>
    Dim _trn As OleDbTransaction = Nothing
    ''' <summary>
    ''' Suffix appended to Jet connection strings so that password-protected files can be opened.
    ''' </summary>
    Const _PassWordString As String = ";User ID=Admin; Jet OLEDB:Database Password='<db-password>'"
    Const _strConnectString_Access As String = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False; Data Source="
    Private _DbType As String
    Private _Mdb As String        'MDBにパスワードがついている場合はパスを登録しておく

    ''' <summary>
    ''' Holds the connection string of the last ConnectAndCheck attempt, without the password suffix
    ''' in Access mode, so Connect's error message does not include it.
    ''' </summary>
    Dim strConnectString = ""
    ''' <summary>
    ''' Message of the most recent ConnectAndCheck failure; it is not cleared when a later attempt
    ''' succeeds.
    ''' </summary>
    Public ConnectErrMsg As String = ""
    ''' <summary>
    ''' Full string actually used by ConnectAndCheck, including the password suffix in Access mode;
    ''' Connect(path, flag) does not update it.
    ''' </summary>
    Dim _ConnectionString As String

    ''' <summary>
    ''' Tries ConnectAndCheck up to three times, sleeping two seconds after each failure, including
    ''' the last, so a total failure takes about six seconds before the exception is thrown.
    ''' </summary>
    Public Sub Connect()
        Dim ret As Boolean
        Dim intRetry As Integer
        intRetry = 0

        Do
            ret = ConnectAndCheck()
            If ret = True Then Exit Do
            System.Threading.Thread.Sleep(2000)
            intRetry = intRetry + 1
        Loop While intRetry <= 2

        If ret = False Then
            Throw New Exception("Unable to connect DB. ConnectString:" & strConnectString)
        End If
    End Sub

    ''' <summary>
    ''' Builds the connection string from the settings and opens the connection, returning False
    ''' instead of throwing so that Connect can retry.
    ''' </summary>
    Private Function ConnectAndCheck() As Boolean
        Dim strMdb As String = ""
        Dim strDbKind As String
        Dim iii As Integer
        Try
            If _con Is Nothing Then
                _con = New OleDbConnection
            End If
            strDbKind = XML.GetValueBySettingConfig("dataSources", "DBKind")
            strConnectString = XML.GetValueBySettingConfig("dataSources", "connectionString")
            ' A path set through SetMdb forces Access mode even when the DBKind setting says
            ' otherwise; an unset _Mdb compares equal to String.Empty in VB, so Nothing counts as
            ' no path.
            If strDbKind.ToUpper = "ACCESS" OrElse _
                Not _Mdb = String.Empty Then
                '  MdbMode
                _DbType = "ACCESS"

                ' When forced by SetMdb, the configured connection string is replaced by the Jet
                ' provider prefix, so the SetMdb path is appended to "Data Source=".
                If Not strDbKind.ToUpper = "ACCESS" Then
                    strMdb = _Mdb
                    strConnectString = _strConnectString_Access
                Else
                    ' In Access mode the configured connectionString serves as the prefix, and
                    ' dbPath is appended unless SetMdb supplied a non-empty path.
                    strMdb = XML.GetValueBySettingConfig("dataSources", "dbPath")
                    If Not _Mdb Is Nothing Then
                        If Not _Mdb = String.Empty Then
                            strMdb = _Mdb
                        End If
                    End If
                End If

                strConnectString += strMdb

                With _con
                    .ConnectionString = strConnectString & _PassWordString
                    iii = .ConnectionTimeout
                End With
                _ConnectionString = strConnectString & _PassWordString
            Else
                ' Any DBKind other than ACCESS, with no SetMdb path, uses the configured string
                ' unchanged.
                _DbType = "SQLSERVER"
                _con.ConnectionString = strConnectString
                _ConnectionString = strConnectString
            End If
            _con.Open()
            ConnectAndCheck = True
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("ConnectAndCheck ex.Message:" & ex.Message)
            ConnectErrMsg = ex.Message
            ' Dropping the failed connection makes the next attempt start from a new
            ' OleDbConnection.
            _con = Nothing
            ConnectAndCheck = False
        End Try
    End Function


    ''' <summary>
    ''' Takes a full connection string, not just a path, and returns False if it opens without the
    ''' password, True if it only opens with the password suffix, and False if it opens neither way.
    ''' </summary>
    Public Shared Function ChekcPasswordDB(ByVal prmDbPath As String) As Boolean
        Dim flg As Boolean = False

        'パスワードなしで開けるか？
        '開ければfalse
        Using conCheck As New OleDbConnection
            conCheck.ConnectionString = prmDbPath

            If IsOpen(conCheck) = True Then
                Return False
            End If

            'パスワードありで開けるか？
            conCheck.ConnectionString = prmDbPath + DBCommon._PassWordString
            If IsOpen(conCheck) = True Then
                flg = True
                Return flg
            End If
        End Using

        Return flg
    End Function

    ''' <summary>
    ''' Leaves the connection open on success; the caller's Using block closes it. Failures are
    ''' logged and reported as False.
    ''' </summary>
    Private Shared Function IsOpen(ByVal prmConn As OleDbConnection) As Boolean
        Try
            prmConn.Open()
            Return True
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("IsOpen ex.Message:" & ex.Message)
            Return False
        End Try
    End Function

    Public Shared Function GetPassWordString() As String
        Return _PassWordString
    End Function

    Public Function GetConnectionString() As String
        Return _ConnectionString
    End Function

    ''' <summary>
    ''' Opens an Access file directly with the Jet provider, without retries. The password suffix is
    ''' added only when IsKarteDb is False. The local strConnectString hides the field, so neither
    ''' the field nor _ConnectionString changes here.
    ''' </summary>
    Public Sub Connect(ByVal prmDbPath As String, ByVal IsKarteDb As Boolean)
        Dim strConnectString = ""
        Dim strMdb_Temp As String
        strMdb_Temp = prmDbPath
        Try
            If _con Is Nothing Then
                _con = New OleDbConnection
            End If

            strConnectString = _strConnectString_Access
            strConnectString = strConnectString & strMdb_Temp
            strConnectString = strConnectString
            If IsKarteDb = False Then
                strConnectString = strConnectString & _PassWordString
            End If

            _con.ConnectionString = strConnectString

            _con.Open()

        Catch ex As Exception
            Call Log.Output_LocalLogMsg("Connect ex.Message:" & ex.Message)
            Throw New Exception("Connect Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The SQL Server case returns True without trying to connect.
    ''' </summary>
    Public Shared Function IsExsist() As Boolean
        Dim DBPath As String = ""
        Dim DBKind As String
        Dim result As Boolean = False

        DBKind = XML.GetValueBySettingConfig("dataSources", "DBKind")

        ' This comparison ignores case, like the one in ConnectAndCheck. Any other value is
        ' treated as Access and checked as a file.
        If String.Equals(DBKind, "SQLServer", StringComparison.OrdinalIgnoreCase) Then
            '  SQlServerの場合はOK
            Return True
        End If

        '   Access DBの場合は、ファイルの存在を確認する

        DBPath = XML.GetValueBySettingConfig("dataSources", "dbPath")
        ' File.Exists returns False for an empty or missing dbPath value, so that case reads as
        ' not existing.
        If System.IO.File.Exists(DBPath) = True Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Closes the connection but keeps the object, so a later Connect reuses it; the transaction
    ''' field is left as it is.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If Not IsNothing(_con) Then _con.Close()
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("Disconnect ex.Message:" & ex.Message)
            Throw New Exception("Disconnect Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs inside the pending transaction, if any, since OleDb requires a command's transaction to
    ''' match the one open on its connection. On error it shows a message box and rethrows, so
    ''' callers never receive a partial table.
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String) As DataTable
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable

        Try
            cmd = New OleDbCommand(sql, _con, _trn)
            da = New OleDbDataAdapter(cmd)

            da.Fill(dt)

            da.Dispose()
            cmd.Dispose()

            Return dt
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("GetDataTable ex.Message:" & ex.Message)
            MsgBox("Data import error:GetDataTable")
            Throw
        End Try
    End Function

    Public Function GetDataSet(ByVal sql As String) As DataSet
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As New DataSet

        Try
            cmd = New OleDbCommand(sql, _con, _trn)
            da = New OleDbDataAdapter(cmd)

            da.Fill(ds)

            da.Dispose()
            cmd.Dispose()

            Return ds
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("GetDataSet ex.Message:" & ex.Message)
            MsgBox("Data import error:GetDataSet")
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True on success and never returns False; any failure rethrows after rolling back and
    ''' clearing the open transaction. If the rollback itself fails, its wrapped exception is thrown
    ''' instead, and no message box appears.
    ''' </summary>
    Public Function ExecuteSQL(ByVal sql As String) As Boolean
        Dim cmd As OleDbCommand

        Try
            cmd = New OleDbCommand(sql, _con, _trn)
            cmd.ExecuteNonQuery()
            cmd.Dispose()

            Return True
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("ExecuteSQL ex.Message:" & ex.Message)
            '  トランザクション処理中なら、ロールバックにて解放する。
            RollbackTransaction()
            MsgBox("Data update error:ExecuteSQL" & ex.Message & ControlChars.CrLf & sql)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' データテーブル取得（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal prms As Object()) As DataTable
        ' OleDb ignores parameter names, so the values bind to the ? placeholders strictly in
        ' array order; for example, "WHERE id = ? AND kind = ?" with {5, "A"} binds 5 to id.
        Dim dt As New DataTable

        Try
            Using cmd As New OleDbCommand(sql, _con, _trn)
                For Each prm As Object In prms
                    cmd.Parameters.AddWithValue("?", prm)
                Next
                Using da As New OleDbDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using

            Return dt
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("GetDataTable ex.Message:" & ex.Message)
            MsgBox("Data import error:GetDataTable")
            Throw
        End Try
    End Function

    ''' <summary>
    ''' sql文の実行（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function ExecuteSQL(ByVal sql As String, ByVal prms As Object()) As Boolean
        Try
            Using cmd As New OleDbCommand(sql, _con, _trn)
                For Each prm As Object In prms
                    cmd.Parameters.AddWithValue("?", prm)
                Next
                cmd.ExecuteNonQuery()
            End Using

            Return True
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("ExecuteSQL ex.Message:" & ex.Message)
            '  トランザクション処理中なら、ロールバックにて解放する。
            RollbackTransaction()
            MsgBox("Data update error:ExecuteSQL" & ex.Message & ControlChars.CrLf & sql)
            Throw
        End Try
    End Function

    Public Sub BeginTransaction()
        Try
            ' Needs an open connection, and it replaces any transaction already held in _trn.
            _trn = _con.BeginTransaction()
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("BeginTransaction ex.Message:" & ex.Message)
            Throw New Exception("BeginTransaction Error", ex)
        End Try
    End Sub

    Public Sub CommitTransaction()
        Try
            If _trn IsNot Nothing Then _trn.Commit()
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("CommitTransaction ex.Message:" & ex.Message)
            Throw New Exception("CommitTransaction Error", ex)
        Finally
            ' Cleared even when Commit throws, so later statements run outside any transaction.
            _trn = Nothing
        End Try
    End Sub

    Public Sub RollbackTransaction()
        Try
            If _trn IsNot Nothing Then _trn.Rollback()
        Catch ex As Exception
            Call Log.Output_LocalLogMsg("RollbackTransaction ex.Message:" & ex.Message)
            Throw New Exception("RollbackTransaction Error", ex)
        Finally
            ' Cleared in every case, which lets ExecuteSQL call this safely whether or not a
            ' transaction is open.
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Doubles single quotes for embedding text in a quoted SQL literal; for example, O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Public Function CVS(ByVal value As String) As String
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Takes the text between "Data Source=" and "; Database=", which matches the layout written by
    ''' GetSqlServerConnectionString; for "Provider=SQLOLEDB; Data Source=srv; Database=db; User
    ''' ID=u; Password=p;" it returns "srv". If a marker is absent, IndexOf gives -1 and Substring
    ''' throws.
    ''' </summary>
    Public Shared Function GetServerName(ByVal prmConnectionString As String) As String
        Dim servName As String = ""    'サーバ名

        Dim servNameStart As Integer
        Dim servNameEnd As Integer

        Dim strLeft As String = "Data Source="

        servNameStart = prmConnectionString.IndexOf(strLeft)
        servNameEnd = prmConnectionString.IndexOf("; Database=")

        servName = prmConnectionString.Substring(servNameStart + strLeft.Length, servNameEnd - (servNameStart + strLeft.Length))

        Return servName
    End Function

    ''' <summary>
    ''' Takes the text between "; Database=" and "; User ID="; in the example string above it
    ''' returns "db".
    ''' </summary>
    Public Shared Function GetDbName(ByVal prmConnectionString As String) As String
        Dim dbName As String = ""    'DB名

        Dim dbNameStart As Integer
        Dim dbNameEnd As Integer

        Dim strLeft As String = "; Database="

        dbNameStart = prmConnectionString.IndexOf(strLeft)
        dbNameEnd = prmConnectionString.IndexOf("; User ID=")

        dbName = prmConnectionString.Substring(dbNameStart + strLeft.Length, dbNameEnd - (dbNameStart + strLeft.Length))

        Return dbName
    End Function

    ''' <summary>
    ''' Takes the text between "; User ID=" and "; Password="; in the example string above it
    ''' returns "u".
    ''' </summary>
    Public Shared Function GetUserName(ByVal prmConnectionString As String) As String
        Dim userName As String = ""    'ユーザー名

        Dim userNameStart As Integer
        Dim userNameEnd As Integer

        Dim strLeft As String = "; User ID="

        userNameStart = prmConnectionString.IndexOf(strLeft)
        userNameEnd = prmConnectionString.IndexOf("; Password=")

        userName = prmConnectionString.Substring(userNameStart + strLeft.Length, userNameEnd - (userNameStart + strLeft.Length))

        Return userName
    End Function


    ''' <summary>
    ''' Ends at the last semicolon, so the trailing ";" written by GetSqlServerConnectionString is
    ''' excluded; "...; Password=p;" gives "p". The result is typed as Object because no return type
    ''' is declared.
    ''' </summary>
    Public Shared Function GetPassword(ByVal prmConnectionString As String)
        Dim password As String = ""    'パスワード

        Dim passwordStart As Integer
        Dim passwordEnd As Integer

        Dim strLeft As String = "; Password="

        passwordStart = prmConnectionString.IndexOf(strLeft)
        passwordEnd = prmConnectionString.LastIndexOf(";")

        password = prmConnectionString.Substring(passwordStart + strLeft.Length, passwordEnd - (passwordStart + strLeft.Length))

        Return password
    End Function

    Public Shared Function GetSqlServerConnectionString(ByVal prmServerName As String, _
                          ByVal prmDbName As String, _
                          ByVal prmUser As String, _
                          ByVal prmPass As String) As String
        Dim connectionString As String = ""    '接続文字列

        ' The "; " separators written here are exactly the markers the Get* parsers search for, so
        ' strings from elsewhere may not parse.
        connectionString = "Provider=SQLOLEDB; Data Source=" & _
                             prmServerName & "; Database=" & _
                             prmDbName & "; User ID=" & _
                             prmUser & "; Password=" & _
                             prmPass & ";"

        Return connectionString
    End Function

    ''' <summary>
    ''' Returns only the provider prefix, ending in "Data Source="; the caller appends the file
    ''' path, and the password suffix if needed.
    ''' </summary>
    Public Shared Function GetMdbConnectionString() As String
        Return _strConnectString_Access
    End Function

    ''' <summary>
    ''' A lookup error returns False, the same result as a missing table.
    ''' </summary>
    Public Function IsExistsTable(ByVal prmTableName As String) As Boolean
        Dim flg As Boolean = False
        Try
            ' The restriction array is catalog, schema, table name, table type; "TABLE" leaves out
            ' views and system tables.
            Dim dt As DataTable = _con.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1
                ' The name comparison is exact and case-sensitive.
                If dt.Rows(i)("TABLE_NAME").ToString = prmTableName Then
                    flg = True
                    Exit For
                End If
            Next

            Return flg

        Catch ex As Exception
            Call Log.Output_LocalLogMsg("IsExistsTable ex.Message:" & ex.Message)
            Return False
        End Try
    End Function

    Public Function isExistPrimaryKey(ByVal prmTableName As String) As Boolean
        Dim flg As Boolean = False
        Try
            ' The third restriction limits the key list to this table; any returned row means at
            ' least one primary-key column exists.
            Dim dt As DataTable = _con.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, prmTableName})

            If dt.Rows.Count > 0 Then
                flg = True
            End If

            Return flg

        Catch ex As Exception
            Call Log.Output_LocalLogMsg("isExistPrimaryKey ex.Message:" & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Takes effect only on the next Connect, and a non-empty path switches ConnectAndCheck to
    ''' Access mode regardless of DBKind.
    ''' </summary>
    Public Sub SetMdb(ByVal strMdb As String)
        _Mdb = strMdb
    End Sub
End Class
End Namespace
