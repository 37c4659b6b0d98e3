' Brings the SQL Server database schema up to the current version. VersionUpSqlsever checks for
' each bookkeeping table and calls its Make method when it is absent. It then makes
' DBVersionUpLog.SEQ an identity column and runs the older hard-coded steps, chosen by comparing
' the stored version as a string. After that, ApplyDBVersionUp walks DBVersionUp.sql block by
' block: each block is picked by the version read back from the database and run in one
' transaction by ExecuteDBVersionSQLCommands. Failures are logged and rethrown to the caller.
Imports System.Data.SqlClient
Imports System.Windows
Imports LogLib
Imports ExSMBG2.Common

Partial Public Class DBVersionUp
    Implements IDisposable

    Private Const CLASS_NAME As String = "DBVersionUp"

    ''' <summary>
    ''' Database helper given to the constructor; it runs the queries and supplies the connection
    ''' string for the version-up transactions.
    ''' </summary>
    Private DB As DBCommonVer2
    ''' <summary>
    ''' Stays empty until VersionUpSqlsever reads it; ShowErrMsgBox prints whatever it holds at that
    ''' moment.
    ''' </summary>
    Private _DbVersion As String = ""
    ''' <summary>
    ''' Joined to the application base directory, so the script must ship next to the executable.
    ''' </summary>
    Private Const DBVersionUpSQLFileName As String = "DBVersionUp.sql"

    ''' <summary>
    ''' DBVersionUp0_0_50の初期値設定を実行するかを示すフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private IsSetInitData_DBVersionUp0_0_50Flg As Boolean = False

    Private Conn As String

    Private disposedValue As Boolean

    ''' <summary>
    ''' Only stores the helper; no query runs until VersionUpSqlsever is called.
    ''' </summary>
    Public Sub New(ByVal prmDB As DBCommonVer2)
        DB = prmDB

    End Sub

    ''' <summary>
    ''' The steps must run in this order: the later checks read DBVersionUpLog and the version
    ''' tables created above them.
    ''' </summary>
    Sub VersionUpSqlsever()
        Try
            If Me.isExistsTable("M_VERSION") = False Then
                Me.MakeMVersion(True)
            End If

            If Me.isExistsTable("DBVersion") = False Then
                Me.MakeDBVersion(True)
                ' Gives a fresh version table its starting row, so GetNowDBVersionString has a
                ' record to read later.
                Using daoDBVersion As New Common.DBVersionDao(DB)
                    daoDBVersion.Regist("0", "0", "0")
                End Using
            End If

            If Me.isExistsTable("DBVersionUpLog") = False Then
                Me.MakeDBVersionLog(True)
            Else
                ' An existing log table goes through AddDBVersionLog_TermId instead of being
                ' recreated.
                Me.AddDBVersionLog_TermId(True)
            End If
            If Me.isExistsTable("DBVersionUpPoctLog") = False Then
                Me.MakeDBVersionUpPoctLog(True)
            End If


            Dim strsql As String
            ' Rows(0) assumes SEQ exists; an empty result raises an exception, which the Catch
            ' below logs and rethrows.
            strsql = "SELECT name, column_id,is_identity from sys.columns where object_Id = OBJECT_ID('[DBVersionUpLog]','U') and name='SEQ' "
            Dim dt As DataTable = DB.GetDataTable(strsql, False)
            Dim bl As Boolean = CBool(Common.Text.NullConvertNothing(dt.Rows(0).Item("is_identity")))
            If bl = False Then
                ' SQL Server cannot turn an existing column into IDENTITY, so SEQ is dropped and
                ' re-added; old SEQ values are lost and existing rows are renumbered.
                strsql = "ALTER TABLE DBVersionUpLog DROP COLUMN SEQ"
                DB.ExecuteSQL(strsql, False)
                strsql = " ALTER TABLE DBVersionUpLog ADD  SEQ int IDENTITY "
                DB.ExecuteSQL(strsql, False)
            End If

            _DbVersion = Me.GetDbVersion()

            If Me._DbVersion = "" Then
                Me.VersionUp00020SqlServer()
            End If
            If Me._DbVersion < "002.000.001.031" Then
                Me.VersionUpChareng(True)
            End If


            If Me._DbVersion < "002.000.001.038" Then
                Me.VersionUpCharengSend(True)
            End If

            ' Uses <= rather than <, so a database already at 041 also goes through SetDbVersion.
            If Me._DbVersion <= "002.000.001.041" Then
                Me.SetDbVersion()
            End If

            ''************************************************************************
            '     DBVersionUp0_0_50の初期値設定を後で行うか設定する
            ''************************************************************************
            Me.SetInitData_DBVersionUp0_0_50Flg()
            '***************************************
            '  DBVersionUp実行
            '***************************************
            Dim ErrorString As String = ""
            ' ApplyDBVersionUp appends its errors into ErrorString, and the text becomes this
            ' exception's message.
            If Me.ApplyDBVersionUp(ErrorString) = False Then
                Throw New Exception(ErrorString)
            End If

            '************************************************************************
            '    DBVersionUp0_0_50の初期値設定を行う 
            '************************************************************************
            If Me.IsSetInitData_DBVersionUp0_0_50Flg = True Then
                Me.SetInitData_DBVersionUp0_0_50()
            End If

        Catch ex As Exception
            ' The error is logged and then rethrown unchanged, so the caller decides how to report
            ' it.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DEBUG_LOG, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' ShowErrMsgBox: DBバージョンアップのエラーをメッセージボックスに表示します
    ''' </summary>
    ''' <param name="MethodName">[In]該当メソッド名</param>
    ''' <param name="errMsg">[In]エラーメッセージ</param>
    ''' <param name="strSQL">[In]該当SQL文字列</param>
    Private Sub ShowErrMsgBox(ByVal MethodName As String, ByVal errMsg As String, ByVal strSQL As String)
        Dim errText As String = String.Empty

        errText = errText & "DBversion:" & _DbVersion & vbCrLf
        errText = errText & "Function name:" & MethodName & vbCrLf
        errText = errText & "Error description:" & errMsg
        ' The SQL line is added only when a non-blank statement is passed.
        If Trim(strSQL) <> String.Empty Then
            errText = errText & vbCrLf
            errText = errText & "SQL:" & strSQL
        End If

        ' The box is modal, so the calling thread waits until the user presses OK.
        MessageBox.Show(errText, My.Application.Info.AssemblyName, MessageBoxButton.OK, _
                                    MessageBoxImage.Error, MessageBoxResult.OK, _
                                    MessageBoxOptions.ServiceNotification)

    End Sub

    ''' <summary>
    ''' GetNowDBVersionString:現在のDBバージョンを文字列として取得する.
    ''' </summary>
    ''' <returns>[Out]バージョン情報(取得できない場合999.999.999 を返す)</returns>
    ''' <remarks>999.999.999 が返った時はエラーとする</remarks>
    Private Function GetNowDBVersionString() As String
        ' Sentinel value that callers compare against to detect a failed read.
        Dim result As String = "999.999.999"
        Try
            Using daoDBVersion As New Common.DBVersionDao(DB)
                ''記録したバージョン情報を取得する(GetDBVersionString）
                Dim recDBVersion As DBVersionDao.Record = daoDBVersion.GetDBVersionString()

                ' The parts are not padded; major 1, minor 2, revision 3 gives "1.2.3". This is
                ' not the padded format used in _DbVersion.
                result = recDBVersion.DBMajorNo.ToString.Trim & "." & recDBVersion.DBMinorNo.ToString.Trim & _
                                      "." & recDBVersion.DBRevisionNo.ToString.Trim

            End Using
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DEBUG_LOG, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' A read failure yields this value, which the caller treats as an error.
            result = "999.999.999"

        End Try

        ' ''現行DBが取得できない場合は (999.999.999)を返す
        Return result

    End Function

    ''' <summary>
    ''' ApplyDBVersionUp:DBVersionUpSQLファイルに記述されたバージョンアップSQLを実行する
    ''' </summary>
    ''' <param name="ErrMessage">[IN]エラーメッセージ(ByRef)</param>
    ''' <returns>[Out]True  :正常実行
    '''[Out]False :異常</returns>
    ''' <remarks>DBバージョンを更新しながら処理を継続する</remarks>
    Private Function ApplyDBVersionUp(ByRef ErrMessage As String) As Boolean
        ' Despite its name, this holds the full path of the script file.
        Dim CurDir As String = AppDomain.CurrentDomain.BaseDirectory & DBVersionUpSQLFileName
        Dim strContents As String = ""
        Try
            If IO.File.Exists(CurDir) = False Then
                ErrMessage = "DBVersionUp.sqlファイルが見つかりません。"
                Return False
            End If
            ''SQLファイル全体を文字列に読込む
            strContents = My.Computer.FileSystem.ReadAllText(CurDir, System.Text.Encoding.GetEncoding("Shift_JIS"))

            Dim NowDBVersion As String = ""
            Dim PrevDBVersion As String = ""

            ''現在DBバージョンを取得する
            NowDBVersion = GetNowDBVersionString()
            ' Stops before anything runs if the starting version cannot be read.
            If NowDBVersion = "999.999.999" Then
                ErrMessage = ErrMessage & "DB version could not be read."
                Return False
            End If
            PrevDBVersion = NowDBVersion

            Dim SearchStartString As String = ""
            Dim SearchEndString As String = ""

            Dim StartPos As Long = 0
            Dim EndPos As Long = 0
            Dim Sqlcommands As String = ""

            'START と END で囲まれた部分を抜き出しSQL文として処理
            SearchStartString = String.Format("/* Ver.{0} START */", NowDBVersion)
            SearchEndString = String.Format("/* Ver.{0} END */", NowDBVersion)

            ' The text between markers runs from the first character after the START line's line
            ' break up to just before END. If the START marker sits at position 10 with length 21,
            ' StartPos is 10+21+2=33. A missing END marker makes EndPos 0, so the length is
            ' negative; Mid then throws, and the Catch turns that into a False return.
            Do While strContents.IndexOf(SearchStartString) >= 0
                ''該当文字列が無くなるまで処理を継続
                StartPos = InStr(1, strContents, SearchStartString, CompareMethod.Text) + Len(SearchStartString) + 2
                EndPos = InStr(1, strContents, SearchEndString, CompareMethod.Text)

                ''SQLコマンドを抜き出す
                Sqlcommands = Mid(strContents, CInt(StartPos), CInt(EndPos - StartPos))

                ''DBバージョンアップ用のSQLコマンドを実行する
                If Me.ExecuteDBVersionSQLCommands(NowDBVersion, Sqlcommands, ErrMessage) = False Then
                    Return False
                End If

                ' ''次のバージョンのDB
                NowDBVersion = GetNowDBVersionString()
                If NowDBVersion = "999.999.999" Then
                    ErrMessage = ErrMessage & "DB version could not be read."
                    Return False
                End If
                ' If a block leaves the version unchanged, the loop ends instead of re-running the
                ' same block forever, and the method returns True.
                If PrevDBVersion = NowDBVersion Then
                    Exit Do
                End If
                PrevDBVersion = NowDBVersion

                SearchStartString = String.Format("/* Ver.{0} START */", NowDBVersion)
                SearchEndString = String.Format("/* Ver.{0} END */", NowDBVersion)

            Loop

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DEBUG_LOG, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Errors from the loop are added to any message text gathered earlier, not written
            ' over it.
            ErrMessage = ErrMessage & "処理失敗[" & ex.Message & "]"
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' ExecuteDBVersionSQLCommands:SQL文を1つのトランザクションで実行する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ExecuteDBVersionSQLCommands(ByRef NowDBVersion As String, _
                                               ByRef SQLCommands As String, _
                                               ByRef ErrMessage As String) As Boolean
        Dim result As Boolean = True
        Dim RetBoolean As Boolean = False
        ' This local connection is separate from the DB helper, so the transaction covers only
        ' this block's statements.
        Dim Conn As New SqlConnection
        Dim Comm As SqlCommand = Conn.CreateCommand()

        Conn.ConnectionString = DB.GetConnectionStringFromVersionUp()

        ' Open sits outside the Try blocks; a failure here propagates to ApplyDBVersionUp, which
        ' catches it and returns False.
        Conn.Open()
        Dim Trans As SqlTransaction
        Try
            Trans = Conn.BeginTransaction
            Comm.Transaction = Trans
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DEBUG_LOG, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Resources are released here because the Finally below is not reached on this path.
            ErrMessage = ErrMessage & "Error occurred when update DB version(" & NowDBVersion & ")" & vbCrLf
            ErrMessage = ErrMessage & "----    Error details    ----" & vbCrLf & ex.Message & vbCrLf
            Comm.Dispose()
            Conn.Close()
            Conn.Dispose()
            Return False
        End Try
        Dim OneStmt() As String = Split(SQLCommands, "/*SQL Split*/")
        For Each s As String In OneStmt
            If s.Trim = "" Then
                Continue For
            End If
            Try
                Comm.CommandText = s
                Comm.ExecuteNonQuery()

            Catch ex As Exception
                ''エラーが発生したら処理を中断する
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DEBUG_LOG, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                ErrMessage = ErrMessage & "Error occurred when update DB version(" & NowDBVersion & ")" & vbCrLf
                ErrMessage = ErrMessage & "----    Error details    ----" & vbCrLf & ex.Message & vbCrLf
                ErrMessage = ErrMessage & "----    Failing to issue SQL statements   ----" & vbCrLf & s & vbCrLf
                ' The first failing statement stops the loop, and its text is recorded in the
                ' message for diagnosis.
                result = False
                Exit For

            End Try
        Next

        Try
            ' Either every statement in the block commits or none does.
            If result = False Then
                Trans.Rollback()
                RetBoolean = False
            Else
                Trans.Commit()
                RetBoolean = True
            End If
        Finally
            ' The connection is closed whether Commit or Rollback succeeded or threw.
            Comm.Dispose()
            Conn.Close()
            Conn.Dispose()
        End Try
        Return RetBoolean

    End Function

End Class
