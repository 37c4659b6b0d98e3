Imports ADODB

Namespace Common
''' <summary>
''' DBクラス(ver2)
''' </summary>
''' <remarks></remarks>
Public Class DBCommonVer2

    ''' <summary>
    ''' Source name passed to each log entry this class writes.
    ''' </summary>
    Private Const CLASS_NAME As String = "DBCommonVer2"

    ''' <summary>
    ''' Single ADO connection used by every query, command, transaction and schema call. It is set
    ''' to Nothing after a failed attempt and is kept, closed, after Disconnect.
    ''' </summary>
    Private _con As ADODB.Connection = Nothing

    ''' <summary>
    ''' Suffix added after the Access file path. The same suffix is kept in _ConnectionString, so
    ''' GetConnectionString returns the string with the credentials included.
    ''' </summary>
    Private Const _PassWordString As String = ";User ID=Admin; Jet OLEDB:Database Password='<db-password>'"

    ''' <summary>
    ''' Set to "ACCESS" or "SQLSERVER" by ConnectAndCheck before it opens, so it changes even when
    ''' that attempt fails.
    ''' </summary>
    Private _DbType As String

    Private _TimeOutSecond As Integer = 10
    ''' <summary>
    ''' Last connection string built by ConnectAndCheck. For Access it has no password suffix; for
    ''' SQL Server it has no timeout part. Connect's failure message includes it.
    ''' </summary>
    Dim strConnectString = ""
    ''' <summary>
    ''' Provider message from the most recent failed attempt. It is not cleared when a later attempt
    ''' succeeds.
    ''' </summary>
    Public ConnectErrMsg As String = ""

    ''' <summary>
    ''' For Access this is the full string with the password suffix. For SQL Server it is the
    ''' configured string without the timeout, and it is what the parsing helpers and
    ''' GetSqlServerDbName read.
    ''' </summary>
    Private _ConnectionString As String

    ''' <summary>
    ''' Guards CommitTransaction and RollbackTransaction so they only call ADO after a successful
    ''' BeginTrans.
    ''' </summary>
    Private isBeginTransaction As Boolean

#Region "プロパティ"

    Private Property _MaxLocksPerFile As Double
    ''' <summary>
    ''' ロックする最大のページ数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaxLocksPerFile As Double
        Set(value As Double)
            ' Needs _con to exist, so Connect must run first. The provider property is written
            ' only when the value is above 9500, for example 10000; a value such as 5000 is only
            ' stored and returned by the getter.
            _MaxLocksPerFile = value

            Dim i As Integer = 0

            If _MaxLocksPerFile > 9500 Then
                _con.Properties("Jet OLEDB:Max Locks Per File").Value() = _MaxLocksPerFile
                _con.Properties("Jet OLEDB:Max Locks Per File").Value() = _MaxLocksPerFile
                _con.Properties("Jet OLEDB:Max Locks Per File").Value() = _MaxLocksPerFile
            End If
            ' Prints the provider's current value for the property so the setting can be checked.
            ' Nothing is printed if the provider does not list that property.
            For j As Integer = 0 To _con.Properties.Count - 1
                If _con.Properties(j).Name = "Jet OLEDB:Max Locks Per File" Then
                    Console.WriteLine(_con.Properties("Jet OLEDB:Max Locks Per File").Value & ":" & i)
                End If
            Next
        End Set
        Get
            Return _MaxLocksPerFile
        End Get

    End Property
#End Region

#Region "Connection"

    ''' <summary>
    ''' DBに接続する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Connect()

        Dim connected As Boolean

        ' On the first call _DbType is still empty, so the configured DBKind decides. Access gets
        ' three attempts with 2-second pauses; other databases get two attempts with 1-second
        ' pauses.
        If _DbType = "ACCESS" OrElse UCase(XML.GetValueBySettingConfig("dataSources", "DBKind")) = "ACCESS" Then

            For i As Integer = 0 To 2
                connected = ConnectAndCheck()
                If connected Then Exit For
                ' A pause follows every failed attempt, including the last one. A full Access
                ' failure therefore sleeps 6 seconds (3 × 2) before throwing, and a SQL Server
                ' failure sleeps 2 seconds.
                System.Threading.Thread.Sleep(2000)
            Next

        Else

            For i As Integer = 0 To 1
                connected = ConnectAndCheck()
                If connected Then Exit For
                System.Threading.Thread.Sleep(1000)
            Next

        End If

        If Not connected Then
            ' The provider's own error text is not part of this message; it is in ConnectErrMsg.
            Throw New Exception("Unable to connect DB." & vbCrLf & strConnectString)
        End If
    End Sub

    ''' <summary>
    ''' DBに接続する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ConnectAndCheck() As Boolean

        Dim strFilePath = ""
        Dim strDbKind As String
        Dim connectTimeOut As Integer
        Dim connectTimeOutString As String

        Try
            ' After a failed attempt _con is Nothing, so a new Connection is built. After
            ' Disconnect, the closed object is reused and reopened.
            If IsNothing(_con) Then
                _con = New ADODB.Connection
            End If

            ' db種類のみはDBインスタンス作成前に確認する
            strDbKind = XML.GetValueBySettingConfig("dataSources", "DBKind")

            ' The connection string and database kind are read from the config again on every
            ' attempt.
            strConnectString = XML.GetValueBySettingConfig("dataSources", "connectionString")

            If strDbKind.ToUpper() = "ACCESS" Then

                _DbType = "ACCESS"

                ' dbパス情報取得
                strFilePath = XML.GetValueBySettingConfig("dataSources", "dbPath")

                ' The path is appended straight after the configured string. For example, a string
                ' ending in GetMdbConnectionString's "Data Source=" plus dbPath C:\data\app.mdb
                ' gives that provider text followed by C:\data\app.mdb.
                strConnectString = strConnectString & strFilePath

                With _con
                    .ConnectionString = strConnectString & _PassWordString
                    connectTimeOut = .ConnectionTimeout
                End With

                ' 新規作成時、上記パスワードとしている
                _ConnectionString = strConnectString & _PassWordString

                _ConnectionString = _ConnectionString

            Else
                ' デフォルト 3秒
                connectTimeOutString = XML.GetValueBySettingConfig("dataSources", "connectTimeout")
                ' An empty setting becomes 3 seconds. A non-numeric value is passed to the
                ' provider unchanged.
                If connectTimeOutString = "" Then
                    connectTimeOutString = "3"
                End If

                _DbType = "SQLSERVER"

                ' The timeout is added only to the live connection, not to _ConnectionString. This
                ' keeps the string the parsers read in its configured form.
                _con.ConnectionString = strConnectString & ";Connect Timeout=" & connectTimeOutString & ";"

                ' GetServerName, GetDbName, GetUserName and GetPassword can only parse this if it
                ' follows the layout produced by the four-argument GetSQlServerConnectionString.
                _ConnectionString = strConnectString

            End If

            ' If opening fails, control goes to the Catch block. Connect then counts the attempt
            ' as failed and may retry.
            _con.Open()

            ConnectAndCheck = True

        Catch ex As Exception

            ConnectErrMsg = ex.Message

            ' Dropping the object makes the next attempt build a new Connection. Until a later
            ' success, any method that uses _con fails with a null reference.
            _con = Nothing

            ConnectAndCheck = False
        End Try


    End Function

    ''' <summary>
    ''' 接続文字列取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnectionString() As String

        ' Nothing until ConnectAndCheck has run at least once.
        Return _ConnectionString

    End Function

    ''' <summary>
    ''' 接続文字列取得(Versonupしたので５でも(名前で文字列を変える)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnectionStringFromVersionUp() As String

        ' For SQL Server, the string is rebuilt in spaced key = value form from the parsed parts.
        ' Any other kind reads the live connection object, which must exist.
        If _DbType = "SQLSERVER" Then
            Return GetSQlServerConnectionString()
        Else
            Return _con.ConnectionString
        End If
    End Function

    Public Function GetSQlServerConnectionString()

        Dim strResult As String
        strResult = String.Empty
        ' For "Data Source=srv; Database=db; User ID=u; Password=p;" the result is "Data Source
        ' = srv ;Database       = db;User           = u;Password       = p;".
        strResult = strResult & "Data Source    = " & GetServerName(_ConnectionString) & " ;"
        strResult = strResult & "Database       = " & GetDbName(_ConnectionString) & ";"
        strResult = strResult & "User           = " & GetUserName(_ConnectionString) & ";"
        strResult = strResult & "Password       = " & GetPassword(_ConnectionString) & ";"


        Return strResult
    End Function

    ''' <summary>
    ''' DBを切断する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Disconnect()

        Try
            ' Only closes the connection. The object stays assigned, so a later Connect reopens it
            ' instead of creating a new one.
            If Not IsNothing(_con) Then
                _con.Close()
            End If
        Catch ex As Exception
            Throw New Exception("Disconnect Error", ex)
        End Try

    End Sub

#End Region

#Region "参照系"

    ''' <summary>
    ''' Signature of GetDataTableMain, so GetDataTable can call it through BeginInvoke.
    ''' </summary>
    Delegate Function GetDataTableAsyncDelegete(ByVal sql As String) As DataTable

    ''' <summary>
    ''' SELECT文を実行
    ''' </summary>
    ''' <param name="sql">SQL文字列</param>
    ''' <returns>取得した行を格納したDataTable</returns>
    ''' <remarks></remarks>
    Public Function GetDataTable(ByVal sql As String, _
                                  Optional ByVal NonMesage As Boolean = False) As DataTable
        Dim dt As New DataTable
        Try
            Dim res As IAsyncResult
            ' A closed connection throws a plain Exception. When NonMesage is True, this and every
            ' other error is swallowed and an empty DataTable is returned.
            If _con.State() = ObjectStateEnum.adStateClosed Then
                Throw New Exception()

            End If
            Dim workerDelegate As New GetDataTableAsyncDelegete(AddressOf GetDataTableMain)

            ' BeginInvoke runs the query on a thread-pool thread, and EndInvoke immediately blocks
            ' the caller until it finishes. EndInvoke rethrows any exception from
            ' GetDataTableMain.
            res = workerDelegate.BeginInvoke(sql, Nothing, Nothing)
            dt = workerDelegate.EndInvoke(res)
        Catch ex As Exception
            If NonMesage = False Then
                Throw ex
            End If
        End Try
        Return dt
    End Function

    Private Function GetDataTableMain(ByVal sql As String) As DataTable
        Dim rs As New ADODB.Recordset
        Dim dt As New DataTable

        Try


            ' The New Recordset above is replaced by the result of Execute. If Execute fails, rs
            ' is still that unopened object.
            rs = _con.Execute(sql) '集合体の取得

            ' Fill copies the ADO recordset into dt, creating columns from the recordset fields
            ' and one DataRow per record.
            Dim adp As New System.Data.OleDb.OleDbDataAdapter

            '　レコード保管
            adp.Fill(dt, rs)
            rs.Close()
            GetDataTableMain = dt
        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                        CLASS_NAME, _
                        EventLogEntryType.Error, ex.Message)

            ' The recordset is closed only if Execute opened it. Closing the unopened initial
            ' object would raise a second error.
            If rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SELECT文を実行(パラメータ付き)
    ''' </summary>
    ''' <param name="sql">SQL文字列("?" の位置に値)</param>
    ''' <param name="prms">"?" に順に当てる値</param>
    ''' <returns>取得した行を格納したDataTable</returns>
    Public Function GetDataTable(ByVal sql As String, ByVal prms As Object()) As DataTable
        ' There is no Try here, so errors reach the caller without logging or rollback, unlike
        ' ExecuteSQL.
        Dim rs As ADODB.Recordset = ExecuteCommand(sql, prms)
        Dim dt As New DataTable
        Dim adp As New System.Data.OleDb.OleDbDataAdapter
        adp.Fill(dt, rs)
        rs.Close()
        Return dt
    End Function

#End Region

#Region "更新系"

    ''' <summary>
    ''' SQL文を実行(パラメータ付き)
    ''' </summary>
    ''' <param name="sql">SQL文字列("?" の位置に値)</param>
    ''' <param name="prms">"?" に順に当てる値</param>
    Public Function ExecuteSQL(ByVal sql As String, ByVal prms As Object()) As Boolean
        Try
            ' The returned recordset is ignored. The method returns True or throws; it never
            ' returns False.
            ExecuteCommand(sql, prms)
            Return True
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                         CLASS_NAME, _
                         EventLogEntryType.Error, ex.Message)
            ' Rolling back outside a transaction does nothing because of the isBeginTransaction
            ' check. A plain Throw keeps the original stack trace.
            RollbackTransaction()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' ADODB.Command で実行(値はパラメータとして渡す)
    ''' </summary>
    Private Function ExecuteCommand(ByVal sql As String, ByVal prms As Object()) As ADODB.Recordset
        ' Values go to the provider as parameters bound to each "?" in order. For example, "UPDATE
        ' T SET A = ? WHERE B = ?" with {1, "x"} binds 1 to A and "x" to B, and quotes inside
        ' values need no ConvertStr.
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = _con
        cmd.CommandText = sql
        ' The first argument is the records-affected output, which is not requested. The second is
        ' the parameter array.
        Return cmd.Execute(Nothing, prms)
    End Function


    ''' <summary>
    ''' SQL文を実行
    ''' </summary>
    ''' <param name="sql">SQL文字列</param>
    ''' <returns>実行した行数</returns>
    ''' <remarks></remarks>
    Public Function ExecuteSQL(ByVal sql As String,
                               Optional ByVal IsNonMsg As Boolean = False) As Boolean

        Try
            ' The resulting recordset is discarded. The function returns True or rethrows after
            ' rollback, so it never returns False.
            _con.Execute(sql)
            ExecuteSQL = True

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                         CLASS_NAME, _
                         EventLogEntryType.Error, ex.Message)

            ' メッセージは無く、トランザクション中なら既に処理は止まっていると思われるので
            ' 戻す
            RollbackTransaction()

            Throw
        End Try


    End Function


#End Region

#Region "トランザクション"

    ''' <summary>
    ''' トランザクションを開始する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginTransaction()
        Try
            _con.BeginTrans()
            ' The flag is set only after BeginTrans succeeds. If BeginTrans fails, later commits
            ' and rollbacks stay no-ops.
            isBeginTransaction = True
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                                                              CLASS_NAME, _
                                                              EventLogEntryType.Error, ex.Message)
            Throw New Exception("BeginTransaction Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' トランザクションを確定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CommitTransaction()
        Try
            ' Calling commit without a started transaction does nothing. The flag is cleared only
            ' after CommitTrans succeeds, so after a failed commit a later RollbackTransaction
            ' still tries to roll back.
            If isBeginTransaction Then
                _con.CommitTrans()
                isBeginTransaction = False
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                                                             CLASS_NAME, _
                                                             EventLogEntryType.Error, ex.Message)
            Throw New Exception("CommitTransaction Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' トランザクションをロールバックする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RollbackTransaction()
        Try
            ' Same rule as commit: with no transaction this does nothing, which lets ExecuteSQL
            ' call it after any failure.
            If isBeginTransaction Then
                _con.RollbackTrans()
                isBeginTransaction = False
            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                                                                         CLASS_NAME, _
                                                                         EventLogEntryType.Error, ex.Message)
            Throw New Exception("RollbackTransaction Error", ex)
        End Try
    End Sub
#End Region

#Region "接続文字列操作"
    ''' <summary>
    ''' 接続文字列からサーバー名を取得する(SQLServer専用)
    ''' </summary>
    ''' <param name="prmConnectionString">接続文字列</param>
    ''' <returns>サーバー名</returns>
    ''' <remarks>接続文字列の規定のサーバ部?</remarks>
    Public Function GetServerName(ByVal prmConnectionString As String) As String

        Dim sResult As String = ""
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sStartString As String = "Data Source="

        ' Takes the text between "Data Source=" and "; Database=". For "Provider=SQLOLEDB; Data
        ' Source=srv; Database=db; User ID=u; Password=p;" it returns "srv".
        iStart = prmConnectionString.IndexOf(sStartString)
        iEnd = prmConnectionString.IndexOf("; Database=")

        ' If either marker is absent, IndexOf returns -1 and Substring throws
        ' ArgumentOutOfRangeException.
        sResult = prmConnectionString.Substring(iStart + sStartString.Length, iEnd - (iStart + sStartString.Length))

        Return sResult

    End Function

    ''' <summary>
    ''' 接続文字列からＤＢ名を取得する(SQLServer専用)
    ''' </summary>
    ''' <param name="prmConnectionString">接続文字列</param>
    ''' <returns>ＤＢ名</returns>
    ''' <remarks>接続文字列のＤＢ部名取得</remarks>
    Public Function GetDbName(ByVal prmConnectionString As String) As String

        Dim sResult As String = ""
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sStartString As String = "; Database="

        ' Takes the text between "; Database=" and "; User ID=". For the sample string it returns
        ' "db"; it throws if either marker is missing.
        iStart = prmConnectionString.IndexOf(sStartString)
        iEnd = prmConnectionString.IndexOf("; User ID=")

        sResult = prmConnectionString.Substring(iStart + sStartString.Length, iEnd - (iStart + sStartString.Length))

        Return sResult

    End Function

    ''' <summary>
    ''' 接続文字列からＤＢ名を取得する(SQLServer専用)
    ''' </summary>
    ''' <returns>ＤＢ名</returns>
    ''' <remarks></remarks>
    Public Function GetSqlServerDbName() As String

        Dim sResult As String = ""
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sStartString As String = "; Database="

        ' Same parsing as GetDbName, applied to the string saved by ConnectAndCheck.
        iStart = _ConnectionString.IndexOf(sStartString)
        iEnd = _ConnectionString.IndexOf("; User ID=")

        sResult = _ConnectionString.Substring(iStart + sStartString.Length, iEnd - (iStart + sStartString.Length))

        Return sResult

    End Function

    ''' <summary>
    ''' 接続文字列からユーザー名を取得する(SQLServer専用)
    ''' </summary>
    ''' <param name="prmConnectionString">接続文字列</param>
    ''' <returns>ユーザー名</returns>
    ''' <remarks></remarks>
    Public Function GetUserName(ByVal prmConnectionString As String) As String

        Dim sResult As String = ""
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sStartString As String = "; User ID="

        iStart = prmConnectionString.IndexOf(sStartString)
        ' The user name ends where "; Password=" begins, so for the sample string it returns "u".
        iEnd = prmConnectionString.IndexOf("; Password=")

        sResult = prmConnectionString.Substring(iStart + sStartString.Length, iEnd - (iStart + sStartString.Length))

        Return sResult

    End Function

    ''' <summary>
    ''' 接続文字列からパスワードを取得する(SQLServer専用)
    ''' </summary>
    ''' <param name="prmConnectionString">接続文字列</param>
    ''' <returns>パスワード</returns>
    ''' <remarks></remarks>
    Public Function GetPassword(ByVal prmConnectionString As String)

        Dim sResult As String = ""
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim sStartString As String = "; Password="

        iStart = prmConnectionString.IndexOf(sStartString)
        ' The password ends at the last semicolon. This needs the trailing ";" that the builder
        ' adds, which gives "p" for the sample string.
        iEnd = prmConnectionString.LastIndexOf(";")

        sResult = prmConnectionString.Substring(iStart + sStartString.Length, iEnd - (iStart + sStartString.Length))

        Return sResult

    End Function

    ''' <summary>
    '''接続文字列取得
    ''' </summary>
    ''' <param name="prmServerName">サーバー名</param>
    ''' <param name="prmDbName">ＤＢ名</param>
    ''' <param name="prmUser">ユーザー</param>
    ''' <param name="prmPass">パスワード</param>
    ''' <returns>接続文字列</returns>
    ''' <remarks></remarks>
    Public Function GetSQlServerConnectionString(ByVal prmServerName As String, ByVal prmDbName As String, ByVal prmUser As String, ByVal prmPass As String) As String

        Dim strConStr As String = ""

        ' Produces the exact layout that the parsing helpers expect, with "; " between keys and a
        ' closing ";".
        strConStr = "Provider=SQLOLEDB; " & "Data Source=" & prmServerName & "; Database=" & prmDbName & "; User ID=" & prmUser & "; Password=" & prmPass & ";"

        Return strConStr

    End Function

    ''' <summary>
    ''' 接続文字列取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMdbConnectionString() As String
        ' Ends with "Data Source=" so that a database file path can be appended directly.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False; Data Source="
    End Function

    ''' <summary>
    ''' 指定テーブルの存在確認
    ''' </summary>
    ''' <param name="prmTableName">テーブル名</param>
    ''' <returns>存在しない場合False</returns>
    ''' <remarks></remarks>
    Public Function IsExistsTable(ByVal prmTableName As String) As Boolean

        Dim rs = New ADODB.Recordset
        IsExistsTable = False

        Try

            ' スキーマ情報を取得する

            rs = _con.OpenSchema(ADODB.SchemaEnum.adSchemaTables)

            ' The loop stops at the first row whose TABLE_NAME matches. It returns False both when
            ' no row matches and when any error occurs.
            Do While Not rs.EOF
                ' テーブル名
                If rs.Fields("TABLE_NAME").Value = prmTableName Then
                    IsExistsTable = True
                    Exit Do
                End If
                rs.MoveNext()
            Loop

            rs.Close()

            Return IsExistsTable
        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                      CLASS_NAME, _
                      EventLogEntryType.Error, ex.Message)

            If rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' プライマリキーの存在確認
    ''' </summary>
    ''' <param name="prmTableName"></param>
    ''' <returns>t-if_primary_exists</returns>
    ''' <remarks></remarks>
    Public Function isExistPrimaryKey(ByVal prmTableName As String) As Boolean

        Dim rs = New ADODB.Recordset
        isExistPrimaryKey = False

        Try

            ' スキーマ情報を取得する

            rs = _con.OpenSchema(ADODB.SchemaEnum.adSchemaPrimaryKeys)

            ' The primary-key schema has one row per key column. Any row for the table means a key
            ' exists, and an error also gives False.
            Do While Not rs.EOF
                ' テーブル名
                If rs.Fields("TABLE_NAME").Value = prmTableName Then
                    isExistPrimaryKey = True
                    Exit Do
                End If
                rs.MoveNext()
            Loop

            rs.Close()

            Return isExistPrimaryKey
        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                      CLASS_NAME, _
                      EventLogEntryType.Error, ex.Message)
            If rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' カラム長の比較
    ''' </summary>
    ''' <returns>t-if-column-table-size</returns>
    ''' <remarks></remarks>
    Public Function IsMatchColumnDigits(ByVal prmTableName As String, ByVal prmColumnName As String, ByVal prmColumnLength As Integer) As Boolean

        Dim rs = New ADODB.Recordset
        IsMatchColumnDigits = False

        Try

            ' スキーマ情報を取得する

            rs = _con.OpenSchema(ADODB.SchemaEnum.adSchemaColumns)

            ' AndAlso reads CHARACTER_MAXIMUM_LENGTH only for the row matching both table and
            ' column. A length that differs, a missing column and an error all give False.
            Do While Not rs.EOF
                ' テーブル名
                If rs.Fields("TABLE_NAME").Value = prmTableName AndAlso rs.Fields("COLUMN_NAME").Value = prmColumnName AndAlso rs.Fields("CHARACTER_MAXIMUM_LENGTH").Value = prmColumnLength Then
                    IsMatchColumnDigits = True
                    Exit Do
                End If
                rs.MoveNext()
            Loop

            rs.Close()

            Return IsMatchColumnDigits
        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                      CLASS_NAME, _
                      EventLogEntryType.Error, ex.Message)
            If rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' データ種別の取得
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function GetDBType() As String
        ' "ACCESS" or "SQLSERVER" once ConnectAndCheck has run; Nothing before that.
        Return _DbType

    End Function


#End Region

#Region "その他"

    ''' <summary>
    ''' SQL実行用の文字列に変換
    ''' </summary>
    ''' <param name="prmStr">変換したい文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks></remarks>
    Public Function ConvertStr(ByVal prmStr As String) As String

        Try

            Dim sResult As String = ""

            ' A Nothing input becomes "", so the result is never Nothing.
            If IsNothing(prmStr) = True Then prmStr = ""

            If IsDBNull(prmStr) Then prmStr = ""

            ' Doubles each single quote so the text can sit inside a quoted SQL literal; for
            ' example, it's becomes it''s.
            sResult = prmStr.Replace("'", "''")

            Return sResult

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                      CLASS_NAME, _
                      EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try

    End Function


    Public Function GetEntryString(ByVal Value As String) As String

        ' Adds the surrounding quotes but does not double embedded ones. That doubling is what
        ' ConvertStr does.
        Return "'" & Value & "'"

    End Function

    '' <summary>
    '' カラムの存在確認
    '' </summary>
    '' <param name="strTableName">対象テーブル名</param>
    '' <param name="strColumnName">対象カラム名</param>
    '' <returns>存在しなければFalse</returns>
    '' <remarks></remarks>
    Public Function isExistsColumn(ByVal strTableName As String, ByVal strColumnName As String) As Boolean

        Dim sql As String
        Dim rdt As DataTable
        Dim i As Integer

        ' The table name is inserted as given. Only the result's column list is used, not the row
        ' data.
        sql = "SELECT TOP 1 * FROM " & strTableName
        Try

            rdt = Me.GetDataTable(sql)

            isExistsColumn = False

            ' Column names are compared exactly with strColumnName, and the function exits on the
            ' first match.
            For i = 0 To rdt.Columns.Count - 1

                If rdt.Columns(i).ColumnName = strColumnName Then
                    isExistsColumn = True
                    Exit Function
                End If
            Next

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Success, _
                     CLASS_NAME, _
                     EventLogEntryType.Error, ex.Message)
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error", ex)
            ' A missing table or any query error is logged, reported through OutPutErr, and
            ' treated as "column absent".
            isExistsColumn = False
        End Try
    End Function

#End Region


End Class
End Namespace
