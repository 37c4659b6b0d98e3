' Holds one OleDbConnection and at most one OleDbTransaction per instance, and runs SQL text
' through them against either a Jet (Access) file or a SQL Server database, chosen by the
' "dataSources" settings read via XML.GetValueBySettingConfig. A caller connects first with
' Connect, ConnectNew or Connect with a path, optionally after SetMdb. It may then call
' BeginTransaction and run GetDataTable, GetDataSet or ExecuteSQL, each of which attaches the
' current transaction. CommitTransaction or RollbackTransaction ends the transaction, and
' Disconnect or Dispose closes the connection. Shared helpers build and take apart SQL Server
' connection strings in one fixed layout.
Imports System.Data.OleDb

Namespace Common
  ''' <summary>
  '''   DBクラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class DBCommon
    Implements IDisposable

#Region "メンバー"
    ''' <summary>
    ''' The connect methods create this lazily and reuse it. ConnectAndCheck sets it back to Nothing
    ''' after a failed attempt, so the next attempt starts with a new object.
    ''' </summary>
    Private _con As OleDbConnection = Nothing
    ''' <summary>
    ''' Passed to every command the instance builds; Nothing means commands run outside a
    ''' transaction. CommitTransaction and RollbackTransaction always reset it to Nothing.
    ''' </summary>
    Private _trn As OleDbTransaction = Nothing
    ''' <summary>
    ''' Suffix appended after the Access file path, turning the bare Jet string into one that
    ''' carries a user and database password. ChekcPasswordDB tries a file with and without it.
    ''' </summary>
    Private Const _PassWordString As String = ";User ID=Admin; Jet OLEDB:Database Password='<DB_PASSWORD>'"
    ''' <summary>
    ''' The Jet prefix ends with "Data Source=", so appending a file path directly completes the
    ''' data source part.
    ''' </summary>
    Private Const _strConnectString_Access As String = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                       "Persist Security Info=False; " & _
                                                       "Data Source="
    ''' <summary>
    ''' Set by SetMdb; when it is non-empty, ConnectAndCheck connects to this file as Access,
    ''' whatever DBKind says.
    ''' </summary>
    Private _Mdb As String
    ''' <summary>
    ''' "ACCESS" or "SQLSERVER", set by Connect and ConnectAndCheck only; Connect with a path leaves
    ''' it unchanged.
    ''' </summary>
    Private _DbType As String
    ''' <summary>
    ''' Built by ConnectAndCheck and quoted in ConnectNew's failure message.
    ''' </summary>
    Private strConnectString = ""
    ''' <summary>
    ''' Message of the last failed ConnectAndCheck attempt, cleared at the start of every attempt.
    ''' </summary>
    Public ConnectErrMsg As String = ""
    ''' <summary>
    ''' Rows affected, as reported by ExecuteNonQuery in the last successful ExecuteSQL. A failed
    ''' call leaves the previous value in place.
    ''' </summary>
    Private _ExecuteSQLCount As Integer

    ''' <summary>
    ''' The full string last assigned by Connect or ConnectAndCheck. It stays empty until one of
    ''' them gets that far.
    ''' </summary>
    Private _ConnectionString As String
#End Region

#Region "関数"

    ''' <summary>
    '''   DB定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetMdb(ByVal strMdb As String)
      Me._Mdb = strMdb
    End Sub

    ''' <summary>
    '''   接続済みのデータベース種別を取得
    ''' </summary>
    ''' <returns>データベース種別</returns>
    ''' <remarks></remarks>
    Public Function GetDbType() As String
      Return Me._DbType
    End Function

    ''' <summary>
    '''   データベース種別による切り分けを追加(Access or SQLServer)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Connect()
      Dim strConnectionString As String = ""
      Dim dbPath As String = ""
      Try
        If _con Is Nothing Then
          _con = New OleDbConnection
        End If

        ' DBKind is compared case-insensitively. Any value other than ACCESS is treated as SQL
        ' Server, and its configured connectionString is used unchanged.
        Dim dbKind As String = XML.GetValueBySettingConfig("dataSources", "DBKind")
        strConnectionString = XML.GetValueBySettingConfig("dataSources", "connectionString")

        If dbKind.ToUpper = "ACCESS" Then
          _DbType = "ACCESS"
          dbPath = XML.GetValueBySettingConfig("dataSources", "dbPath")
          ' For Access, the configured connectionString is expected to end where a file path can
          ' follow, for example a Jet prefix ending in "Data Source=".
          strConnectionString += dbPath
          Me._con.ConnectionString = strConnectionString & _PassWordString

          _ConnectionString = strConnectionString & _PassWordString
        Else
          _DbType = "SQLSERVER"
          Me._con.ConnectionString = strConnectionString
          _ConnectionString = strConnectionString
        End If

        Me._con.Open()

      Catch ex As Exception
        ' If the failure happens before _ConnectionString is assigned, the message shows the value
        ' from an earlier call, or an empty string.
        Throw New Exception("DB " & ex.Message & ":" & _ConnectionString, ex)
      End Try
    End Sub

    ''' <summary>
    ''' Tries ConnectAndCheck up to three times, sleeping two seconds after each failure. Trace:
    ''' fail, sleep, count 1; fail, sleep, count 2; fail, sleep, count 3 &gt; 2, exit. That is about
    ''' six seconds before the exception.
    ''' </summary>
    Public Sub ConnectNew()
      Dim bln As Boolean
      Dim intCount As Integer = 0
      Do
        bln = ConnectAndCheck()
        If bln Then
          Exit Do
        End If
        System.Threading.Thread.Sleep(2000)
        intCount += 1
        If intCount > 2 Then
          Exit Do
        End If
      Loop Until bln

      If bln = False Then
        ' ConnectErrMsg still holds the reason for the last attempt's failure when this is thrown.
        Throw New Exception("Unable to connect DB." & vbCrLf & strConnectString)
      End If

    End Sub

    ''' <summary>
    '''   SQLサーバー用の接続を追加
    '''   データベース種別による切り分を追加(Access or SQLServer)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ConnectAndCheck() As Boolean
      ' Connects without throwing and reports success as a Boolean, which lets ConnectNew retry.
      Dim ret As Boolean
      Dim dbPath As String = ""
      ConnectErrMsg = ""
      Try
        If _con Is Nothing Then
          _con = New OleDbConnection
        End If

        Dim dbKind As String = XML.GetValueBySettingConfig("dataSources", "DBKind")

        '環境設定ファイルに指定されたDB設定がある場合
        strConnectString = XML.GetValueBySettingConfig("dataSources", "connectionString")
        ' A _Mdb left as Nothing compares equal to String.Empty under VB string rules. Without
        ' SetMdb, this branch is taken only when DBKind is ACCESS.
        If dbKind.ToUpper = "ACCESS" OrElse _Mdb <> String.Empty Then
          _DbType = "ACCESS"

          'クライアントが有効の場合
          If dbKind.ToUpper <> "ACCESS" Then
            ' DBKind is not ACCESS but SetMdb supplied a file. The built-in Jet prefix replaces
            ' the configured string, which would be a SQL Server string here.
            dbPath = _Mdb
            strConnectString = _strConnectString_Access
          Else
            ' The configured dbPath is the default; a non-empty _Mdb overrides it.
            dbPath = XML.GetValueBySettingConfig("dataSources", "dbPath")
            If _Mdb IsNot Nothing AndAlso _Mdb <> String.Empty Then
              dbPath = _Mdb
            End If
          End If

          strConnectString += dbPath
          With Me._con
            .ConnectionString = strConnectString & _PassWordString
            Dim timer As Integer = .ConnectionTimeout
          End With
          _ConnectionString = strConnectString & _PassWordString
        Else
          _DbType = "SQLSERVER"
          Me._con.ConnectionString = strConnectString
          _ConnectionString = strConnectString
        End If
        Me._con.Open()
        ret = True
      Catch ex As Exception
        ConnectErrMsg = ex.Message
        ' Dropping the connection makes the next call create a fresh OleDbConnection at the top of
        ' this method.
        Me._con = Nothing
        ret = False
      End Try
      Return ret
    End Function

    ''' <summary>
    '''   パスワードの存在チェック
    ''' </summary>
    ''' <param name="prmDbPath">DBパス</param>
    ''' <returns>True=パスワードあり、False=パスワードなし</returns>
    ''' <remarks></remarks>
    Public Shared Function ChekcPasswordDB(ByVal prmDbPath As String) As Boolean

      ' prmDbPath is used as a complete connection string, not only a file path. A database that
      ' opens without the suffix counts as having no password. One that opens only with the suffix
      ' counts as password-protected. If both attempts fail, the result is False.
      Dim chk As Boolean = False
      Dim result As Boolean = False

      Using targetCon As New OleDbConnection

        targetCon.ConnectionString = prmDbPath
        result = IsOpen(targetCon)
        If result = True Then
          Return False
        End If

        ' The ConnectionString can be reassigned here because the first Open failed, which left
        ' the connection closed. A successful first Open has already returned.
        targetCon.ConnectionString = prmDbPath & _PassWordString
        result = IsOpen(targetCon)
        If result = True Then
          chk = True
          Return chk
        End If

      End Using

      Return chk
    End Function

    ''' <summary>
    '''   指定されたコネクションインスタンスが開けるかチェック
    ''' </summary>
    ''' <param name="prmConn">コネクションインスタンス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function IsOpen(ByVal prmConn As OleDbConnection) As Boolean

      ' Any exception from Open means False. On success the connection is left open, and the
      ' caller's Using closes it.
      Dim result As Boolean

      Try
        prmConn.Open()
        result = True
      Catch ex As Exception
        result = False
      End Try

      Return result

    End Function

    ''' <summary>
    '''   強制再構築に使用するパスワードを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPassWordString() As String
      Return _PassWordString
    End Function

    ''' <summary>
    '''   SQL Serverとの接続につかったコネクションストリングのコピーを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnectionString() As String
      ' Connect with a path does not update this, so afterwards it still returns the string from
      ' an earlier Connect or ConnectAndCheck.
      Return _ConnectionString
    End Function


    ''' <summary>
    ''' 　Connect()オーバーロード追加
    '''   指定されたDBへコネクト（ユーザー登録画面用）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Connect(ByVal prmDbPath As String, ByVal IsKarteDb As Boolean)

      ' Always uses the Jet provider with prmDbPath as the file. It adds the password suffix only
      ' when IsKarteDb is False. _DbType and _ConnectionString are not changed.
      Dim strConnectionString As String = ""
      Dim dbPath As String = prmDbPath

      Try
        If Me._con Is Nothing Then
          Me._con = New OleDbConnection
        End If

        strConnectionString = _strConnectString_Access
        strConnectionString += dbPath
        strConnectionString = strConnectionString

        If Not IsKarteDb Then
          strConnectionString += _PassWordString
        End If
        Me._con.ConnectionString = strConnectionString

        Me._con.Open()

      Catch ex As Exception
        Throw New Exception("Connect Error", ex)
      End Try
    End Sub

    Public Shared Function IsExsist() As Boolean

      Dim result As Boolean = False

      ' "SQLServer" matches in any letter case, like the ToUpper checks in Connect. Any other
      ' value falls through to the file check.
      If String.Equals(XML.GetValueBySettingConfig("dataSources", "DBKind"), "SQLServer", StringComparison.OrdinalIgnoreCase) Then
        Return True
      End If

      ' Otherwise, the database counts as present only when the configured dbPath names an
      ' existing file. An empty or missing path gives False.
      Dim dbPath As String = XML.GetValueBySettingConfig("dataSources", "dbPath")

      If System.IO.File.Exists(dbPath) = True Then
        result = True
      End If

      Return result

    End Function

    ''' <summary>
    '''   切断
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Disconnect()
      Try
        ' The OleDbConnection object is kept, so a later Connect can reopen it with a new
        ' connection string.
        Me._con.Close()

      Catch ex As Exception
        Throw New Exception("Disconnect Error", ex)
      End Try
    End Sub

    ''' <summary>
    '''   データテーブル取得
    ''' </summary>
    ''' <param name="sql">sql文</param>
    ''' <returns>データテーブル</returns>
    ''' <remarks></remarks>
    Public Function GetDataTable(ByVal sql As String) As DataTable

      Dim dt As New DataTable

      Try
        ' Uses the current transaction, if any. Errors are rethrown with their original stack.
        Dim cmd As New OleDbCommand(sql, Me._con, Me._trn)
        Dim adp As New OleDbDataAdapter(cmd)

        adp.Fill(dt)
        adp.Dispose()
        cmd.Dispose()

      Catch ex As Exception
        Throw
      End Try

      Return dt
    End Function

    ''' <summary>
    '''   データセット取得
    ''' </summary>
    ''' <param name="sql">sql文</param>
    ''' <returns>データセット</returns>
    ''' <remarks></remarks>
    Public Function GetDataSet(ByVal sql As String) As DataSet

      Dim ds As New DataSet

      Try
        Dim cmd As New OleDbCommand(sql, Me._con, Me._trn)
        Dim adp As New OleDbDataAdapter(cmd)

        ' Fill puts the result into a table named "Table" inside the new DataSet.
        adp.Fill(ds)
        adp.Dispose()
        cmd.Dispose()

      Catch ex As Exception
        Throw
      End Try

      Return ds
    End Function

    ''' <summary>
    '''   sql文の実行
    ''' </summary>
    ''' <param name="sql">実行するsql</param>
    ''' <returns>False=失敗、True=成功</returns>
    ''' <remarks></remarks>
    Public Function ExecuteSQL(ByVal sql As String) As Boolean
      Try
        Dim cmd As New OleDbCommand(sql, Me._con, Me._trn)
        ' ExecuteNonQuery returns -1 for statements that are not inserts, updates or deletes.
        _ExecuteSQLCount = cmd.ExecuteNonQuery()
        cmd.Dispose()

        Return True
      Catch ex As Exception
        ' On failure, the whole current transaction is rolled back and _trn is cleared before
        ' rethrowing. A later CommitTransaction then does nothing, and statements already run in
        ' that transaction are lost. If the rollback itself fails, its wrapped exception
        ' propagates instead of the original one.
        Me.RollbackTransaction()
        Throw
      End Try
    End Function

    ''' <summary>
    '''   トランザクション開始
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginTransaction()
      Try
        ' Requires an open connection. Calling it again replaces the reference held in _trn.
        Me._trn = Me._con.BeginTransaction

      Catch ex As Exception
        Throw New Exception("BeginTransaction Error", ex)
      End Try
    End Sub

    ''' <summary>
    '''   トランザクションコミット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CommitTransaction()
      Try
        If Me._trn IsNot Nothing Then
          Me._trn.Commit()
        End If
      Catch ex As Exception
        Throw New Exception("CommitTransaction Error", ex)
      Finally
        ' Clearing in Finally means that even after a failed commit, later commands run without a
        ' transaction.
        Me._trn = Nothing
      End Try
    End Sub

    ''' <summary>
    '''   トランザクションロールバック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RollbackTransaction()
      Try
        If Me._trn IsNot Nothing Then
          Me._trn.Rollback()
        End If
      Catch ex As Exception
        Throw New Exception("RollbackTransaction Error", ex)
      Finally
        ' As with commit, _trn is cleared whether or not Rollback succeeds.
        Me._trn = Nothing
      End Try
    End Sub

    ''' <summary>
    '''   「'」を「''」に変換する
    ''' </summary>
    ''' <param name="value">値</param>
    ''' <returns>変換後値</returns>
    ''' <remarks></remarks>
    Public Function CVS(ByVal value As String) As String

      ' Doubling single quotes lets the value sit inside a quoted SQL literal; for example, it's
      ' becomes it''s.
      Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' コネクトしているサーバー名を返す
    ''' </summary>
    ''' <param name="prmConnectionString">コネクトしているコネクション文字列</param>
    ''' <returns>コネクトしているサーバー名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetServerName(ByVal prmConnectionString As String) As String

      ' Parses the layout written by GetSqlServerConnectionString and returns the text between
      ' "Data Source=" and "; Database=". For example, "Provider=SQLOLEDB; Data Source=srv;
      ' Database=db; User ID=u; Password=p;" gives "srv". The markers must match exactly,
      ' including the space after each semicolon. A missing marker gives -1 from IndexOf, and
      ' Substring then throws.
      Dim SOURCE As String = "Data Source="
      Dim start_pos As Integer = prmConnectionString.IndexOf(SOURCE)

      Dim DATABASE As String = "; Database="
      Dim end_pos As Integer = prmConnectionString.IndexOf(DATABASE)

      Return prmConnectionString.Substring(start_pos + SOURCE.Length, end_pos - (start_pos + SOURCE.Length))

    End Function

    ''' <summary>
    ''' コネクトしているデータベース名を返す
    ''' </summary>
    ''' <param name="prmConnectionString">コネクトしているコネクション文字列</param>
    ''' <returns>コネクトしているデータベース名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDbName(ByVal prmConnectionString As String) As String

      ' Same layout as GetServerName, returning the text between "; Database=" and "; User ID=",
      ' which is "db" for the example there.
      Dim DATABASE As String = "; Database="
      Dim start_pos As Integer = prmConnectionString.IndexOf(DATABASE)

      Dim USER As String = "; User ID="
      Dim end_pos As Integer = prmConnectionString.IndexOf(USER)

      Return prmConnectionString.Substring(start_pos + DATABASE.Length, end_pos - (start_pos + DATABASE.Length))

    End Function

    ''' <summary>
    ''' コネクトしているユーザーを返す
    ''' </summary>
    ''' <param name="prmConnectionString">コネクトしているコネクション文字列</param>
    ''' <returns>コネクトしているユーザー</returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserName(ByVal prmConnectionString As String) As String

      ' Returns the text between "; User ID=" and "; Password=", which is "u" for the
      ' GetServerName example.
      Dim USER As String = "; User ID="
      Dim start_pos As Integer = prmConnectionString.IndexOf(USER)

      Dim PASS As String = "; Password="
      Dim end_pos As Integer = prmConnectionString.IndexOf(PASS)

      Return prmConnectionString.Substring(start_pos + USER.Length, end_pos - (start_pos + USER.Length))

    End Function

    ''' <summary>
    ''' コネクトしているパスワードを返す
    ''' </summary>
    ''' <param name="prmConnectionString">コネクトしているコネクション文字列</param>
    ''' <returns>コネクトしているパスワード</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPassword(ByVal prmConnectionString As String)

      ' The end is the last semicolon, so the trailing ";" that GetSqlServerConnectionString
      ' writes is required. The example gives "p".
      Dim PASS As String = "; Password="
      Dim start_pos As Integer = prmConnectionString.IndexOf(PASS)
      Dim end_pos As Integer = prmConnectionString.LastIndexOf(";")

      Return prmConnectionString.Substring(start_pos + PASS.Length, end_pos - (start_pos + PASS.Length))

    End Function

    ''' <summary>
    ''' SQLServer接続文字列を返す
    ''' </summary>
    ''' <param name="prmServerName">サーバー名</param>
    ''' <param name="prmDbName">データベース名</param>
    ''' <param name="prmUser">ユーザーID</param>
    ''' <param name="prmPass">パスワード</param>
    ''' <returns>SQLServer接続文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSqlServerConnectionString(ByVal prmServerName As String, _
                                                        ByVal prmDbName As String, _
                                                        ByVal prmUser As String, _
                                                        ByVal prmPass As String) As String

      ' The four parsers above depend on this exact spacing and order. Changing it breaks them.
      Return "Provider=SQLOLEDB; Data Source=" & prmServerName & "; Database=" & prmDbName & "; User ID=" & prmUser & "; Password=" & prmPass & ";"
    End Function

    ''' <summary>
    ''' MDB接続文字列を返す
    ''' </summary>
    ''' <returns>MDB接続文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMdbConnectionString() As String

      ' Only the Jet prefix ending in "Data Source="; the caller appends the path and, if needed,
      ' the password suffix.
      Return _strConnectString_Access
    End Function

    ''' <summary>
    ''' テーブルが存在するかどうか
    ''' </summary>
    ''' <param name="prmTableName">テーブル名</param>
    ''' <returns>True:存在する|False:存在しない</returns>
    ''' <remarks></remarks>
    Public Function IsExistsTable(ByVal prmTableName As String) As Boolean

      Dim result As Boolean = False

      Try
        ' The restriction array is catalog, schema, table name and table type. "TABLE" limits the
        ' rows to ordinary tables, so views and system tables are not matched. Any error, such as
        ' no open connection, gives False.
        Dim dtSchema As DataTable = Me._con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        Dim i = 0

        For i = 0 To dtSchema.Rows.Count - 1

          If dtSchema.Rows(i)("TABLE_NAME").ToString = prmTableName Then
            result = True
            Exit For
          End If
        Next

        result = result

      Catch ex As Exception
        result = False
      End Try

      Return result

    End Function

    ''' <summary>
    ''' テーブルにプライマリーキーが設定されてるかどうか
    ''' </summary>
    ''' <param name="prmTableName">テーブル名</param>
    ''' <returns>True:設定されてる|False:設定されてないもしくはテーブル名が不正</returns>
    ''' <remarks></remarks>
    Public Function isExistPrimaryKey(ByVal prmTableName As String) As Boolean

      Dim result As Boolean = False

      Try

        ' Restricts the Primary_Keys schema rowset to this table name. A missing table returns no
        ' rows, so the result is False.
        Dim dtSchema As DataTable = Me._con.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, prmTableName})

        If dtSchema.Rows.Count > 0 Then
          result = True
        End If

        result = result

      Catch ex As Exception
        result = False
      End Try

      Return result

    End Function

    ''' <summary>
    ''' 指定文字をINSERT文やUPDATE文に使用できるようにする
    ''' </summary>
    ''' <param name="prmStr">置換前</param>
    ''' <returns>置換後</returns>
    ''' <remarks></remarks>
    Public Function ConvertStr(ByVal prmStr As String) As String

      If IsNothing(prmStr) Then
        Return ""
      End If

      If IsDBNull(prmStr) Then
        Return ""
      End If

      ' Nothing gives an empty string. Otherwise quotes are doubled and surrounding spaces
      ' trimmed, so " it's " becomes "it''s".
      Return Trim(prmStr.Replace("'", "''"))
    End Function

    ''' <summary>
    ''' [v2.4.0.13]指定テーブルに指定カラムが存在するか否かを返す
    ''' </summary>
    ''' <param name="strTableName">テーブル名称</param>
    ''' <param name="strColumnName">カラム名称</param>
    ''' <returns>指定テーブルに指定カラムが存在するか否か</returns>
    ''' <remarks></remarks>
    Public Function isExistsColumn(ByVal strTableName As String, _
                                   ByVal strColumnName As String) As Boolean
      Dim sql As String
      Dim dt As DataTable

      ' Reads at most one row only to get the column list. Fill still builds the columns when the
      ' table is empty. The table name is inserted as-is, and any error, such as an unknown table,
      ' gives False.
      sql = "SELECT TOP 1 * FROM " & strTableName

      Try
        dt = GetDataTable(sql)

        isExistsColumn = False

        For i As Integer = 0 To dt.Columns.Count - 1
          If dt.Columns(i).ColumnName = strColumnName Then
            isExistsColumn = True
            Return isExistsColumn
          End If
        Next
      Catch ex As Exception
        isExistsColumn = False
        Exit Function
      End Try

    End Function
#End Region

#Region "呼び出し形式"

    ''' <summary>
    '''   データテーブル取得（NonMessage=True のときは失敗しても空のデータテーブルを返す）
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal NonMessage As Boolean) As DataTable
      Try
        ' With NonMessage True, every failure yields an empty DataTable, so the caller cannot tell
        ' it apart from a query with no rows.
        Return GetDataTable(sql)
      Catch ex As Exception
        If Not NonMessage Then Throw
        Return New DataTable
      End Try
    End Function

    ''' <summary>
    '''   sql文の実行（NonMessage=True のときは失敗しても例外を投げず False を返す）
    ''' </summary>
    Public Function ExecuteSQL(ByVal sql As String, ByVal NonMessage As Boolean) As Boolean
      Try
        ' Even when NonMessage suppresses the exception, the inner ExecuteSQL has already rolled
        ' back and cleared the current transaction.
        Return ExecuteSQL(sql)
      Catch ex As Exception
        If Not NonMessage Then Throw
        Return False
      End Try
    End Function

    ''' <summary>
    '''   データテーブル取得（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal prms As Object()) As DataTable
      Dim dt As New DataTable
      ' OleDb binds parameters by position, not name. The values in prms must follow the order of
      ' the ? markers in sql, and each value's type is inferred by AddWithValue.
      Using cmd As New OleDbCommand(sql, Me._con, Me._trn)
        For Each prm As Object In prms
          cmd.Parameters.AddWithValue("?", prm)
        Next
        Using adp As New OleDbDataAdapter(cmd)
          adp.Fill(dt)
        End Using
      End Using
      Return dt
    End Function

    ''' <summary>
    '''   sql文の実行（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function ExecuteSQL(ByVal sql As String, ByVal prms As Object()) As Boolean
      Try
        Using cmd As New OleDbCommand(sql, Me._con, Me._trn)
          For Each prm As Object In prms
            cmd.Parameters.AddWithValue("?", prm)
          Next
          ' Same positional binding as the parameterized GetDataTable; the affected-row count is
          ' stored for ExecuteSQLCount.
          _ExecuteSQLCount = cmd.ExecuteNonQuery()
        End Using
        Return True
      Catch ex As Exception
        ' As ExecuteSQL(sql): the current transaction is rolled back before rethrowing.
        Me.RollbackTransaction()
        Throw
      End Try
    End Function

    ''' <summary>
    '''   直前の ExecuteSQL で更新された行数
    ''' </summary>
    Public ReadOnly Property ExecuteSQLCount As Integer
      Get
        Return _ExecuteSQLCount
      End Get
    End Property

    ''' <summary>
    '''   接続中か
    ''' </summary>
    Public Shared Function IsDBConnect(ByVal prmDb As DBCommon) As Boolean
      ' AndAlso short-circuits, so a Nothing instance or a Nothing connection gives False instead
      ' of throwing.
      Return prmDb IsNot Nothing AndAlso prmDb._con IsNot Nothing AndAlso prmDb._con.State = ConnectionState.Open
    End Function

    ''' <summary>
    '''   前後の空白を除き、INSERT文やUPDATE文に使用できるようにする
    ''' </summary>
    Public Function ConvertStrTrim(ByVal prmStr As String) As String
      ' Trims before ConvertStr, which trims again after doubling quotes.
      Return ConvertStr(Trim(prmStr))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Close on an already closed OleDbConnection does nothing, so calling Dispose after
      ' Disconnect is allowed.
      If Me._con IsNot Nothing Then
        Me._con.Close()
      End If
    End Sub

#End Region

  End Class
End Namespace
