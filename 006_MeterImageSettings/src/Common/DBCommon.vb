' Wraps one OleDb connection and an optional transaction so SQL can run against an Access database
' file or against a connection string taken from the settings file. A caller opens the connection
' with one of the Connect overloads and may call BeginTransaction. It then runs GetDataTable,
' GetDataSet or ExecuteSQL, which all bind their commands to the shared connection and the current
' transaction. It finishes with CommitTransaction or RollbackTransaction, then Disconnect. Shared
' helpers build Jet and SQL Server connection strings, read fields back out of the SQL Server
' form, test whether a database needs the password suffix, and check that the configured database
' exists.
Imports System.Data.OleDb

Namespace Common
Public Class DBCommon

#Region " Member Variables "

    ''' <summary> OleDbConnection </summary>
    Private _con As OleDbConnection = Nothing

    ''' <summary> OleDbトランザクション </summary>
    Private _trn As OleDbTransaction = Nothing

    ''' <summary>
    ''' Suffix appended to Jet connection strings to supply the Admin user and the database
    ''' password; ChekcPasswordDB, the Access branch of Connect and the two-argument Connect add it,
    ''' and GetPassWordString hands it to other code.
    ''' </summary>
    Private Const _PassWordString = ";User ID=Admin; Jet " & _
                                    "OLEDB:Database Password='DB_PASSWORD'"

    ''' <summary>
    ''' Connection string last built by the parameterless Connect; GetConnectionString reads it and
    ''' that method's error message quotes it. The two-argument Connect leaves it unchanged.
    ''' </summary>
    Private _ConnectionString As String

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' DB接続を行います。
    ''' </summary>
    Public Sub Connect()
        Dim connectionString As String = ""
        Dim prmPath As String = ""
        Dim dbKind As String
        Try
            ' One connection object is kept for the life of the instance; repeated calls reuse it
            ' and only replace its connection string.
            If _con Is Nothing Then
                _con = New OleDbConnection
            End If
            dbKind = XML.GetValueBySettingConfig("dataSources", "DBKind")
            connectionString = XML.GetValueBySettingConfig("dataSources", "connectionString")
            ' For ACCESS in any case, the dbPath value is concatenated directly after
            ' connectionString, so that setting must end with the Data Source= key, and the
            ' password suffix follows. Any other kind uses connectionString unchanged.
            If dbKind.ToUpper = "ACCESS" Then
                prmPath = XML.GetValueBySettingConfig("dataSources", "dbPath")
                connectionString += prmPath
                _con.ConnectionString = connectionString & _PassWordString

                _ConnectionString = connectionString & _PassWordString
            Else
                _con.ConnectionString = connectionString

                'パスワードはすでに含まれている。
                _ConnectionString = connectionString
            End If

            _con.Open()

        Catch ee As Exception
            ' If the failure comes before _ConnectionString is assigned, for example while reading
            ' settings, the message carries the value from an earlier call, or nothing on the
            ' first call.
            Throw New Exception("DB " & ee.Message & "：" & _ConnectionString, ee)
        End Try
    End Sub
    ''' <summary>
    ''' Takes a complete connection string despite the parameter name. It returns False when the
    ''' string opens as given, True when it opens only after the password suffix is appended, and
    ''' False when neither works. The Using block disposes the probe connection on every return
    ''' path.
    ''' </summary>
    Public Shared Function ChekcPasswordDB(ByVal prmDbPath As String) As Boolean
        Dim str As Boolean = False
        Using _con As New OleDbConnection
            _con.ConnectionString = prmDbPath
            '通常で接続できればパスワードは判定上不要 
            If IsOpen(_con) = True Then
                Return False
            End If

            _con.ConnectionString = prmDbPath & DBCommon._PassWordString
            If IsOpen(_con) = True Then
                str = True
                Return str
            End If
        End Using
        Return str
    End Function

    ''' <summary>
    ''' Any exception from Open counts as failure; a successful open leaves the connection open for
    ''' the caller to close or dispose.
    ''' </summary>
    Private Shared Function IsOpen(ByVal prmConn As OleDbConnection) As Boolean
        Try
            prmConn.Open()
            Return True
        Catch ex As Exception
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
    ''' Opens an Access file through Jet 4.0 using prmDbPath directly instead of the settings file.
    ''' When IsKarteDb is True the password suffix is left off, so that database must open without
    ''' one. _ConnectionString is not updated here, so GetConnectionString keeps returning what the
    ''' parameterless Connect last built.
    ''' </summary>
    Public Sub Connect(ByVal prmDbPath As String, ByVal IsKarteDb As Boolean)
        Dim connectionString As String = ""
        Dim prmPath As String = prmDbPath
        Try
            If _con Is Nothing Then
                _con = New OleDbConnection
            End If

            '確保したバージョンはMicrosoft Ace OLE DB はバージョン Jet OLEDBの為別バージョンの判定は必要なし
            connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                               "Persist Security Info=False; Data Source="
            connectionString += prmPath
            connectionString = connectionString


            If IsKarteDb = False Then
                connectionString += _PassWordString
            End If
            _con.ConnectionString = connectionString
            _con.Open()
        Catch ex As Exception
            '失敗した場合
            Throw New Exception("Connect Error", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reports whether the configured database can be used: always True for SQL Server, otherwise
    ''' True only when the dbPath setting names an existing file.
    ''' </summary>
    Public Shared Function IsExsist() As Boolean
        Dim bl As Boolean = False

        Dim DBKind As String = XML.GetValueBySettingConfig("dataSources", "DBKind")
        ' SQL Server has no file to look for, so it always counts as present. The match ignores
        ' case, like the ToUpper check in Connect.
        If String.Equals(DBKind, "SQLServer", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        Dim prmPath As String = ""

        prmPath = XML.GetValueBySettingConfig("dataSources", "dbPath")

        If System.IO.File.Exists(prmPath) Then bl = True
        Return bl
    End Function
    ''' <summary>
    ''' DB切断を行います。
    ''' </summary>
    Public Sub Disconnect()
        Try
            ' Only closes; the connection object stays assigned, so a later Connect reuses it with
            ' a fresh connection string.
            _con.Close()
        Catch ex As Exception
            Throw New Exception("Disconnect Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' データセットの作成を行います。
    ''' </summary>
    ''' <param name="sql">SQL文</param>
    ''' <returns>HITしたデータセット</returns>
    Public Function GetDataTable(ByVal sql As String) As DataTable


        Dim dt As New DataTable

        Try
            ' Passing _trn enlists the query in the transaction started by BeginTransaction, which
            ' OleDb requires while one is pending on the connection; when _trn is Nothing the
            ' command runs outside any transaction.
            Dim ocmd As New OleDbCommand(sql, _con, _trn)
            'データアダプタを作成する
            Dim oa As New OleDbDataAdapter(ocmd)
            'データセットへ読込
            oa.Fill(dt)
            '破棄
            oa.Dispose()
            ocmd.Dispose()
        Catch ex As Exception
            ' The user sees a message box, then the original exception is rethrown unchanged, so
            ' the caller still gets its type and stack.
            MsgBox("データ読込エラー：GetDataTable")
            Throw
        End Try

        Return dt
    End Function

    Public Function GetDataSet(ByVal sql As String) As DataSet
        Dim ds As New DataSet
        Try
            ' Same path as GetDataTable, but Fill writes into a DataSet, adding one table per
            ' result set the command returns.
            Dim ocmd As New OleDbCommand(sql, _con, _trn)
            'データアダプタを作成する
            Dim oa As New OleDbDataAdapter(ocmd)
            'データセットへ読込
            oa.Fill(ds)
            '破棄
            oa.Dispose()
            ocmd.Dispose()
        Catch ex As Exception
            MsgBox("データ読込エラー：GetDataSet")
            Throw
        End Try

        Return ds

    End Function


    ''' <summary>
    ''' SQLを実行します。
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <returns>実行結果を返す</returns>
    Public Function ExecuteSQL(ByVal sql As String) As Boolean

        Try
            ' Runs within the current transaction like the query methods. When it returns, the
            ' result is always True; failures come back as exceptions instead of False.
            Dim ocmd As New OleDbCommand(sql, _con, _trn)

            'コマンドの実行（更新系）
            ocmd.ExecuteNonQuery()

            '破棄
            ocmd.Dispose()

            Return True
        Catch ex As Exception
            'エラーメッセージをはく
            RollbackTransaction()
            ' When a transaction is open, RollbackTransaction has already undone all of it and
            ' cleared _trn before this message. Earlier statements in it are lost too, and a
            ' caller's later CommitTransaction finds nothing to commit.
            MsgBox("データ更新エラー：ExecuteSQL" & ex.Message & vbCrLf & sql)

            Throw
        End Try

    End Function

    ''' <summary>
    ''' トランザクションの開始を宣言します。
    ''' </summary>
    Public Sub BeginTransaction()
        Try
            ' Only one transaction is tracked; the query and update methods attach this handle to
            ' their commands.
            _trn = _con.BeginTransaction()
        Catch ex As Exception
            Throw New Exception("BeginTransaction Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' コミットを行います。
    ''' </summary>
    Public Sub CommitTransaction()
        Try
            ' With no transaction pending this does nothing. The Finally block clears _trn even if
            ' Commit throws, so a failed commit cannot be retried or rolled back through this
            ' object.
            If Not _trn Is Nothing Then
                _trn.Commit()
            End If
        Catch ex As Exception
            Throw New Exception("CommitTransaction Error", ex)
        Finally
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' ロールバックを行います。
    ''' </summary>
    Public Sub RollbackTransaction()
        Try
            ' With no transaction pending this does nothing, which lets ExecuteSQL call it
            ' unconditionally; _trn is cleared whatever the outcome.
            If Not _trn Is Nothing Then
                _trn.Rollback()
            End If
        Catch ex As Exception
            Throw New Exception("RollbackTransaction Error", ex)
        Finally
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' SQLのシングルクォート対応を行います。
    ''' </summary>
    ''' <param name="value">変換する文字列</param>
    ''' <returns>変換後の文字列</returns>
    Public Function CVS(ByVal value As String) As String
        ' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. it's
        ' becomes it''s; a Nothing value throws.
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Expects the layout from GetSqlServerConnectionString. For "Provider=SQLOLEDB; Data
    ''' Source=SRV; Database=DB1; User ID=u; Password=p;", Data Source= is found at 19, so the value
    ''' starts at 31, and "; Database=" at 34 gives length 3 and the result SRV. If either marker is
    ''' absent, IndexOf returns -1 and Substring throws.
    ''' </summary>
    Public Shared Function GetServerName(ByVal prmConnectionString As String) As String
        Dim find_First As Integer
        Dim find_Last As Integer
        Dim str As String = ""
        Dim find As String = "Data Source="

        find_First = prmConnectionString.IndexOf(find)
        find_Last = prmConnectionString.IndexOf("; Database=")
        str = prmConnectionString.Substring( _
                find_First + find.Length, find_Last - (find_First + find.Length))
        Return str
    End Function

    ''' <summary>
    ''' Reads between "; Database=" and "; User ID=" in the same layout; for the example above it
    ''' returns DB1.
    ''' </summary>
    Public Shared Function GetDbName(ByVal prmConnectionString As String) As String
        Dim find_First As Integer
        Dim find_Last As Integer
        Dim str As String = ""
        Dim find As String = "; Database="

        find_First = prmConnectionString.IndexOf(find)
        find_Last = prmConnectionString.IndexOf("; User ID=")


        str = prmConnectionString.Substring( _
                find_First + find.Length, find_Last - (find_First + find.Length))
        Return str
    End Function

    ''' <summary>
    ''' Reads between "; User ID=" and "; Password="; for the example above it returns u.
    ''' </summary>
    Public Shared Function GetUserName(ByVal prmConnectionString As String) As String
        Dim find_First As Integer
        Dim find_Last As Integer
        Dim str As String = ""
        Dim find As String = "; User ID="

        find_First = prmConnectionString.IndexOf(find)
        find_Last = prmConnectionString.IndexOf("; Password=")


        str = prmConnectionString.Substring( _
                find_First + find.Length, find_Last - (find_First + find.Length))
        Return str
    End Function

    ''' <summary>
    ''' The end is the last semicolon, so this relies on the trailing semicolon that
    ''' GetSqlServerConnectionString adds; for the example it returns p. The return type is
    ''' undeclared, so callers receive an Object holding the string.
    ''' </summary>
    Public Shared Function GetPassword(ByVal prmConnectionString As String)
        Dim find_First As Integer
        Dim find_Last As Integer
        Dim str As String = ""
        Dim find As String = "; Password="

        find_First = prmConnectionString.IndexOf(find)
        find_Last = prmConnectionString.LastIndexOf(";")


        str = prmConnectionString.Substring( _
                find_First + find.Length, find_Last - (find_First + find.Length))
        Return str
    End Function

    ''' <summary>
    ''' Builds the layout the four Get helpers parse. Values are inserted as given, so a semicolon
    ''' inside any of them shifts what those helpers extract.
    ''' </summary>
    Public Shared Function GetSqlServerConnectionString(ByVal prmServerName As String, ByVal prmDbName As String, ByVal prmUser As String, ByVal prmPass As String) As String
        Dim str As String = ""
        str = "Provider=SQLOLEDB; Data Source=" & prmServerName & _
              "; Database=" & prmDbName & "; User ID=" & prmUser & _
              "; Password=" & prmPass & ";"
        Return str
    End Function

    ''' <summary>
    ''' Returns only the Jet prefix ending with Data Source=, so the caller appends the file path
    ''' and, if needed, GetPassWordString.
    ''' </summary>
    Public Shared Function GetMdbConnectionString() As String
        Return _
        "Provider=Microsoft.Jet.OLEDB.4.0;" & _
        "Persist Security Info=False;　Data Source="
    End Function

    ''' <summary>
    ''' テーブル存在チェックを行います。
    ''' </summary>
    ''' <param name="prmTableName">チェック対象テーブル名</param>
    ''' <returns>テーブルが存在する場合は"True"を返す</returns>
    Public Function IsExistsTable(ByVal prmTableName As String) As Boolean
        Dim tbl As DataTable
        Dim retBln As Boolean = False

        Try
            ' The restriction array is catalog, schema, table name and type. Only the type is
            ' fixed, to TABLE, so views and system tables are excluded and the name match happens
            ' in the loop. Any error returns False, the same as a missing table.
            tbl = _con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, _
                                           New Object() {Nothing, Nothing, Nothing, "TABLE"})
            For i As Integer = 0 To tbl.Rows.Count - 1
                If tbl.Rows(i)("TABLE_NAME").ToString = prmTableName Then
                    retBln = True
                    Exit For
                End If
            Next
            Return retBln
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 主キー存在チェックを行います。
    ''' </summary>
    ''' <param name="prmTableName">対象テーブル名</param>
    ''' <returns>主キーが存在する場合"True"を返す</returns>
    Public Function isExistPrimaryKey(ByVal prmTableName As String) As Boolean
        Dim tbl As DataTable
        Dim retBln As Boolean = False

        Try
            ' Restricting the third slot to the table name returns one row per primary-key column,
            ' so any row means a key exists; errors also give False.
            tbl = _con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Primary_Keys, _
                                           New Object() {Nothing, Nothing, _
                                           prmTableName})
            If tbl.Rows.Count > 0 Then
                retBln = True
            End If
            Return retBln
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region


End Class
End Namespace
