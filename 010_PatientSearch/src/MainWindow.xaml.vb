Imports LogLib

''' <summary>
''' 患者検索画面の呼び出し口。Display で検索画面を開き、選択された患者を PatientId / PatientName に返す。
''' </summary>
Public Class MainWindow
    Private Const CLASS_NAME As String = "MainWindow"
    '-----プロパティ:患者ID（キャンセル時は渡されたID）-----
    Public PatientId As String = String.Empty
    '-----プロパティ:患者名（キャンセル時は渡されたIDの登録名）-----
    Public PatientName As String = String.Empty

    '-----変数:DB-----
    Public Shared Property DB As Common.DBCommon

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' 画面表示
    ''' </summary>
    ''' <param name="prmPatientId">検索する患者ID（空なら全患者）</param>
    Public Sub Display(ByVal prmPatientId As String)
        Try
            '-----データベース接続-----
            DB = New Common.DBCommon
            ' Each Display call makes a new connection and stores it in the shared DB property,
            ' replacing the one any earlier call left there; an exception anywhere below skips
            ' Disconnect and Close, and the catch only logs and shows the error.
            DB.Connect()

            '-----Modelクラス生成（渡されたIDで検索しておく）-----
            Dim model As New PatientSearchModel(DB)
            model.SearchPatientId = prmPatientId
            ' The passed ID is used as a substring filter, so the list can also hold patients
            ' whose IDs only contain it.
            model.Search()
            ' This is preset so that a cancelled dialog still returns the passed ID.
            PatientId = prmPatientId
            For Each rec As PatientSearchModel.PatientSearchResult In model.PatientList
                ' Only an exact ID match sets the name, so an empty or unknown ID leaves
                ' PatientName empty.
                If rec.PatientId = prmPatientId Then PatientName = rec.PatientName
            Next
            '-----Viewクラス生成-----
            Dim view As New PatientSearchView(model)
            view.GrdHome.DataContext = model
            ' ShowDialog blocks until the view closes.
            view.ShowDialog()

            '-----決定時のみ選択された患者を返す-----
            If view.DialogResult = True Then
                ' These come from what IsDataSave copied when the choice was confirmed, not from
                ' the current grid selection.
                PatientId = model.PatientId
                PatientName = model.PatientName
            End If
            DB.Disconnect()
            Me.Close()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
        End Try
    End Sub
End Class
