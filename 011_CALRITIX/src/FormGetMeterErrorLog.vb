''' <summary>
''' メータエラーログ画面（メータからエラーログを取得して POCTエラーログ情報テーブルへ保存し、
''' エラーマスタの表示許可がある項目を一覧表示する）
''' </summary>
''' <remarks>
''' 開いている間、メインフォームは状態 MStatGetErrLog になり、この画面が要求したメータの受信・
''' 切断・タイムアウトが blEventOnRecv / blEventOnShutComm / blEventOnTimeOut で届く。終了は
''' FormClosed で通知する。
''' メータのコマンド：R600|（エラーログ件数 4桁）、R601nnnn|（nnnn 件目：日時12桁・エラーID2桁・
''' 情報5桁）。
''' </remarks>
Public Class FormGetMeterErrorLog

    Private Const CLASS_NAME As String = "FormGetMeterErrorLog"
    ''' <summary>
    ''' Byte 1 of a reply holds this value when the meter refuses a command.
    ''' </summary>
    Private Const bNAK As Byte = &H15
    ''' <summary>全病棟（ErrorLogDao.lstGetDBSerialNo）</summary>
    Private Const BYOTO_ALL As String = "-9"
    ''' <summary>
    ''' One R601 reply is 12 date characters + 2 ID characters + 5 info characters = 19, which is
    ''' how blEventOnRecv slices it.
    ''' </summary>
    Friend Const ERROR_LOG_LEN As Integer = 19

    Private objMainForm As MainForm
    Private sMasterError As New MasterErrorInfoDao

    Private intJobHIDNo As Integer = 0                      '取得中のメータ番号（0：処理なし）
    ''' <summary>
    ''' The serial number is captured when the job starts, and SaveErrorLog files the received
    ''' entries under it.
    ''' </summary>
    Private strJobSerialNo As String
    Private intWaitCnt As Integer = -1                      '応答待ちカウンタ（-1：待ちなし）
    Private intLogCount As Integer = -1                     'メータのエラーログ件数（-1：件数取得中）
    Private intLogPos As Integer
    ''' <summary>
    ''' Holds the entries received in the current job; StartGetLog replaces it each time.
    ''' </summary>
    Private lstMeterLog As List(Of ErrorLogDao.ErrorLogData)

    Public Sub New(ByVal objMainForm As MainForm)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Me.objMainForm = objMainForm
        Me.Owner = objMainForm
    End Sub

    Private Sub FormGetMeterErrorLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The master table is loaded once when the form opens; the filter and texts in
        ' DispErrorLog depend on it.
        sMasterError.GetTable()
        ' Passing "" just selects the first meter, if there is one.
        LoadSerialNo("")
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "一覧表示"

    ''' <summary>
    ''' エラーログのあるメータの一覧（strSerialNo があれば選択する）
    ''' </summary>
    Private Sub LoadSerialNo(ByVal strSerialNo As String)
        Dim sDao As New ErrorLogDao
        cmbSerialNo.Items.Clear()
        For Each strItem As String In sDao.lstGetDBSerialNo(BYOTO_ALL)
            cmbSerialNo.Items.Add(strItem)
            ' The match is on "serial (" so that serial "123" does not select "1234 (...)".
            If strSerialNo <> "" AndAlso strItem.StartsWith(strSerialNo & " (") Then
                cmbSerialNo.SelectedIndex = cmbSerialNo.Items.Count - 1
            End If
        Next
        ' Clear reset the index to -1, so setting any index here raises SelectedIndexChanged,
        ' which fills the grid through DispErrorLog.
        If cmbSerialNo.SelectedIndex < 0 AndAlso cmbSerialNo.Items.Count > 0 Then
            cmbSerialNo.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmbSerialNo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSerialNo.SelectedIndexChanged
        ' 表示は "シリアルNo (病棟名, メータ名)"
        Dim strItem As String = CStr(cmbSerialNo.SelectedItem)
        ' The text before " (" is the serial number; "A123 (Ward 1, Meter 2)" gives "A123".
        DispErrorLog(Split(strItem, " (")(0))
    End Sub

    ''' <summary>
    ''' メータのエラーログを新しい順に表示する（エラーマスタで表示許可 "1" のものだけ）
    ''' </summary>
    Friend Sub DispErrorLog(ByVal strSerialNo As String)
        Dim sDao As New ErrorLogDao
        sDao.GetErrorLog(strSerialNo)

        dgErrorLog.Rows.Clear()
        For Each sLog As ErrorLogDao.ErrorLogData In sDao.sErrorLog
            ' Only entries whose display flag in the master is "1" are shown; all received entries
            ' are still saved.
            If sMasterError.strGetErrorDispEnable2(sLog.strErrorID, sLog.strErrorInfo) <> "1" Then
                Continue For
            End If
            dgErrorLog.Rows.Add(strDispDate(sLog.strErrorDate), _
                                sMasterError.strGetErrorNo2(sLog.strErrorID, sLog.strErrorInfo), _
                                sMasterError.strGetErrorExplanation2(sLog.strErrorID, sLog.strErrorInfo))
        Next
    End Sub

    ''' <summary>
    ''' 日時（yyyyMMddHHmm）の表示 "yyyy/MM/dd HH:mm"。形式が違えばそのまま
    ''' </summary>
    Private Function strDispDate(ByVal strDate As String) As String
        Dim dtDate As DateTime
        ' A 12-digit value that parses as a date is shown with slashes and a colon. Anything else
        ' is shown unchanged, so a malformed meter value is still visible.
        If DateTime.TryParseExact(strDate, "yyyyMMddHHmm", Nothing, Globalization.DateTimeStyles.None, dtDate) Then
            Return dtDate.ToString("yyyy/MM/dd HH:mm")
        End If
        Return strDate
    End Function

#End Region

#Region "メータからの取得"

    Private Sub btnGetLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLog.Click
        ' The arrays have upper bound intMaxGBHID, so the index is the meter number (1 and up) and
        ' element 0 is unused.
        Dim blEnable(MainForm.intMaxGBHID) As Boolean
        Dim strSerialNo(MainForm.intMaxGBHID) As String
        Dim strMachineName(MainForm.intMaxGBHID) As String
        ' The selection dialog writes the chosen meter number into this one-element array; 0 means
        ' nothing was chosen.
        Dim intSelNo(0) As Integer

        For i As Integer = 1 To MainForm.intMaxGBHID
            If objMainForm.sMainTask(i) IsNot Nothing AndAlso objMainForm.sMainTask(i).blCheckMeterComm() Then
                blEnable(i) = True
                strSerialNo(i) = objMainForm.sFormControlTable(i).lblSerialNo.Text
                strMachineName(i) = objMainForm.sFormControlTable(i).lblMachineName.Text
            End If
        Next
        Using frmSel As New FormSetParamSelHID1(blEnable, strSerialNo, strMachineName, intSelNo)
            frmSel.ShowDialog(Me)
        End Using
        If intSelNo(0) = 0 Then
            Exit Sub
        End If
        StartGetLog(intSelNo(0))
    End Sub

    Friend Sub StartGetLog(ByVal intHIDNo As Integer)
        ' This must be set first, because SendHID addresses this meter and blEventOnRecv accepts
        ' replies only from it.
        intJobHIDNo = intHIDNo
        strJobSerialNo = Trim(objMainForm.sFormControlTable(intHIDNo).lblSerialNo.Text)
        lstMeterLog = New List(Of ErrorLogDao.ErrorLogData)
        ' -1 makes blEventOnRecv treat the first reply as the entry count.
        intLogCount = -1
        btnGetLog.Enabled = False
        lblStatus.Text = "Reading error log..."
        SendHID("R" & DefineMeterSettings.CmdIdMeter600 & "|")
    End Sub

    Public Function blEventOnRecv(ByVal bRecvData() As Byte, ByVal blResult As Boolean, ByVal intHIDNo As Integer) As Boolean
        ' Failed receives, replies while no job runs, and replies from other meters return False
        ' and change nothing here.
        If blResult = False OrElse intJobHIDNo = 0 OrElse intJobHIDNo <> intHIDNo Then
            Return False
        End If
        ' Any reply stops the timeout count until the next send resets it to 0.
        intWaitCnt = -1
        If bRecvData(1) = bNAK Then
            EndJob("Communication is abnormal.")
            Return True
        End If

        If intLogCount < 0 Then
            ' 件数の応答
            intLogCount = CInt(Val(strByte2String(bRecvData, 1, 4)))
            intLogPos = 0
        Else
            ' 1件分の応答
            Dim strLog As String = strByte2String(bRecvData, 1, ERROR_LOG_LEN)
            ' Mid is 1-based: characters 1-12 are the date, 13-14 the error ID and 15-19 the info.
            lstMeterLog.Add(ErrorLogDao.SetNewErrorLogData(Mid(strLog, 1, 12), Mid(strLog, 13, 2), Mid(strLog, 15, 5)))
        End If

        ' With a count of 3, entries 0001, 0002 and 0003 are requested in turn. After the third
        ' entry arrives, intLogPos equals 3, so the log is saved. That takes one count request
        ' plus three entry requests.
        If intLogPos < intLogCount Then
            intLogPos += 1
            lblStatus.Text = "Reading error log... (" & CStr(intLogPos) & "/" & CStr(intLogCount) & ")"
            SendHID("R" & DefineMeterSettings.CmdIdMeter601 & Format(intLogPos, "0000") & "|")
        Else
            SaveErrorLog()
        End If
        Return True
    End Function

    ''' <summary>
    ''' 取得したエラーログのうち、まだ保存されていないものを保存して表示する
    ''' </summary>
    Private Sub SaveErrorLog()
        Dim sDao As New ErrorLogDao
        Dim lstNew As New List(Of ErrorLogDao.ErrorLogData)
        Dim strSerialNo As String = strJobSerialNo

        Try
            sDao.GetErrorLog(strSerialNo)
            For Each sLog As ErrorLogDao.ErrorLogData In lstMeterLog
                ' An entry counts as already stored only when its date, ID and info all match a
                ' stored entry for the same serial number, so reading a meter again adds only its
                ' new entries.
                Dim blExist As Boolean = sDao.sErrorLog.Exists(Function(x) x.strErrorDate = sLog.strErrorDate AndAlso _
                                                                           x.strErrorID = sLog.strErrorID AndAlso _
                                                                           x.strErrorInfo = sLog.strErrorInfo)
                If Not blExist Then
                    lstNew.Add(sLog)
                End If
            Next
            sDao.AddList(strSerialNo, lstNew)
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "SaveErrorLog", 1, "Error log save error." & ex.Message)
            EndJob("Error log could not be saved.")
            Exit Sub
        End Try

        ' The meter list is reloaded, and this meter is selected again, so a meter saving its
        ' first entries now appears in the list.
        EndJob(CStr(lstNew.Count) & " error log(s) are saved.")
        LoadSerialNo(strSerialNo)
    End Sub

    Public Function blEventOnShutComm(ByVal intHIDNo As Integer) As Boolean
        ' Only a disconnect of the meter being read ends the job; other meters return False.
        If intJobHIDNo <> 0 AndAlso intJobHIDNo = intHIDNo Then
            EndJob("Meter is disconnected.")
            Return True
        End If
        Return False
    End Function

    Public Function blEventOnTimeOut() As Boolean
        If intWaitCnt < 0 Then
            Return False
        End If
        intWaitCnt += 1
        ' The limit is FormSetParam's RECV_TIMEOUT of 50 ticks, so the job ends on the 51st tick
        ' without a reply.
        If intWaitCnt > FormSetParam.RECV_TIMEOUT Then
            EndJob("Communication is abnormal.")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' コマンド送信（65バイト、先頭0、1バイト目から文字列）と受信待ち開始
    ''' </summary>
    Private Sub SendHID(ByVal strSend As String)
        ' The upper bound makes the array MY_REPORT_LENGTH + 1 bytes. Byte 0 stays 0, and the
        ' command text starts at index 1.
        Dim bSendData(ClassHIDForBG.MY_REPORT_LENGTH) As Byte

        FillByte(bSendData, 0)
        blString2Byte(strSend, 1, Len(strSend), bSendData, 1)
        ' The count restarts at each send, so the timeout measures the wait for this command
        ' alone.
        intWaitCnt = 0
        objMainForm.HIDCommCntr.hid_puts(intJobHIDNo, bSendData, ClassHIDForBG.MY_REPORT_LENGTH)
        objMainForm.MainMode.ReqHID(intJobHIDNo, MainModeControl.iHIDReqSett)
        objMainForm.HIDCommCntr.hid_recv_thread_entry(intJobHIDNo)
    End Sub

    Private Sub EndJob(ByVal strMessage As String)
        ' Clearing both stops the timeout count and makes later replies or disconnects from the
        ' meter return False.
        intWaitCnt = -1
        intJobHIDNo = 0
        lblStatus.Text = strMessage
        btnGetLog.Enabled = True
    End Sub

#End Region

End Class
