Imports LogLib
Imports OrderRegist.Common

''' <summary>
''' 依頼簡易登録画面の呼び出し口。Display で登録画面を開き、登録された依頼を OrderId / OrderDate /
''' PatientId / PatientName / ReturnValue に返す。
''' </summary>
''' <remarks>
''' A plain class, not a hidden window: the model reaches DB, AddLog and ErrLog through it, so it
''' must load without WPF too. Until a save, the properties hold what Display was given.
''' </remarks>
Public Class MainWindow
    Private Const CLASS_NAME As String = "MainWindow"
    Private Const TITLE As String = "依頼簡易登録"
    '-----プロパティ:依頼番号-----
    Public OrderId As String = String.Empty
    '-----プロパティ:実施日(yyyyMMdd)-----
    Public OrderDate As String = String.Empty
    '-----プロパティ:患者ID-----
    Public PatientId As String = String.Empty
    '-----プロパティ:患者名-----
    Public PatientName As String = String.Empty
    '-----プロパティ:登録した依頼（カンマ区切り、登録しなかった場合は空）-----
    Public ReturnValue As String = String.Empty

    '-----変数:DB-----
    Public Shared Property DB As Common.DBCommon

    ''' <summary>
    ''' 画面表示
    ''' </summary>
    ''' <param name="prmMode">0:新規登録 / Update:更新 / Add_Existing:既存の依頼番号に登録</param>
    ''' <param name="prmOrderNo">依頼番号（初期表示）</param>
    ''' <param name="prmPatientId">患者ID（初期表示）</param>
    ''' <param name="prmPatientName">患者名（初期表示）</param>
    ''' <param name="prmOrderDate">実施日（空なら今日）</param>
    ''' <param name="prmTimeZone">時間帯（初期表示）</param>
    Public Sub Display(ByVal prmMode As Structures.TransDiv, ByVal prmOrderNo As String, ByVal prmPatientId As String, ByVal prmPatientName As String, ByVal prmOrderDate As String, ByVal prmTimeZone As Structures.TimeZoneDiv)
        Try
            OrderId = prmOrderNo
            OrderDate = Common.Text.GetDateYMD(prmOrderDate)
            PatientId = prmPatientId
            PatientName = prmPatientName

            '-----データベース接続-----
            DB = New Common.DBCommon
            DB.Connect()

            '-----ViewModelクラス生成（渡された値を初期表示）-----
            Dim viewModel As New OrderRegistViewModel
            viewModel.RegistModeIns = prmMode
            viewModel.OrderId = prmOrderNo
            viewModel.PatientId = prmPatientId
            If prmPatientName <> String.Empty Then viewModel.PatientName = prmPatientName
            If prmOrderDate <> String.Empty Then viewModel.OrderDate = prmOrderDate
            viewModel.DefOrderTzIndex = prmTimeZone
            '-----Viewクラス生成-----
            Dim view As New OrderRegistView(viewModel)
            view.GrdHome.DataContext = viewModel
            view.ShowDialog()

            '-----登録時のみ依頼を返す-----
            If view.DialogResult = True Then
                OrderId = viewModel.OrderId
                OrderDate = Common.Text.GetDateYMD(viewModel.OrderDate)
                PatientId = viewModel.PatientId
                PatientName = viewModel.PatientName
                ReturnValue = viewModel.ReturnValue
            End If
            DB.Disconnect()

        Catch ex As Exception
            OutPutErr(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error", ex)
        End Try
    End Sub

    ''' <summary>
    ''' エラーログ出力
    ''' </summary>
    Public Shared Sub ErrLog(ByVal prmMessage As String)
        LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, prmMessage)
    End Sub

    ''' <summary>
    ''' エラーログ出力（動作ログとエラーログファイル）
    ''' </summary>
    Public Shared Sub AddLog(ByVal prmMessage As String, ByVal ex As Exception)
        ErrLog(prmMessage & ":" & ex.Message)
        Log.AddErrLog(ex, prmMessage)
    End Sub

    ''' <summary>
    ''' エラーログ出力とエラーメッセージ表示
    ''' </summary>
    ''' <remarks>A failure while reporting is swallowed, so error display itself never throws.</remarks>
    Public Shared Sub OutPutErr(ByVal errMsg As String, ByVal ex As Exception)
        Try
            AddLog(errMsg, ex)
            ShowErrMessage(errMsg & vbNewLine & ex.Message)
        Catch ex2 As Exception
        End Try
    End Sub

    Private Shared Sub ShowErrMessage(ByVal prmMessage As String)
        System.Windows.MessageBox.Show(prmMessage, TITLE, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
    End Sub
End Class
