Imports System.Windows
Imports ExSMBG2.Common
Imports LogLib

''' <summary>
''' 起動画面: 設定ファイルのバージョンアップ、DB接続(できなければDB設定画面)、DBのバージョンアップ、初期データの設定を順に行う
''' </summary>
Public Class MainWindow

    Private Const CLASS_NAME As String = "MainWindow"

    ''' <summary>
    ''' Connection opened in ContentRendered and shared by the version-up and initial-data steps;
    ''' Closed disconnects it only when it was created.
    ''' </summary>
    Private DB As DBCommonVer2

    Private Sub MainWindow_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Try
            ' 設定ファイル(SMBG.config)を現在の構成に
            Using cfgVerUp As New ConfigVersionUp
                cfgVerUp.VersionUp()
            End Using

            ' DB接続。接続できない(DB未設定を含む)ときはDB設定画面で設定し直す。設定しなければ起動をやめる
            DB = New DBCommonVer2
            ' Connect is retried on the same DB object after each accepted setting dialog; the
            ' dialog receives that object, and the loop leaves only on a successful Connect or a
            ' cancelled dialog.
            Do
                Try
                    DB.Connect()
                    Exit Do
                Catch ex As Exception
                    LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Debug_Err, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                    Dim dbSetting As New DBSettingView(DB)
                    dbSetting.Owner = Me
                    ' ShowDialog returns a nullable Boolean; False or Nothing (cancel or window
                    ' closed) both stop startup here.
                    If dbSetting.ShowDialog() <> True Then
                        Me.Close()
                        Return
                    End If
                End Try
            Loop

            ' DBのバージョンアップ(Access / SQL Server)
            Using dbVerUp As New DBVersionUp(DB)
                ' Only the exact text "SQLSERVER" takes the SQL Server path; every other DB type
                ' string takes VersionUp.
                If DB.GetDBType() = "SQLSERVER" Then
                    dbVerUp.VersionUpSqlsever()
                Else
                    dbVerUp.VersionUp()
                End If
            End Using

            ' 初期データの設定
            Using initData As New InitDataSet(DB)
                initData.DataSetting()
            End Using

            txtStatus.Text = "The database is up to date."

        Catch ex As Exception
            ' バージョンアップ途中のDBでは起動を続けない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Debug_Err, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' A failure in the config upgrade, DB upgrade or initial data ends startup after
            ' logging and reporting.
            My.Application.OutPutErr("Startup Error", ex)
            Me.Close()
        End Try
    End Sub

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' DB is still Nothing when the config upgrade threw before the connection object was made.
        If DB IsNot Nothing Then
            DB.Disconnect()
        End If
    End Sub

End Class
