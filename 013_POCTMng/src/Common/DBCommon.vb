' Wraps one OleDb connection, and at most one open transaction, to a data source chosen in the
' settings config: an Access file when DBKind is ACCESS, otherwise SQL Server. Connect must run
' first. It reads the settings, builds the connection string and opens _con, and every later
' query, statement and schema lookup uses that same _con. While BeginTransaction has set _trn,
' each command built here is enlisted in it until CommitTransaction or RollbackTransaction clears
' it. Query failures in GetDataTable are logged, trigger DBReConnect and are rethrown, while
' ExecuteSQL failures roll the transaction back and return False.
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports System.Windows
Imports System.Xaml
Imports System.Reflection
Imports LogLib
Namespace Common
''' <summary>
''' One instance holds a single connection and a single transaction, and every member below reads or
''' replaces those two fields.
''' </summary>
Public Class DBCommon

#Region "宣言"

    ''' <summary>
    ''' Passed as the source name to every LogWriter.WriteActionLog call in this class.
    ''' </summary>
    Const CLASS_NAME As String = "DBCommon"

    ''' <summary>DBコネクション</summary>
    ''' <remarks></remarks>
    Private _con As OleDbConnection = Nothing

    ''' <summary>トランザクション</summary>
    ''' <remarks></remarks>
    Private _trn As OleDbTransaction = Nothing

    ''' <summary>Accessパスワード</summary>
    ''' <remarks></remarks>
    Private Const _PassWordString As String = ";User ID=Admin; Jet OLEDB:Database Password='<ACCESS_DB_PASSWORD>'"

    ''' <summary>DB接続先の型("ACCESS"、"SQLSERVER")</summary>
    ''' <remarks></remarks>
    Private _DbType As String

    ''' <summary>クエリータイムアウト値</summary>
    ''' <remarks></remarks>
    Private _TimeOutSecond As Object = 5

    ''' <summary>接続文字列</summary>
    ''' <remarks></remarks>
    Private _ConnectionString As String

    ''' <summary>
    ''' Holds the connection string before the suffixes are appended: for Access the configured
    ''' string plus dbPath, for SQL Server the configured string unchanged. Connect appends it to
    ''' its failure message.
    ''' </summary>
    Private strConnectString As Object = ""

    ''' <summary>
    ''' Shared and writable, so a change made anywhere applies to every instance; DBErrMsgNoCrLf
    ''' below carries the same text on one line and is the one Connect uses.
    ''' </summary>
    Public Shared DBErrMsg As String = "Error occurred. Check database and network." & vbCrLf & "See POCTMng error log for details."

    Public Shared DBErrMsgNoCrLf As String = "Error occurred. Check database and network. See POCTMng error log for details."


#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' DBに接続します
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Connect()
        Dim acr As IAsyncResult
        ' ConnectAndCheck takes no parameters, so relaxed delegate conversion lets it bind to this
        ' delegate and the string passed to BeginInvoke is discarded.
        Dim d As New GetConnectAsyncDelegete(AddressOf ConnectAndCheck)
        Dim prmTmpDBCheck As Boolean
        ''接続
        acr = d.BeginInvoke(CStr(prmTmpDBCheck), Nothing, Nothing)
        ' EndInvoke blocks until ConnectAndCheck finishes on the thread pool, so Connect returns
        ' only after the attempt is done and prmTmpDBCheck holds its result.
        prmTmpDBCheck = d.EndInvoke(acr)
        ' ConnectAndCheck has already logged the cause and set _con to Nothing, so this exception
        ' carries only the generic message and the connection string.
        If Not prmTmpDBCheck Then
            Throw New Exception(DBErrMsgNoCrLf + vbCrLf & strConnectString)  '接続に失敗
        End If
    End Sub

    ''' <summary>
    ''' DB接続
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ConnectAndCheck() As Boolean
        '	DB接続チェック
        Dim prmResult As Boolean   ' 0:成功 1:不成功
        Dim prmPath As String = ""
        Dim prmConnectString As String
        Try
            ' After Disconnect the closed _con is kept and reused here; its ConnectionString can
            ' be replaced because it is closed.
            If _con Is Nothing Then
                _con = New OleDbConnection
            End If

            ' Any DBKind other than ACCESS, compared case-insensitively through ToUpper, takes the
            ' SQL Server branch, including an empty value.
            Dim prmDBKind As String = XML.GetValueBySettingConfig("dataSources", "DBKind")
            Dim prmConnectTimeout As String
            Dim prmConTmOut As Integer

            strConnectString = XML.GetValueBySettingConfig("dataSources", "connectionString")  ' Connection String

            ' Example: if connectionString ends with "Data Source=" and dbPath is
            ' "D:\data\poct.mdb", the connection gets that joined string followed by the User ID
            ' and password suffix.
            If prmDBKind.ToUpper = "ACCESS" Then
                _DbType = "ACCESS"
                prmPath = XML.GetValueBySettingConfig("dataSources", "dbPath")
                strConnectString = strConnectString & prmPath
                With _con
                    .ConnectionString = strConnectString & _PassWordString
                    prmConTmOut = .ConnectionTimeout
                End With
                _ConnectionString = strConnectString & _PassWordString
            Else
                prmConnectTimeout = XML.GetValueBySettingConfig("dataSources", "connectTimeout")
                ' An empty connectTimeout falls back to 10, so the connection string becomes the
                ' configured string plus ";Connect Timeout=10;".
                If prmConnectTimeout = "" Then
                    prmConnectTimeout = "10"
                End If
                _DbType = "SQLSERVER"
                ' DB接続
                _con.ConnectionString = strConnectString & _
                                        ";Connect Timeout=" & prmConnectTimeout & ";"
                ' Unlike the Access branch, _ConnectionString here omits the Connect Timeout
                ' suffix that the live connection uses.
                _ConnectionString = CStr(strConnectString)
            End If
            ' Open failures, such as a bad path or an unreachable server, land in the Catch below
            ' instead of propagating, and _DbType stays set because it was assigned before Open.
            _con.Open()

            ConnectAndCheck = True   ' 成功
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            ' Clearing _con makes GetDBConnectionState report Closed and makes the next Connect
            ' build a fresh connection object.
            _con = Nothing
            ConnectAndCheck = False   ' 失敗
        End Try
    End Function
    ''' <summary>
    ''' Open check 
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CheckOpen() As Boolean
        ' Returns True only when the connection is open and INF_MASTER has at least one row; an
        ' empty table gives False.
        If (Not _con Is Nothing) Then
            If (_con.State = ConnectionState.Open) Then
                Dim qrysql As String = "SELECT CLINIC_NAME FROM INF_MASTER"
                Dim qryDt As DataTable
                ' A failing query is not turned into False: GetDataTable reconnects and rethrows,
                ' so the exception leaves CheckOpen.
                qryDt = GetDataTable(qrysql)
                If qryDt.Rows.Count > 0 Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' DB接続状態を返します
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetDBConnectionState() As ConnectionState
        Try
            ' Nothing means Connect was never called or its last attempt failed.
            If _con Is Nothing Then
                Return ConnectionState.Closed
            End If
            Return _con.State
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, "")
            Return ConnectionState.Closed
        End Try
    End Function

    ''' <summary>
    ''' DB接続チェック
    ''' </summary>
    ''' <param name="prmConn">接続クラス</param>
    ''' <remarks></remarks>
    Private Function IsOpen(ByVal prmConn As OleDbConnection) As Boolean
        Try
            ' Opening an already open connection also throws, so that case returns False as well.
            prmConn.Open()
            Return True   ' 成功
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, "")
            Return False   ' 失敗
        End Try
    End Function

    ''' <summary>
    ''' DB接続をクローズします
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Disconnect()
        Try
            ' Only closes; _con stays assigned, so a later Connect reuses the same object.
            If Not IsNothing(_con) Then
                _con.Close()
            End If

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, "")
            Throw New Exception("DBCommon Disconnect Error", exp)
        End Try
    End Sub

    ''' <summary>
    ''' DB再接続を行います
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DBReConnect()
        Try
            ' Disconnect rethrows on failure, so a failing close skips Connect and goes straight
            ' to the Catch.
            Disconnect()	' ディスネクト

            ' Connect throws when the attempt fails, so that failure also ends in the Catch and
            ' the message box below is not shown.
            Connect()	' コネクション

            '失敗した場合、エラーを返す
            If My.Application.DB.GetDBConnectionState <> ConnectionState.Open Then
                ' This branch checks My.Application.DB, the application-level instance, so it
                ' reflects this reconnect only when this object is that instance.
                MSGB.OpenMessageForm("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:" & "It is not connected with Connection with DBReConnect database. Check network and try connection again.")
            End If
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)

            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' SQL文からDataTable生成
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataTable(ByVal sql As String) As DataTable
        Dim dt As New DataTable

        Try

            ' A Nothing _con throws NullReferenceException here and a closed one throws
            ' explicitly; either way the Catch logs, reconnects and rethrows, so the caller still
            ' sees the failure.
            If _con.State = ConnectionState.Closed Then
                Throw New Exception
            End If

            Dim iar As IAsyncResult
            Dim GetDataTableMainDel As GetDataTableAsyncDelegete = AddressOf GetDataTableMain

            ' The query runs on a thread-pool thread, but EndInvoke waits for it, so the caller
            ' blocks as with a direct call and any exception from GetDataTableMain is rethrown
            ' here.
            iar = GetDataTableMainDel.BeginInvoke(sql, Nothing, Nothing)
            dt = GetDataTableMainDel.EndInvoke(iar)
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            ' The reconnect happens before the rethrow, so a later call can succeed while this one
            ' still fails; a failed reconnect is reported inside DBReConnect and does not replace
            ' this exception.
            Call DBReConnect() ' DB切断したため
            Throw
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' SQL文からDataTable生成
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataTableVerup(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Dim iar As IAsyncResult
        ' Same call path as GetDataTable but with no Catch: errors reach the caller without ErrMsg
        ' and without a reconnect, though GetDataTableMain still logs them.
        If _con.State = ConnectionState.Closed Then
            Throw New Exception
        End If
        Dim GetDataTableMainDel As GetDataTableAsyncDelegete = AddressOf GetDataTableMain
        iar = GetDataTableMainDel.BeginInvoke(sql, Nothing, Nothing)
        dt = GetDataTableMainDel.EndInvoke(iar)
        Return dt
    End Function

    ''' <summary>
    ''' SQL文からDataTableを生成します
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDataTableMain(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Try
            ' Passing _trn enlists the command in the current transaction; when _trn is Nothing
            ' the command runs outside any transaction.
            Using dc As New OleDbCommand(sql, _con, _trn)
                ' _TimeOutSecond is an Object holding 5, converted to Integer here, so each query
                ' may run 5 seconds before timing out.
                dc.CommandTimeout = _TimeOutSecond
                Using da As New OleDbDataAdapter(dc)
                    da.SelectCommand.Connection = _con
                    ' Fill adds the columns and rows of the first result set to dt.
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, sql)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' SQL文からDataSet生成
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataSet(ByVal sql As String) As DataSet
        Dim ds As New DataSet

        Try
            ' No CommandTimeout is set, so the OleDbCommand default applies instead of the 5
            ' seconds used by the GetDataTable paths, and the call runs directly without the
            ' delegate.
            Dim dc As New OleDbCommand(sql, _con, _trn)
            Dim da As New OleDbDataAdapter(dc)

            ' Fill creates one table per result set in ds.
            da.Fill(ds)
            da.Dispose()
            dc.Dispose()

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " " + "sql:" + sql + " Error:", exp, True)
            ' Unlike GetDataTable, a failure here does not trigger DBReConnect.
            Throw
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' 実行
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <remarks></remarks>
    Public Function ExecuteSQL(ByVal sql As String) As Boolean
        Try
            ' Enlisted in _trn when a transaction is open, so the change is kept only once
            ' CommitTransaction runs.
            Dim cmd As New OleDbCommand(sql, _con, _trn)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            Return True
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " sql:" + sql + " Error:", exp, True)
            ' A failed statement rolls back every statement of the current transaction and clears
            ' _trn, so later ExecuteSQL calls run outside a transaction and callers must check the
            ' False result. If the rollback itself throws, that exception escapes instead of
            ' False.
            RollbackTransaction()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' トランザクション開始
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginTransaction()
        Try
            If _con Is Nothing Then Exit Sub
            ' For Access there is no state check, so on a closed connection BeginTransaction
            ' throws and the Catch wraps it; for SQL Server a connection that is not open returns
            ' silently and _trn stays unchanged.
            If _DbType = "SQLSERVER" Then
                ' SqlServer時
                If _con.State <> ConnectionState.Open Then Exit Sub
            End If
            ' OleDbConnection allows one pending local transaction, so calling this again before
            ' commit or rollback throws and is wrapped below.
            _trn = _con.BeginTransaction()
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Throw New Exception("BeginTransaction Error", exp)
        End Try
    End Sub

    ''' <summary>
    ''' コミット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CommitTransaction()
        Try
            ' With no transaction open this is a no-op.
            If Not _trn Is Nothing Then
                _trn.Commit()
            End If
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Throw New Exception("CommitTransaction Error", exp)
        Finally
            ' _trn is cleared even when Commit fails, so a failed commit cannot be retried or
            ' rolled back through this class.
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' ロールバック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RollbackTransaction()
        Try
            ' Called by both ExecuteSQL overloads after a failed statement; with _trn Nothing
            ' nothing happens.
            If Not _trn Is Nothing Then
                _trn.Rollback()
            End If
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Throw New Exception("RollbackTransaction Error", exp)
        Finally
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' DBに指定されたテーブルが存在するかどうかを示す値を返します.
    ''' </summary>
    ''' <param name="prmTableName">テーブル名</param>
    ''' <returns>存在する場合True, そうでなければFalse</returns>
    ''' <remarks></remarks>
    Public Function IsExistsTable(ByVal prmTableName As String) As Boolean
        IsExistsTable = False

        Try
            ' The restrictions are catalog, schema, table name and table type; only the type is
            ' fixed to "TABLE", so views and system tables are left out and every user table is
            ' scanned.
            Dim tb As DataTable = _con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            For i = 0 To tb.Rows.Count - 1
                ' The = comparison is binary under the default Option Compare, so "Patient" does
                ' not match "PATIENT".
                If tb.Rows(i)("TABLE_NAME").ToString = prmTableName Then
                    IsExistsTable = True
                    Exit For
                End If
            Next i
            Return IsExistsTable

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DBに指定されたテーブルの主キー名を返します.
    ''' </summary>
    ''' <param name="prmTableName">テーブル名</param>
    ''' <returns>主キー名, 主キーが存在しない場合は Empty</returns>
    ''' <remarks></remarks>
    Public Function GetPrimaryKeyName(ByVal prmTableName As String) As String
        Const numColumnsOfTable = 7 ' primaryキーの格納されている項目位置
        Dim primaryKeyName = String.Empty
        Try
            ' Restricting by table name returns one row per key column, so a composite key yields
            ' several rows.
            Dim tb As DataTable = _con.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, prmTableName})

            ' Only the first row is read, so the other rows of a composite key are ignored; a
            ' table without a key returns String.Empty, as does any error.
            If tb.Rows.Count > 0 Then
                primaryKeyName = tb.Rows(0)(numColumnsOfTable).ToString
            End If

            Return primaryKeyName

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, "")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' 指定されたテーブルの指定されたフィールドのサイズがパラメータのカラムサイズと一致すればTRUEを返す
    ''' </summary>
    ''' <param name="prmTableName">テーブル名</param>
    ''' <param name="prmColumnName">フィールド名</param>
    ''' <param name="prmColumnLength">カラムサイズ</param>
    ''' <returns>一致　ＴＲＵＥ</returns>
    ''' <remarks></remarks>
    Public Function IsMatchColumnDigits(ByVal prmTableName As String, ByVal prmColumnName As String, ByVal prmColumnLength As Integer) As Boolean
        Const numColumnsOfTable = 13 ' columnLengthの項目位置
        Dim retRes As Boolean = False
        Try
            ' Restricting by both table and column name gives at most one row per matching column,
            ' so the loop usually checks a single value.
            Dim tb As DataTable = _con.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, prmTableName, prmColumnName})
            Dim dr As DataRow

            For i = 0 To tb.Rows.Count - 1
                dr = tb.Rows.Item(i)
                ' The schema value at position 13 is compared with the given length: a stored 50
                ' with prmColumnLength 50 gives True, with 40 gives False. The comparison is
                ' late-bound because ItemArray holds Objects.
                If prmColumnLength = dr.ItemArray(numColumnsOfTable) Then
                    retRes = True
                    Exit For
                End If
            Next i

            Return retRes

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            Log.AddErrLog(exp, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DBタイプ("ACCESS","SQLSERVER")
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>現在のDBタイプを返します</remarks>
    Public Function GetDBType() As String
        ' Nothing until ConnectAndCheck has reached its branch; afterwards "ACCESS" or
        ' "SQLSERVER", even if the Open that followed failed.
        Return _DbType
    End Function

    ''' <summary>
    ''' SQL文からDataTable生成（NonMessage=True のときは失敗しても空のデータテーブルを返す）
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal NonMessage As Boolean) As DataTable
        Try
            ' The inner overload has already logged, shown ErrMsg and reconnected before
            ' rethrowing, so NonMessage = True suppresses only the rethrow, not the message.
            Return GetDataTable(sql)
        Catch ex As Exception
            If Not NonMessage Then Throw
            ' Callers that check only Rows.Count cannot tell this from a query that returned no
            ' rows.
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' SQL文からDataTable生成（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal prms As Object()) As DataTable
        Dim dt As New DataTable
        Try
            ' Unlike GetDataTable(sql) there is no closed-state check and no delegate here, and
            ' DbDataAdapter.Fill opens a closed connection for the call and closes it again.
            Using dc As New OleDbCommand(sql, _con, _trn)
                dc.CommandTimeout = _TimeOutSecond
                ' OleDb binds parameters by position, not by name, so prms must follow the order
                ' of the ? marks: for "WHERE ID = ? AND NAME = ?" pass {id, name}. A Nothing prms
                ' throws here and takes the Catch path.
                For Each prm As Object In prms
                    ' AddWithValue infers each parameter's OleDb type from the runtime type of its
                    ' value.
                    dc.Parameters.AddWithValue("?", prm)
                Next
                Using da As New OleDbDataAdapter(dc)
                    da.Fill(dt)
                End Using
            End Using
        Catch exp As Exception
            ' As GetDataTable(sql): logged, reconnected and rethrown.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Call DBReConnect()
            Throw
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' 実行（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function ExecuteSQL(ByVal sql As String, ByVal prms As Object()) As Boolean
        Try
            Using cmd As New OleDbCommand(sql, _con, _trn)
                ' Same positional binding as the query overload, one value per ? in order; a
                ' missing value makes ExecuteNonQuery fail and take the Catch.
                For Each prm As Object In prms
                    cmd.Parameters.AddWithValue("?", prm)
                Next
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch exp As Exception
            ' As ExecuteSQL(sql): logged, the current transaction rolled back, and False returned.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBCommon." + System.Reflection.MethodBase.GetCurrentMethod.Name + " sql:" + sql + " Error:", exp, True)
            RollbackTransaction()
            Return False
        End Try
    End Function

#Region "非同期処理用デリゲート"
    ''' <summary>
    ''' Lets GetDataTableMain run through BeginInvoke and EndInvoke; used by GetDataTable(sql) and
    ''' GetDataTableVerup.
    ''' </summary>
    Public Delegate Function GetDataTableAsyncDelegete(ByVal sql As String) As DataTable
    ''' <summary>
    ''' Its string parameter exists only for the BeginInvoke call in Connect; ConnectAndCheck
    ''' ignores it.
    ''' </summary>
    Public Delegate Function GetConnectAsyncDelegete(ByVal sql As String) As Boolean

#End Region
End Class
End Namespace
