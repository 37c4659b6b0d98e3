Imports LogLib

''' <summary>
''' 患者簡易登録画面の呼び出し口。Display で登録画面を開き、登録された患者を PatientId / PatientName に返す。
''' </summary>
''' <remarks>
''' A plain class, not a hidden window: the model reaches DB, ErrLog and OutPutErr through it, so it
''' must load without WPF too.
''' </remarks>
Public Class MainWindow
    Private Const CLASS_NAME As String = "MainWindow"
    Private Const TITLE As String = "患者簡易登録"
    '-----プロパティ:患者ID（登録しなかった場合は渡されたID）-----
    Public PatientId As String = String.Empty
    '-----プロパティ:患者名（登録しなかった場合は渡されたIDの登録名）-----
    Public PatientName As String = String.Empty

    '-----変数:DB-----
    Public Shared Property DB As Common.DBCommon

    ''' <summary>
    ''' 画面表示
    ''' </summary>
    ''' <param name="prmPatientId">登録する患者ID（初期表示）</param>
    Public Sub Display(ByVal prmPatientId As String)
        Try
            '-----データベース接続-----
            DB = New Common.DBCommon
            DB.Connect()
            PatientId = prmPatientId
            PatientName = New POCTCommon().GetPatientNameExSMBG(prmPatientId)

            '-----ViewModelクラス生成（渡されたIDを初期表示）-----
            Dim viewModel As New PatientRegistModel
            viewModel.PatientId = prmPatientId
            '-----Viewクラス生成-----
            Dim view As New PatientRegistView(viewModel)
            view.GrdHome.DataContext = viewModel
            view.ShowDialog()

            '-----登録時のみ患者を返す-----
            If view.DialogResult = True Then
                PatientId = viewModel.PatientId
                PatientName = viewModel.PatientName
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
    ''' エラーログ出力とエラーメッセージ表示
    ''' </summary>
    ''' <remarks>A failure while reporting is swallowed, so error display itself never throws.</remarks>
    Public Shared Sub OutPutErr(ByVal errMsg As String, ByVal ex As Exception)
        Try
            ErrLog(errMsg & ":" & ex.Message)
            ShowErrMessage(errMsg & vbNewLine & ex.Message)
        Catch ex2 As Exception
        End Try
    End Sub

    Private Shared Sub ShowErrMessage(ByVal prmMessage As String)
        System.Windows.MessageBox.Show(prmMessage, TITLE, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
    End Sub
End Class
