Option Explicit On

Imports System.Data.OleDb
Imports LogLib

Namespace Common
''' <summary>
''' Connection to the external patient-record database. Server, database name, account and file path
''' come from the InfkarteOption record, and only the timeout comes from the setting file.
''' </summary>
Public Class DBCommonKarte

#Region "Constant declaration"
    ''' <summary>
    ''' Log entries and error messages from this class appear under DBAccessKarte.
    ''' </summary>
    Const CLASS_NAME As String = "DBAccessKarte"

    ''' <summary>
    ''' Created on the first Connect and reused by later Connect calls, so it is never replaced once
    ''' made; every query, schema read and transaction in the class runs on this one connection.
    ''' </summary>
    Dim _con As OleDbConnection = Nothing

    ''' <summary>
    ''' Set only by BeginTransaction and passed to every command built in this class, so all
    ''' commands join the pending transaction until CommitTransaction or RollbackTransaction clears
    ''' it.
    ''' </summary>
    Dim _trn As OleDbTransaction = Nothing

    ''' <summary>Accessパスワード</summary>
    Const _PassWordString As String = ";User ID=Admin; Jet OLEDB:Database Password='<ACCESS_DB_PASSWORD>'"

#End Region

    ''' <summary>
    ''' Access = 0, SqlServer = 1. Any KnjDbtype other than SqlServer takes the Access branch.
    ''' </summary>
    Public Enum KnjDbtypeDiv As Integer
        Access
        SqlServer
    End Enum

    ''' <summary>DB接続先の型("ACCESS"、"SQLSERVER")</summary>
    Private _DbType As String

    ''' <summary>クエリータイムアウト値</summary>
    Private _TimeOutSecond As Object = 5

    ''' <summary>SetMdbで指定されたAccessファイル（指定時は KnjDbPath より優先）</summary>
    Private _Mdb As String

    ''' <summary>
    ''' Does no setup: Connect must succeed before any query, and SetMdb must be called before
    ''' Connect to change which Access file is opened.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Picks the provider from KnjDbtype, builds the connection string, then opens the shared
    ''' connection. Setting ConnectionString on an OleDbConnection that is already open throws, so a
    ''' caller must Disconnect before connecting again.
    ''' </summary>
    Public Sub Connect(ByVal prmRec As DataInfKarteOptionDao.InfkarteOption)
        Dim prmConnectionString As String = ""
        Try
            If _con Is Nothing Then
                _con = New OleDbConnection
            End If

            ''オプションからDB設定を取得
            If prmRec.KnjDbtype = KnjDbtypeDiv.SqlServer Then
                _DbType = "SQLSERVER"
                Dim prmConnectTimeout As String
                ' Only the SQL Server branch reads this setting; the Access branch gets no connect
                ' timeout.
                prmConnectTimeout = XML.GetValueBySettingConfig("dataSources", "connectTimeout")
                If prmConnectTimeout = "" Then
                    ' Falls back to 3 seconds when the shared connectTimeout setting is empty.
                    prmConnectTimeout = "3"
                End If
                ''ConnectionString取得
                prmConnectionString = GetSqlServerConnectionString(prmRec.KnjServer, prmRec.KnjDbname, prmRec.KnjUser, prmRec.KnjPass)
                ' Example: an empty connectTimeout setting appends ";Connect Timeout=3;" after the
                ' string from GetSqlServerConnectionString.
                prmConnectionString += ";Connect Timeout=" + prmConnectTimeout + ";"
            Else
                ''Accessのとき
                _DbType = "ACCESS"
                prmConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False; Data Source="
                ' A path given through SetMdb wins; when _Mdb is Nothing or empty, the path from
                ' the option record is used.
                prmConnectionString += If(String.IsNullOrEmpty(_Mdb), prmRec.KnjDbPath, _Mdb)
                ' Appends the fixed user and password clause, so every Access file opened here
                ' gets the same credentials.
                prmConnectionString += _PassWordString
            End If
            _con.ConnectionString = prmConnectionString
            _con.Open()

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBAccessKarte." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            ' Unlike DBCommon.Connect, the failure is shown and then thrown to the caller.
            Throw New Exception("DBCommonKarte Connect Error", exp)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the connection but keeps the object and leaves _trn as it is, so a later Connect can
    ''' reopen the same instance.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If Not IsNothing(_con) Then
                _con.Close()
            End If

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBAccessKarte." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Throw New Exception("Disconnect Error", exp)
        End Try

    End Sub

    ''' <summary>
    ''' Runs GetDataTableMain through a delegate, but EndInvoke is called at once and blocks, so the
    ''' caller still waits for the query to finish. An exception from GetDataTableMain comes back
    ''' out of EndInvoke and is caught below.
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String) As DataTable
        Dim dt As New DataTable

        Try

            ' Checks for Nothing as well as Closed, so a never-connected instance is handled here.
            If _con Is Nothing OrElse _con.State = ConnectionState.Closed Then
                ' The exception has no message, so the log entry below holds little more than the
                ' SQL text.
                Throw New Exception
            End If

            Dim iar As IAsyncResult
            Dim GetDataTableMainDel As GetDataTableAsyncDelegete = AddressOf GetDataTableMain

            iar = GetDataTableMainDel.BeginInvoke(sql, Nothing, Nothing)
            dt = GetDataTableMainDel.EndInvoke(iar)
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message + "sql:" + sql)
            ' Errors are logged, shown and then rethrown, so the caller can tell a failure from
            ' a query with no rows.
            My.Application.ErrMsg("DBAccessKarte." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Throw
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Does the query itself with no check on the connection state; the overload that takes
    ''' NonMessage calls it directly.
    ''' </summary>
    Private Function GetDataTableMain(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Try
            Using dc As New OleDbCommand(sql, _con, _trn)
                ' _TimeOutSecond is an Object that starts at 5, so each command gets a 5 second
                ' timeout unless the field is changed.
                dc.CommandTimeout = _TimeOutSecond
                Using da As New OleDbDataAdapter(dc)
                    da.SelectCommand.Connection = _con
                    da.Fill(dt)
                End Using

            End Using

            Return dt
        Catch exp As Exception
            ' A failure is logged and shown here, then again in GetDataTable, so one error gives
            ' two entries.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message + "sql:" + sql)
            My.Application.ErrMsg("DBAccessKarte." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared, so a connection string can be built without an instance; only the string building
    ''' sits inside the Try.
    ''' </summary>
    Public Shared Function GetSqlServerConnectionString(ByVal prmServerName As String _
                                                 , ByVal prmDbName As String _
                                                 , ByVal prmUser As String _
                                                 , ByVal prmPass As String _
                                                 ) As String
        Try
            Dim resSql As String = ""

            ' Example: server SRV1, database KARTE gives "Provider=SQLOLEDB; Data Source=SRV1;
            ' Database=KARTE; User ID=...". Values are inserted as given, so a value containing
            ' ';' changes how the string is parsed.
            resSql = "Provider=SQLOLEDB; Data Source=" _
            + prmServerName + "; Database=" _
            + prmDbName + "; User ID=" _
            + prmUser + "; Password=" _
            + prmPass + ";"

            Return resSql
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("DBAccessKarte." & System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:", ex, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the table list from the provider's schema and compares each TABLE_NAME with the given
    ''' name using VB string "=". If _con is Nothing, the error is caught and False is returned.
    ''' </summary>
    Public Function IsExistsTable(ByVal prmTableName As String) As Boolean
        IsExistsTable = False

        Try
            ' Views and system tables are excluded.
            Dim tb As DataTable = _con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            For i = 0 To tb.Rows.Count - 1

                If tb.Rows(i)("TABLE_NAME").ToString = prmTableName Then
                    IsExistsTable = True
                    Exit For
                End If
            Next i

            Return IsExistsTable

        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message)
            My.Application.ErrMsg("DBAccessKarte." + System.Reflection.MethodBase.GetCurrentMethod.Name + " Error:", exp, True)
            ' Errors and a missing table both give False.
            Return False
        End Try
    End Function

#Region "呼び出し形式"

    ''' <summary>
    ''' Only the next Connect that takes the Access branch uses this path; a connection that is
    ''' already open is not affected.
    ''' </summary>
    Public Sub SetMdb(ByVal strMdb As String)
        _Mdb = strMdb
    End Sub

    ''' <summary>
    ''' Returns "ACCESS" or "SQLSERVER" once Connect has chosen a branch, and Nothing before that.
    ''' </summary>
    Public Function GetDbType() As String
        Return _DbType
    End Function

    ''' <summary>
    ''' Shared so it can be called on a possibly Nothing instance; it is True only when the
    ''' connection exists and its state is Open.
    ''' </summary>
    Public Shared Function IsDBConnect(ByVal prmDb As DBCommonKarte) As Boolean
        Return prmDb IsNot Nothing AndAlso prmDb._con IsNot Nothing AndAlso prmDb._con.State = ConnectionState.Open
    End Function

    ''' <summary>
    ''' NonMessage=False のときは失敗を呼び出し元へ投げ、True のときは空のデータテーブルを返す。
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal NonMessage As Boolean) As DataTable
        Try
            ' GetDataTableMain has already logged and shown the error before this catch decides
            ' whether to rethrow it.
            Return GetDataTableMain(sql)
        Catch exp As Exception
            If Not NonMessage Then Throw
            ' With NonMessage True, a failed query and a query with no rows both give an empty
            ' table.
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' データテーブル取得（値は ? のパラメータで順に渡す）
    ''' </summary>
    Public Function GetDataTable(ByVal sql As String, ByVal prms As Object()) As DataTable
        ' OleDb binds parameters by position and ignores the "?" name, so prms must follow the
        ' order of the ? marks in sql. There is no logging here, and passing Nothing for prms
        ' makes the For Each throw.
        Dim dt As New DataTable
        Using dc As New OleDbCommand(sql, _con, _trn)
            dc.CommandTimeout = _TimeOutSecond
            For Each prm As Object In prms
                dc.Parameters.AddWithValue("?", prm)
            Next
            Using da As New OleDbDataAdapter(dc)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Returns True on any completed execution, whatever the number of rows affected. A failure is
    ''' always logged, then rethrown unless NonMessage is True, in which case False is returned.
    ''' </summary>
    Public Function ExecuteSQL(ByVal sql As String, Optional ByVal NonMessage As Boolean = False) As Boolean
        Try
            Using dc As New OleDbCommand(sql, _con, _trn)
                dc.CommandTimeout = _TimeOutSecond
                dc.ExecuteNonQuery()
            End Using
            Return True
        Catch exp As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.COMMONLOG, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, exp.Message + "sql:" + sql)
            If Not NonMessage Then Throw
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Needs an open connection. OleDb allows one pending transaction per connection, so calling
    ''' this again before commit or rollback throws.
    ''' </summary>
    Public Sub BeginTransaction()
        _trn = _con.BeginTransaction
    End Sub

    Public Sub CommitTransaction()
        Try
            ' The Finally clears _trn even if Commit throws, so later commands run outside any
            ' transaction.
            If _trn IsNot Nothing Then _trn.Commit()
        Finally
            _trn = Nothing
        End Try
    End Sub

    Public Sub RollbackTransaction()
        Try
            ' Calling this with no pending transaction does nothing.
            If _trn IsNot Nothing Then _trn.Rollback()
        Finally
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>前後の空白を除き、「'」を「''」に変換する</summary>
    Public Function ConvertStrTrim(ByVal prmStr As String) As String
        ' Returns "" for Nothing, so the result can always be placed between quotes in SQL text.
        If IsNothing(prmStr) Then Return ""
        ' Example: "  O'Neil " becomes "O''Neil", which is a valid SQL string literal once quoted.
        Return Trim(prmStr).Replace("'", "''")
    End Function

#End Region

#Region "非同期処理用デリゲート"
    ''' <summary>
    ''' The signature matches GetDataTableMain so that GetDataTable(sql) can call it through
    ''' BeginInvoke and EndInvoke.
    ''' </summary>
    Public Delegate Function GetDataTableAsyncDelegete(ByVal sql As String) As DataTable

#End Region
End Class
End Namespace
