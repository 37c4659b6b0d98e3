' Shows a modal dialog where the user picks an Access file or a SQL Server database as the data
' source, shows the stored settings, and writes the chosen settings back to the settings config.
' The constructor stores the DBCommonVer2 helper first, because loading, the connection test and
' saving all call into it. On first render, SetDBSettingInput fills the controls from the config.
' The save click runs IsAllCheck and then SaveDBInfo, and only on success sets DialogResult to
' True before closing. The Closing handler uses that DialogResult to decide whether to ask the
' user to confirm leaving without finished settings.
Imports System.Data.OleDb
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Microsoft.Win32
Imports System.Windows.Controls.Primitives

Imports ExSMBG2.Common
Imports LogLib

Public Class DBSettingView

    Private Const CLASS_NAME As String = "DBSettingView"

    ''' <summary>
    ''' Database helper passed to the constructor; it builds SQL Server connection strings and
    ''' splits a stored connection string back into server, database, user and password.
    ''' </summary>
    Private DB As DBCommonVer2

    ''' <summary>
    ''' Snapshot of the values as loaded, taken at the end of SetDBSettingInput after the controls
    ''' are filled; an empty string means the config had no value for that field.
    ''' </summary>
    Private InitDbType As String
    Private InitDbPath As String
    Private InitServerName As String
    Private InitDbName As String
    Private InitUserId As String
    Private InitPassword As String

    ''' <summary>
    ''' Populating handler for the path box: each keystroke lists the folders under the typed path
    ''' plus any exsmbg2.mdb file in that folder.
    ''' </summary>
    Private Sub Smbg_DB_Populating()
        ' 入力パスのサブフォルダの一覧とAccessファイルを表示する
        SetFileAutoComplete(Me.txtDbPath, "exsmbg2.mdb")
    End Sub

    ''' <summary>
    ''' パスより下位のディレクトリ一覧とAccessファイル一覧を取得し、AutoCompleteBoxに表示する
    ''' </summary>
    Private Sub SetFileAutoComplete(ByVal prmTarget As AutoCompleteBox,
                                        ByVal prmSearchDeiection As String)


        Dim TargetDir As String
        Dim SubDirectorys() As String

        ' The typed text is used as the folder to list, so suggestions only appear once the text
        ' is an existing directory; until then the method returns without calling
        ' PopulateComplete.
        TargetDir = prmTarget.Text

        If System.IO.Directory.Exists(TargetDir) = False Then Return

        ' ディレクトリ一覧の取得
        Try
            ' Only the immediate subfolders are listed; a folder that cannot be read or accessed
            ' just gives no suggestions.
            SubDirectorys = System.IO.Directory.GetDirectories(TargetDir, "*.*", IO.SearchOption.TopDirectoryOnly)
        Catch ex As UnauthorizedAccessException
            Return
        Catch ex As IO.IOException
            Return
        End Try
        Dim ImageCol As New List(Of String)
        For i As Integer = 0 To (From x In SubDirectorys).Count - 1
            ' Folders get a trailing backslash so that choosing one leaves the user typing inside
            ' it; for example, typing C:\Data with subfolder Old gives the item C:\Data\Old\.
            ImageCol.Add(SubDirectorys(i) & "\")
        Next

        ' ファイル一覧の取得
        Dim SearchedFiles As String() = System.IO.Directory.GetFiles(TargetDir, prmSearchDeiection)
        ' Files come after the folders, so for C:\Data holding exsmbg2.mdb the list ends with
        ' C:\Data\exsmbg2.mdb.
        For j As Integer = 0 To (From x In SearchedFiles).Count - 1
            ImageCol.Add(SearchedFiles(j))
        Next

        prmTarget.ItemsSource = ImageCol
        ' Tells the AutoCompleteBox that the new ItemsSource is ready, which ends the populating
        ' it started.
        prmTarget.PopulateComplete()

    End Sub

    ''' <summary>
    ''' DBの設定が中途半端な状態での終了する際の確認
    ''' </summary>
    Private Sub DBSettingView_Closing(sender As Object,
                                      e As System.ComponentModel.CancelEventArgs) _
                                     Handles Me.Closing

        ' DialogResult is a nullable Boolean; it is unset when the window is closed by the close
        ' button or Button_Click_1, and True only after a successful save.
        If Me.DialogResult = False Or Me.DialogResult Is Nothing Then

            If MessageBox.Show("Database connection setting is not completed. Stop startup process.",
                               _MsgCaption,
                               MessageBoxButton.OKCancel,
                               MessageBoxImage.Information,
                               MessageBoxResult.Cancel,
                               MessageBoxOptions.ServiceNotification) = MessageBoxResult.Cancel Then

                ' Choosing Cancel keeps the dialog open; choosing OK lets the close go ahead with
                ' the settings unsaved.
                e.Cancel = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' 接続文字列の現設定を画面にセットする
    ''' </summary>
    Private Sub DBSettingView_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Try
            ' Loading runs after the first render, so the window is already visible when any error
            ' message appears.
            SetDBSettingInput()
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Info_FormLoad, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.OutPutErr("DBSettingView_ContentRendered Error", ex)

        End Try
    End Sub

    ''' <summary>
    ''' 画面に現DB設定をセット
    ''' </summary>
    Private Sub SetDBSettingInput()

        Try

            ' The stored DBKind decides which fields are filled; any value other than Access or
            ' SQLServer leaves both radio buttons and all inputs as designed.
            Dim DBKind As String = ExSMBG2.Common.XML.GetValueBySettingConfig("dataSources", "DBKind")
            InitDbType = DBKind

            If DBKind = "Access" Then
                rdoAccess.IsChecked = True

                Dim dbPath = ExSMBG2.Common.XML.GetValueBySettingConfig("dataSources", "dbPath")
                txtDbPath.Text = dbPath

            End If

            If DBKind = "SQLServer" Then
                rdoSqlServer.IsChecked = True
                Dim ConStr = ExSMBG2.Common.XML.GetValueBySettingConfig("dataSources", "connectionString")
                ' The SQL Server fields are not stored separately; each is taken back out of the
                ' saved connection string by the helper.
                txtServerName.Text = DB.GetServerName(ConStr)
                txtDbName.Text = DB.GetDbName(ConStr)
                txtUserId.Text = DB.GetUserName(ConStr)
                txtPassword.Password = DB.GetPassword(ConStr)

            End If

            ' Snapshot taken after both branches, so fields belonging to the other database type
            ' are stored as whatever the controls already held.
            InitDbPath = txtDbPath.Text
            InitServerName = txtServerName.Text
            InitDbName = txtDbName.Text
            InitUserId = txtUserId.Text
            InitPassword = txtPassword.Password

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Debug_Err, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.OutPutErr("SetDBSettingInput Error", ex)

        End Try

    End Sub


    ''' <summary>
    ''' [Server]で名前を指定された接続先に接続できるかどうかを試し、できればメッセージボックスを表示する
    ''' </summary>
    Private Sub BtnConnectTest_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnConnectTest.Click

        ' Empty required fields stop the test before any connection is tried; IsAllCheck has
        ' already shown the message and moved focus.
        If IsAllCheck() = False Then
            Return
        End If

        Try
            ' The test always uses the SQL Server fields, whichever radio button is checked.
            If IsSqlServerConnect() = True Then

                MessageBox.Show("It is successfully connected.",
                                _MsgCaption,
                                MessageBoxButton.OK,
                                MessageBoxImage.Information,
                                MessageBoxResult.OK,
                                MessageBoxOptions.ServiceNotification)

            Else

                MessageBox.Show("Unable to connect.",
                                _MsgCaption,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning,
                                MessageBoxResult.OK,
                                MessageBoxOptions.ServiceNotification)

            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Info_ButtonClick, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' [Server]で名前を指定された接続先に接続できるかどうかを試し、成功であればTrue、失敗であればFalseをかえす
    ''' </summary>
    ''' <returns>[Server]で名前を指定された接続先に接続できるかどうか:Boolean</returns>
    Private Function IsSqlServerConnect() As Boolean

        ' Created before the Try so the Finally block always has a connection to close and
        ' dispose.
        Dim cn As New OleDb.OleDbConnection

        ' Wait cursor for the whole attempt; the Finally block resets it whether the attempt
        ' succeeds or fails.
        Mouse.OverrideCursor = Cursors.Wait

        Try

            Dim serverName As String = txtServerName.Text
            Dim dbName As String = txtDbName.Text
            Dim userName As String = txtUserId.Text
            Dim password As String = txtPassword.Password

            cn = New OleDb.OleDbConnection
            cn.ConnectionString = DB.GetSQlServerConnectionString(serverName, dbName, userName, password)
            ' Adds a 3-second limit to the generated string, for example giving ...;Connect
            ' Timeout=3, so an unreachable server fails fast instead of waiting out the provider
            ' default.
            cn.ConnectionString += ";Connect Timeout=" & 3
            cn.Open()
            ' Success means only that Open did not throw; the connection is closed again right
            ' away in Finally.
            Return True

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Debug_Err, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Any failure is logged and reported as False, so the caller shows one generic message
            ' for every kind of connection error.
            Return False

        Finally
            cn.Close()
            cn.Dispose()
            cn = Nothing
            Mouse.OverrideCursor = Nothing

        End Try

    End Function


    ''' <summary>
    ''' DBの保存場所をユーザーに選択させる。
    ''' </summary>
    Private Sub BtnMoveDb_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnMoveDb.Click


        '■最初にカレントフォルダを記憶しておきます
        Dim curDir As String = IO.Directory.GetCurrentDirectory

        Try

            '▽ファイル選択ダイアログをインスタンス化します
            Dim dlg = New OpenFileDialog

            '●ファイル選択ダイアログに初期に表示されるディレクトリ

            If Me.txtDbPath.Text() <> "" Then
                dlg.InitialDirectory = IO.Path.GetDirectoryName(Me.txtDbPath.Text())
            Else
                ' With no path entered, the dialog starts in the parent of the current folder; for
                ' example, C:\App\bin gives C:\App.
                dlg.InitialDirectory = IO.Path.GetDirectoryName(curDir)
            End If

            '●ファイルの種類:
            dlg.Filter = "Access database|ExSMBG2.MDB"

            '●ファイル選択ダイアログのタイトル(フォーム名部分の文字)
            dlg.Title = "Select database to use."

            '▽普通に「開く」ダイアログを表示します
            If dlg.ShowDialog() = True Then

                ' The full selected path replaces the text box content; it is saved only when the
                ' user later saves.
                Me.txtDbPath.Text = dlg.FileName

            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Info_ButtonClick, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' The Finally below puts the current directory back as it was before the dialog ran,
            ' even after an error, because file dialogs can change the process current folder.
            My.Application.OutPutErr("BtnMoveDb_Click Error:", ex)
        Finally
            '■カレントフォルダを元に戻す
            System.IO.Directory.SetCurrentDirectory(curDir)

        End Try

    End Sub

    ''' <summary>
    ''' 画面を見て、必須項目がすべて入力されていればTrue、入力されていないのであればFalseをかえす
    ''' </summary>
    ''' <returns>必須項目がすべて入力されているかどうか:Boolean</returns>
    Private Function IsAllCheck() As Boolean

        Try

            ' Access needs only the file path; whitespace-only text counts as empty because of
            ' Trim.
            If rdoAccess.IsChecked = True AndAlso txtDbPath.Text.Trim = "" Then

                MessageBox.Show("Enter the current database location.",
                                _MsgCaption,
                                MessageBoxButton.OK,
                                MessageBoxImage.Information,
                                MessageBoxResult.OK,
                                MessageBoxOptions.ServiceNotification)
                txtDbPath.Focus()
                ' In a Boolean function, Nothing returns False, which is what callers test for;
                ' the Catch path also ends with the default False.
                Return Nothing
            End If

            ' SQL Server fields are checked in screen order, and only the first empty one is
            ' reported and focused.
            If rdoSqlServer.IsChecked = True Then

                If txtServerName.Text.Trim = "" Then

                    MessageBox.Show("Enter server name to connect.",
                                    _MsgCaption,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information,
                                    MessageBoxResult.OK,
                                    MessageBoxOptions.ServiceNotification)
                    txtServerName.Focus()
                    Return Nothing
                End If

                If txtDbName.Text.Trim = "" Then

                    MessageBox.Show("Enter database name.",
                                    _MsgCaption,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information,
                                    MessageBoxResult.OK,
                                    MessageBoxOptions.ServiceNotification)
                    txtDbName.Focus()
                    Return Nothing
                End If

                If txtUserId.Text.Trim = "" Then

                    MessageBox.Show("Enter user name.",
                                    _MsgCaption,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information,
                                    MessageBoxResult.OK,
                                    MessageBoxOptions.ServiceNotification)
                    txtUserId.Focus()
                    Return Nothing
                End If

                If txtPassword.Password.Trim = "" Then

                    MessageBox.Show("Enter password.",
                                    _MsgCaption,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information,
                                    MessageBoxResult.OK,
                                    MessageBoxOptions.ServiceNotification)
                    txtPassword.Focus()
                    Return Nothing
                End If

            End If

            ' Also reached when neither radio button is checked, since no field is then required.
            Return True

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Debug_Err, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try
    End Function


    ''' <summary>
    ''' DB接続情報をファイルに保存する
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        ' Saving stops before any config write if a required field is empty.
        If IsAllCheck() = False Then
            Return
        End If

        Try
            If SaveDBInfo() = False Then

                MessageBox.Show("Unable to save database connection information.",
                                _MsgCaption,
                                MessageBoxButton.OK,
                                MessageBoxImage.Information,
                                MessageBoxResult.OK,
                                MessageBoxOptions.ServiceNotification)


            Else
                MessageBox.Show("Database connection information is saved.",
                                _MsgCaption,
                                MessageBoxButton.OK,
                                MessageBoxImage.Information,
                                MessageBoxResult.OK,
                                MessageBoxOptions.ServiceNotification)


                ' Setting DialogResult to True before closing is what lets the Closing handler
                ' skip its confirmation prompt.
                Me.DialogResult = True
                Me.Close()

            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Info_ButtonClick, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.OutPutErr("Button_Click Error", ex)
        End Try

    End Sub

    ''' <summary>
    ''' 現在の画面に指定されている情報をもとに接続文字列等を設定し、DB接続に使用する
    ''' </summary>
    ''' <returns>設定がすべて正しく保存できた(されていた)のであればTrue、それ以外はFalse</returns>
    Private Function SaveDBInfo() As Boolean

        Dim ConnectionString As String

        ' Each branch writes its keys one at a time and returns False on the first failed write,
        ' so keys written before it keep their new values.
        If rdoAccess.IsChecked = True Then

            '**********
            '* DB種類 *
            '**********

            Dim result As Boolean
            result = ExSMBG2.Common.XML.SetValueBySettingConfig("dataSources", "DBKind", "Access")
            If result = False Then
                Return result
            End If


            '***************
            '* 接続文字列  *
            '***************

            ConnectionString = DBCommonVer2.GetMdbConnectionString()
            ' The Access connection string comes from the helper with no arguments, so it does not
            ' use the path in the text box; the path is stored on its own under dbPath.
            result = ExSMBG2.Common.XML.SetValueBySettingConfig("dataSources", "connectionString", ConnectionString)
            If result = False Then
                Return result
            End If

            '*****************
            '* Database完全名*
            '*****************

            result = ExSMBG2.Common.XML.SetValueBySettingConfig("dataSources", "dbPath", txtDbPath.Text)
            If result = False Then
                Return result
            End If

        End If

        ' The SQL Server branch writes only DBKind and connectionString, so any dbPath stored
        ' before stays in the config.
        If rdoSqlServer.IsChecked = True Then

            '**********
            '* DB種類 *
            '**********

            Dim result As Boolean
            result = ExSMBG2.Common.XML.SetValueBySettingConfig("dataSources", "DBKind", "SQLServer")
            If result = False Then
                Return result
            End If

            '***************
            '* 接続文字列  *
            '***************

            Dim serverName As String = txtServerName.Text
            Dim dbName As String = txtDbName.Text
            Dim userName As String = txtUserId.Text
            Dim password As String = txtPassword.Password

            ' The password is part of the stored connection string, which SetDBSettingInput later
            ' splits to fill the password box.
            ConnectionString = DB.GetSQlServerConnectionString(serverName, dbName, userName, password)
            result = ExSMBG2.Common.XML.SetValueBySettingConfig("dataSources", "connectionString", ConnectionString)
            If result = False Then
                Return result
            End If

        End If

        ' Also returned when neither radio button is checked, in which case nothing is written.
        Return True
    End Function

    ''' <summary>
    ''' 画面を閉じる(設定を保存せず終了)
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As System.Windows.RoutedEventArgs)
        ' DialogResult stays unset here, so Closing asks the user to confirm stopping.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Caption shared by every message box this dialog shows.
    ''' </summary>
    Private _MsgCaption As String = "SMBG Viewer"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB">Database操作クラス</param>
    Public Sub New(ByVal prmDB As DBCommonVer2)

        InitializeComponent()

        ' Must be set here, before ContentRendered fires, because loading the settings calls into
        ' this helper.
        Me.DB = prmDB

    End Sub

End Class
