' Starts the import form: it checks the settings, picks the CSV folder, starts the timers, opens
' the main database and the chart MDB, prepares a background worker, then sends the window to the
' tray. The settings fields are read only after CheckBeforeEntryDB succeeds. The Disposed handler
' removes the tray icon and closes both connections. ReConnect later closes and reopens only the
' main database, checking the settings again each time.
Imports PatientImport.Frm_Parameter
Imports LogLib.LogOperation
Imports LogLib.Common

Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

    Public WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon


    ''' <summary>
    ''' Closes in reverse order of startup: tray icon, then MDB, then database. Exceptions are
    ''' swallowed so a failed close cannot surface while the form is disposing.
    ''' </summary>
    Private Sub Frm_PatientImport_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            DelNotifyIcon()
            DisConnectKarteMdb()
            DisConnectDb()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' フォームのLoadイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Frm_PatientImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Dim strMessage As String = String.Empty

            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim ver As Version = asm.GetName().Version
            Lbl_Version.Text = "Ver " & ver.Major & "." & ver.Minor & "." & ver.Revision

            ' True marks the startup call. On failure the message is logged only if one was set,
            ' and the tray icon is removed first so no stale icon stays after the process exits
            ' with -1.
            If CheckBeforeEntryDB(strMessage, True) = False Then   '起動時
                If strMessage <> String.Empty Then
                    Output_LocalLogMsg(strMessage)
                End If

                DelNotifyIcon()
                Environment.Exit(-1)
            End If

            If mstrOmronLink = "1" Then
                P_CsvSavePath = mstrCsvSavePathOmron
            Else
                P_CsvSavePath = mstrCsvSavePath
            End If

            G_GTermName = System.Environment.MachineName  ' 端末名

            Txt_TimerInterval.Text = mstrTimer

            ' If the value is not numeric, Timer1 and the buttons keep their designer state.
            If IsNumeric(Txt_TimerInterval.Text) = True Then
                Timer1.Enabled = False
                ' The setting is in seconds, so "2.5" becomes 2500 ms. A value past the Int32
                ' range makes CInt throw, and the Catch block closes the form.
                Timer1.Interval = CInt(CLng(CDbl(Txt_TimerInterval.Text) * 1000))
                Timer1.Enabled = True

                ' While the timer runs, only the stop button stays usable.
                Txt_TimerInterval.Enabled = False
                Cmd_TimerStop.Enabled = True
                Cmd_TimerSet.Enabled = False
            End If

            TimerOptimization.Enabled = False
            TimerOptimization.Interval = 60000 '60秒に1度
            TimerOptimization.Enabled = True

            Txt_Path.Text = P_CsvSavePath
            Txt_Path.AutoCompleteMode = AutoCompleteMode.Suggest
            Txt_Path.AutoCompleteSource = AutoCompleteSource.AllSystemSources

            chkRegistMode.Checked = mblnRegistMode
            chkNonDataPatientDelete.Checked = mblnNonDataPatientDelete

            ' Both connections must be open before ReloadDBInfo reads from them.
            ConnectDb()

            'レセコン患者マスタテーブルから得る患者ID,氏名（漢字。なければ日本語）の情報
            ConnectKarteMdb()

            ReloadDBInfo()

            ' The worker is only created here and is not started. isDoWork is reset to match.
            Worker = New System.ComponentModel.BackgroundWorker
            With Worker
                .WorkerReportsProgress = True
                .WorkerSupportsCancellation = True
            End With

            isDoWork = False

            '患者表示種別カラム(PTINFKSI)を使用しないように仕様変更
            If mstrTableName = MC_EASCKJ_EATBKJ Then
                btnDelPatient.Enabled = False
            End If

            ' With no taskbar button, the form is reached through the tray icon. The taskbar button
            ' goes first: changing ShowInTaskbar remakes the window, which Mono waits for forever on a
            ' minimized one.
            Me.ShowInTaskbar = False
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized

        Catch ex As Exception
            ' Any startup failure is logged with the method name. Both connections are then closed
            ' and the form is shut.
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
            DisConnectKarteMdb()
            DisConnectDb()
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns False instead of exiting, because the check is called with False rather than the
    ''' startup flag. The MDB connection is left as it is. The CSV path is worked out again in case
    ''' the settings changed. True is returned only when ConnectDb completes without throwing.
    ''' </summary>
    Private Function ReConnect() As Boolean

        Try
            Dim strMessage As String = String.Empty

            DisConnectDb()

            If CheckBeforeEntryDB(strMessage, False) = False Then
                If strMessage <> String.Empty Then
                    Output_LocalLogMsg(strMessage)
                End If
                Return False
            End If

            If mstrOmronLink = "1" Then
                P_CsvSavePath = mstrCsvSavePathOmron
            Else
                P_CsvSavePath = mstrCsvSavePath
            End If

            ConnectDb()

            Return True

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name + " Error:" + ex.Message)
            Return False
        End Try

    End Function

End Class
