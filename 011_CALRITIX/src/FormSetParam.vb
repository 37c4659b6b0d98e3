''' <summary>
''' メータ設定画面（設定ボタンから開く。メータ設定の読出し・初期化と各メンテナンス画面を開く）
''' </summary>
''' <remarks>
''' 開いている間、メインフォームは設定状態（MStatSetting）になり、この画面が要求したメータの
''' 受信・切断・タイムアウトが blEventOnRecv / blEventOnShutComm / blEventOnTimeOut で届く。
''' 閉じると EndEvent を通知する。
''' </remarks>
Public Class FormSetParam

    Private Const CLASS_NAME As String = "FormSetParam"
    ''' <summary>
    ''' A write reply must carry this value in byte 1, or RecvWrite stops the whole write job.
    ''' </summary>
    Private Const bACK As Byte = &H6
    Private Const bNAK As Byte = &H15
    ''' <summary>応答待ちの上限（メインフォームのタイマ 100ms 単位）</summary>
    Friend Const RECV_TIMEOUT As Integer = 50

    ''' <summary>設定画面の終了通知</summary>
    Public Event EndEvent()

    ''' <summary>
    ''' Supplies the meter list, labels and the HID controller that every command goes through.
    ''' </summary>
    Private objMainForm As MainForm
    ''' <summary>開いているメンテナンス画面（HID を使う画面のみ）</summary>
    Private sSubForm As MSSubFormTemplate

    ' 設定の読出し・書込み処理
    Private intJobHIDNo As Integer = 0                      '処理中のメータ番号（0：処理なし）
    ''' <summary>
    ''' Counts blEventOnTimeOut calls since the last send; SendHID sets it to 0 and EndJob sets it
    ''' back to -1.
    ''' </summary>
    Private intWaitCnt As Integer = -1                      '応答待ちカウンタ（-1：待ちなし）
    ''' <summary>
    ''' StartRead fills this and StartWrite sets it to Nothing, so blEventOnRecv uses it to tell
    ''' whether a reply belongs to a read job or a write job.
    ''' </summary>
    Private lstReadKey As List(Of Integer)                  '読出し中のメータ設定情報取得テーブルAのキー
    ''' <summary>
    ''' One flat list for all selected meters, in meter order, each meter's commands in key order.
    ''' </summary>
    Private lstWrite As List(Of KeyValuePair(Of Integer, String)) '書込み待ち（メータ番号, コマンド）
    ''' <summary>
    ''' Indexes lstReadKey during a read and lstWrite during a write.
    ''' </summary>
    Private intJobPos As Integer
    ''' <summary>読み出したメータ設定（メータ設定情報取得テーブルAのキー → 受信データ）</summary>
    Friend dicRecvData As Dictionary(Of Integer, String)
    ''' <summary>内部処理データ（内部処理データNo → 値）</summary>
    Friend dicInternData As Dictionary(Of Integer, String)

    Public Sub New(ByVal objMainForm As MainForm)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Me.objMainForm = objMainForm
        Me.Owner = objMainForm
    End Sub

    Private Sub FormSetParam_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Raised on every kind of close, including the Close button and the window's own close
        ' box.
        RaiseEvent EndEvent()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "メインフォームからの通知"

    ''' <summary>
    ''' 受信データ通知：開いているメンテナンス画面か、読出し・書込み処理へ渡す
    ''' </summary>
    Public Function blEventOnRecv(ByVal bRecvData() As Byte, ByVal blResult As Boolean, ByVal intHIDNo As Integer) As Boolean
        ' Failed receives are not consumed, whatever their meter.
        If blResult = False Then
            Return False
        End If
        ' An open maintenance form is checked first, so replies from its meter go to it rather
        ' than to a job here.
        If sSubForm IsNot Nothing AndAlso sSubForm.intHIDNo = intHIDNo Then
            sSubForm.OnCommRecv(bRecvData)
            Return True
        End If
        ' The job may handle only the meter it addressed last; during a write this changes with
        ' each command.
        If intJobHIDNo <> 0 AndAlso intJobHIDNo = intHIDNo Then
            intWaitCnt = -1
            If lstReadKey IsNot Nothing Then
                RecvSetting(bRecvData)
            Else
                RecvWrite(bRecvData)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' メータ切断通知
    ''' </summary>
    Public Function blEventOnShutComm(ByVal intHIDNo As Integer) As Boolean
        If sSubForm IsNot Nothing AndAlso sSubForm.intHIDNo = intHIDNo Then
            ' The maintenance form handles its own meter's disconnect, and the job here is left
            ' running.
            sSubForm.ShutComm()
            Return True
        End If
        If intJobHIDNo <> 0 AndAlso intJobHIDNo = intHIDNo Then
            EndJob("Meter is disconnected.")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' タイムアウト通知（100ms 毎）：応答待ちが RECV_TIMEOUT を超えたら処理を打ち切る
    ''' </summary>
    Public Function blEventOnTimeOut() As Boolean
        If intWaitCnt < 0 Then
            Return False
        End If
        intWaitCnt += 1
        ' At 100 ms per tick and a limit of 50, a job with no reply ends on the 51st tick, about
        ' 5.1 seconds after the send.
        If intWaitCnt > RECV_TIMEOUT Then
            EndJob("Communication is abnormal.")
            Return True
        End If
        Return False
    End Function

#End Region

#Region "メータ情報"

    ''' <summary>
    ''' メインフォームのメータ情報（1～10）：接続状態、書込み可否、シリアルNo、メータ名
    ''' </summary>
    Private Sub GetMeterInfo(ByVal blEnable() As Boolean, ByVal blWritable() As Boolean, _
                             ByVal strSerialNo() As String, ByVal strMachineName() As String)
        ' Every slot from 1 to intMaxGBHID is written, so meters that are not connected are shown
        ' as disabled with no labels.
        For i As Integer = 1 To MainForm.intMaxGBHID
            If objMainForm.sMainTask(i) IsNot Nothing AndAlso objMainForm.sMainTask(i).blCheckMeterComm() Then
                blEnable(i) = True
                ' Only the write dialog in btnWriteDefault_Click uses this flag; the single-meter
                ' selection passes it nowhere.
                blWritable(i) = objMainForm.sMainTask(i).blMeterWriteEnable
                strSerialNo(i) = objMainForm.sFormControlTable(i).lblSerialNo.Text
                strMachineName(i) = objMainForm.sFormControlTable(i).lblMachineName.Text
            Else
                blEnable(i) = False
                blWritable(i) = False
                strSerialNo(i) = Nothing
                strMachineName(i) = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' 対象メータを1台選択する（FormSetParamSelHID1）。戻り値 0 はキャンセル
    ''' </summary>
    Private Function intSelectMeter() As Integer
        Dim blEnable(MainForm.intMaxGBHID) As Boolean
        Dim blWritable(MainForm.intMaxGBHID) As Boolean
        Dim strSerialNo(MainForm.intMaxGBHID) As String
        Dim strMachineName(MainForm.intMaxGBHID) As String
        Dim intSelNo(0) As Integer

        GetMeterInfo(blEnable, blWritable, strSerialNo, strMachineName)
        Using frmSel As New FormSetParamSelHID1(blEnable, strSerialNo, strMachineName, intSelNo)
            frmSel.ShowDialog(Me)
        End Using
        ' The dialog leaves 0 here when nothing was chosen.
        Return intSelNo(0)
    End Function

#End Region

#Region "メンテナンス画面"

    ''' <summary>
    ''' メータと通信するメンテナンス画面を、選択したメータで開く
    ''' </summary>
    Private Sub OpenMeterForm(ByVal frmSub As MSSubFormTemplate)
        Dim intHIDNo As Integer = intSelectMeter()
        If intHIDNo = 0 Then
            ' The form was never shown, so it is disposed here rather than left to the Finally
            ' below.
            frmSub.Dispose()
            Exit Sub
        End If
        frmSub.Init(intHIDNo, objMainForm)
        ' sSubForm must be set before ShowDialog so that replies arriving while the modal form is
        ' open reach it. The Finally clears the field and disposes the form even when the dialog
        ' throws.
        sSubForm = frmSub
        Try
            frmSub.ShowDialog(Me)
        Finally
            sSubForm = Nothing
            frmSub.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' データベースのみを扱うメンテナンス画面を開く
    ''' </summary>
    Private Sub OpenDBForm(ByVal frmSub As Form)
        ' These forms never receive HID notifications, because sSubForm is not set for them.
        Using frmSub
            frmSub.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnMachineName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMachineName.Click
        OpenMeterForm(New MSSetFormMachineName)
    End Sub

    Private Sub btnTimeSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTimeSet.Click
        OpenMeterForm(New MSSubFormTimeSet)
    End Sub

    Private Sub btnBuzzer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuzzer.Click
        OpenMeterForm(New MSSubControleBuzzer)
    End Sub

    Private Sub btnBarCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBarCode.Click
        OpenMeterForm(New MSSubControlBarCode)
    End Sub

    Private Sub btnReadInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadInput.Click
        OpenMeterForm(New MSSubReadInput)
    End Sub

    Private Sub btnContResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContResult.Click
        OpenMeterForm(New MSSubFormContResult)
    End Sub

    Private Sub btnPatientInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPatientInfo.Click
        OpenMeterForm(New MSSubFormEditPatientInfo)
    End Sub

    Private Sub btnNurseInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNurseInfo.Click
        OpenMeterForm(New MSSubFormEditNurseInfo)
    End Sub

    Private Sub btnDeleteMeasData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMeasData.Click
        OpenDBForm(New MSSubFormAllDeleteMeasData)
    End Sub

    Private Sub btnDeleteMeterData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMeterData.Click
        OpenDBForm(New MSSubFormAllDeleteMeterData)
    End Sub

    Private Sub btnDeleteOrderData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteOrderData.Click
        OpenDBForm(New MSSubFormAllDeleteOrderData)
    End Sub

    Private Sub btnDeletePatientData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeletePatientData.Click
        OpenDBForm(New MSSubFormAllDeletePatientData)
    End Sub

    Private Sub btnDeleteQcData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteQcData.Click
        OpenDBForm(New MSSubFormAllDeleteQcData)
    End Sub

    ''' <summary>
    ''' 患者検索：検索結果（患者ID・氏名）を一覧に表示する
    ''' </summary>
    Private Sub btnSearchPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchPatient.Click
        Dim clsByoto As New MyByoto
        Dim sByotoInfo As New MyByoto.ByotoInfo
        Dim aryPatientList As New ArrayList

        clsByoto.GetByotoInfo(sByotoInfo)
        Using frmSearch As New FormSubSearchPatient(sByotoInfo.UseKbn, New MyPUSetting, sByotoInfo.ByotoID, aryPatientList)
            frmSearch.ShowDialog(Me)
        End Using

        dgSetting.Rows.Clear()
        ' Each ArrayList item is cast to PatientInfo by the typed loop variable, so an item of
        ' another type throws InvalidCastException.
        For Each sPatient As MyPUSetting.PatientInfo In aryPatientList
            dgSetting.Rows.Add(sPatient.PatientID, sPatient.PatientName)
        Next
        ' If the search form added nothing, the grid stays empty and "0 patient(s)" is shown.
        lblStatus.Text = CStr(aryPatientList.Count) & " patient(s)"
    End Sub

    ''' <summary>
    ''' HCP検索：検索結果（HCP ID・氏名）を一覧に表示する
    ''' </summary>
    Private Sub btnSearchUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchUser.Click
        Dim aryUserList As New ArrayList

        Using frmSearch As New FormSubSearchUser(New MyPUSetting, aryUserList)
            frmSearch.ShowDialog(Me)
        End Using

        dgSetting.Rows.Clear()
        ' The same cast applies here, with items treated as UserInfo.
        For Each sUser As MyPUSetting.UserInfo In aryUserList
            dgSetting.Rows.Add(sUser.UserID, sUser.UserName)
        Next
        lblStatus.Text = CStr(aryUserList.Count) & " HCP(s)"
    End Sub

#End Region

#Region "メータ設定の読出し"

    ''' <summary>
    ''' メータ設定の読出し：メータ設定情報取得テーブルAのコマンドを順に送る
    ''' </summary>
    Private Sub btnReadSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadSetting.Click
        Dim intHIDNo As Integer = intSelectMeter()
        If intHIDNo = 0 Then
            Exit Sub
        End If
        StartRead(intHIDNo)
    End Sub

    Friend Sub StartRead(ByVal intHIDNo As Integer)
        ' メータのソフトバージョンで 702/703 コマンドの有無が決まる
        DefineMeterSettings.UpdateMeterSettingInfoGetTableA(Trim(objMainForm.sFormControlTable(intHIDNo).lblSoftVer.Text))

        lstReadKey = New List(Of Integer)(DefineMeterSettings.MeterSettingInfoTableA.Keys)
        ' Sorting fixes the order of commands to ascending key rather than the dictionary's
        ' enumeration order.
        lstReadKey.Sort()
        ' lstWrite is cleared, so only lstReadKey describes the running job.
        lstWrite = Nothing
        dicRecvData = New Dictionary(Of Integer, String)
        dgSetting.Rows.Clear()
        intJobHIDNo = intHIDNo
        intJobPos = 0
        ' The meter and delete groups stay disabled until EndJob, so no second job can start while
        ' this one waits for replies.
        SetJobButtons(False)
        SendRead()
    End Sub

    Private Sub SendRead()
        Dim sInfo As DefineMeterSettings.ClassMeterInfoGet = DefineMeterSettings.MeterSettingInfoTableA(lstReadKey(intJobPos))
        ' The progress count is 1-based: the first command of twelve shows "(1/12)".
        lblStatus.Text = "Reading settings... (" & CStr(intJobPos + 1) & "/" & CStr(lstReadKey.Count) & ")"
        SendHID("R" & sInfo.strCmdId & sInfo.strOption & "|")
    End Sub

    Private Sub RecvSetting(ByVal bRecvData() As Byte)
        Dim intKey As Integer = lstReadKey(intJobPos)

        If bRecvData(1) = bNAK Then
            EndJob("Communication is abnormal.")
            Exit Sub
        End If
        ' The reply is stored under its table key, cut to the table's intRecvLen starting at byte
        ' 1.
        dicRecvData(intKey) = strByte2String(bRecvData, 1, DefineMeterSettings.MeterSettingInfoTableA(intKey).intRecvLen)

        intJobPos += 1
        If intJobPos < lstReadKey.Count Then
            SendRead()
            Exit Sub
        End If

        ' 全コマンドの応答を受信：内部処理データに変換して表示
        dicInternData = dicGetInternData(dicRecvData)
        DispSetting()
        EndJob("Settings are read.")
    End Sub

    ''' <summary>
    ''' 受信データを内部処理データテーブルA（TransInfoTableA）で内部処理データに変換する
    ''' </summary>
    ''' <remarks>方法 3：項目（16進）のビット位置・ビット数の値、方法 2：数値、方法 0：文字列。
    ''' 受信していないコマンドの項目は含めない。</remarks>
    Friend Shared Function dicGetInternData(ByVal dicRecv As Dictionary(Of Integer, String)) As Dictionary(Of Integer, String)
        Dim dicIntern As New Dictionary(Of Integer, String)

        For Each sTrans As KeyValuePair(Of Integer, DefineMeterSettings.ClassTransInternFromMeterInfo) In DefineMeterSettings.TransInfoTableA
            With sTrans.Value
                ' Items of commands not in the received data, such as 702/703 left out for older
                ' soft versions, get no entry, so DispSetting shows no row for them.
                If dicRecv.ContainsKey(.intInfoTableNo) = False Then
                    Continue For
                End If
                ' Mid is 1-based: an intDStart of 1 with an intDLen of 3 takes the first three
                ' characters of the reply.
                Dim strField As String = Mid(dicRecv(.intInfoTableNo), .intDStart, .intDLen)
                Select Case .intMethod
                    Case "3"
                        ' The item value is whatever intHex2BinMultiBit extracts from the field
                        ' for the given start bit and bit count.
                        dicIntern(sTrans.Key) = CStr(intHex2BinMultiBit(strField, .intBStart, .intBLen))
                    Case "2"
                        ' Val then CInt turns "007" into "7", and non-numeric text into "0".
                        dicIntern(sTrans.Key) = CStr(CInt(Val(strField)))
                    Case Else
                        dicIntern(sTrans.Key) = Trim(strField)
                End Select
            End With
        Next

        Return dicIntern
    End Function

    ''' <summary>
    ''' 表示情報テーブル（DispInfoTableA）の順に内部処理データを表示する
    ''' </summary>
    Private Sub DispSetting()
        ' Rows appear in ascending display key, whatever order the table enumerates in.
        Dim lstKey As New List(Of Integer)(DefineMeterSettings.DispInfoTableA.Keys)
        lstKey.Sort()
        dgSetting.Rows.Clear()
        For Each intKey As Integer In lstKey
            Dim sDisp As DefineMeterSettings.ClassDispInternInfo = DefineMeterSettings.DispInfoTableA(intKey)
            ' Display entries with no converted value are skipped.
            If dicInternData.ContainsKey(sDisp.intInternInfoNo) Then
                dgSetting.Rows.Add(sDisp.strControlName, strDispValue(dicInternData(sDisp.intInternInfoNo), sDisp.intType))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 表示型による表示値（0：値そのまま、1・3：0 以外を True、2：0 を True）
    ''' </summary>
    Friend Shared Function strDispValue(ByVal strValue As String, ByVal intType As Integer) As String
        Select Case intType
            Case 1, 3
                ' Val("0") = 0 gives "False" and Val("1") gives "True"; non-numeric text counts as
                ' 0.
                Return CStr(Val(strValue) <> 0)
            Case 2
                ' Type 2 is inverted: "0" shows "True".
                Return CStr(Val(strValue) = 0)
            Case Else
                Return strValue
        End Select
    End Function

#End Region

#Region "メータ設定の初期化"

    ''' <summary>
    ''' メータ設定の初期化：書込みメータ設定テーブルBのデフォルト値を選択したメータへ書き込む
    ''' </summary>
    Private Sub btnWriteDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteDefault.Click
        Dim blEnable(MainForm.intMaxGBHID) As Boolean
        Dim blWritable(MainForm.intMaxGBHID) As Boolean
        Dim strSerialNo(MainForm.intMaxGBHID) As String
        Dim strMachineName(MainForm.intMaxGBHID) As String
        ' The dialog writes the chosen meter numbers into positions 1 and up, and their count into
        ' intMaxNo(0).
        Dim intSelNo(MainForm.intMaxGBHID) As Integer
        Dim intMaxNo(0) As Integer

        GetMeterInfo(blEnable, blWritable, strSerialNo, strMachineName)
        Using frmSel As New FormSetParamSelHID2(blEnable, blWritable, strSerialNo, strMachineName, intSelNo, intMaxNo)
            frmSel.ShowDialog(Me)
        End Using
        ' A count of 0 means nothing was chosen, and nothing is written.
        If intMaxNo(0) = 0 Then
            Exit Sub
        End If
        ' Any answer other than OK leaves the meters untouched.
        If MsgBox("Meter settings are initialized. Are you sure?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal) <> MsgBoxResult.Ok Then
            Exit Sub
        End If

        Dim lstMeter As New List(Of Integer)
        For i As Integer = 1 To intMaxNo(0)
            lstMeter.Add(intSelNo(i))
        Next
        StartWrite(lstMeter)
    End Sub

    Friend Sub StartWrite(ByVal lstMeter As List(Of Integer))
        lstWrite = New List(Of KeyValuePair(Of Integer, String))
        For Each intHIDNo As Integer In lstMeter
            ' Each meter gets the command list for its own soft version. With two meters and five
            ' commands each, lstWrite holds 10 pairs: all of the first meter's commands, then all
            ' of the second's.
            For Each strCmd As String In lstGetDefaultCommand(Trim(objMainForm.sFormControlTable(intHIDNo).lblSoftVer.Text))
                lstWrite.Add(New KeyValuePair(Of Integer, String)(intHIDNo, strCmd))
            Next
        Next
        ' Nothing here makes blEventOnRecv route replies to RecvWrite.
        lstReadKey = Nothing
        intJobPos = 0
        SetJobButtons(False)
        SendWrite()
    End Sub

    ''' <summary>
    ''' メータへ書き込むデフォルト値コマンド（キー順）。設定区分付きの行と、メータより新しい
    ''' バージョンの行は書き込まない。
    ''' </summary>
    Friend Shared Function lstGetDefaultCommand(ByVal strMeterVersion As String) As List(Of String)
        Dim lstCmd As New List(Of String)
        ' Versions are compared as numbers through Val: for a meter at "1.20" (1.2), a row at
        ' "1.30" is skipped and a row at "1.10" is written.
        Dim dblMeterVersion As Double = Val(strMeterVersion)
        Dim lstKey As New List(Of Integer)(DefineMeterSettings.MeterSettingWriteTableB.Keys)
        lstKey.Sort()

        For Each intKey As Integer In lstKey
            Dim sWrite As DefineMeterSettings.ClassWriteMeterSetting = DefineMeterSettings.MeterSettingWriteTableB(intKey)
            ' Rows with a non-zero setting division are left out of the defaults.
            If sWrite.intSPKbn <> 0 Then
                Continue For
            End If
            If Val(sWrite.strVersion) > dblMeterVersion Then
                Continue For
            End If
            ' The command is W, then the command ID, then the default data.
            lstCmd.Add("W" & sWrite.strCmdId & sWrite.strDefData)
        Next
        Return lstCmd
    End Function

    Private Sub SendWrite()
        ' The target meter is taken from each pair, so SendHID and the reply check in
        ' blEventOnRecv follow the meter of the current command.
        intJobHIDNo = lstWrite(intJobPos).Key
        lblStatus.Text = "Writing settings... No" & CStr(intJobHIDNo) & " (" & CStr(intJobPos + 1) & "/" & CStr(lstWrite.Count) & ")"
        SendHID(lstWrite(intJobPos).Value)
    End Sub

    Private Sub RecvWrite(ByVal bRecvData() As Byte)
        ' Any reply other than ACK ends the whole job, and the remaining commands, including those
        ' for other meters, are not sent.
        If bRecvData(1) <> bACK Then
            EndJob("Communication is abnormal.")
            Exit Sub
        End If
        intJobPos += 1
        If intJobPos < lstWrite.Count Then
            SendWrite()
        Else
            EndJob("Settings are initialized.")
        End If
    End Sub

#End Region

#Region "通信"

    ''' <summary>
    ''' コマンド送信（65バイト、先頭0、1バイト目から文字列）と受信待ち開始
    ''' </summary>
    Private Sub SendHID(ByVal strSend As String)
        ' The upper bound makes the array MY_REPORT_LENGTH + 1 bytes. Byte 0 stays 0, and the
        ' command text starts at index 1.
        Dim bSendData(ClassHIDForBG.MY_REPORT_LENGTH) As Byte

        FillByte(bSendData, 0)
        blString2Byte(strSend, 1, Len(strSend), bSendData, 1)
        ' The count restarts at each send, so RECV_TIMEOUT applies to each command separately.
        intWaitCnt = 0
        objMainForm.HIDCommCntr.hid_puts(intJobHIDNo, bSendData, ClassHIDForBG.MY_REPORT_LENGTH)
        objMainForm.MainMode.ReqHID(intJobHIDNo, MainModeControl.iHIDReqSett)
        objMainForm.HIDCommCntr.hid_recv_thread_entry(intJobHIDNo)
    End Sub

    ''' <summary>
    ''' 読出し・書込み処理の終了
    ''' </summary>
    Private Sub EndJob(ByVal strMessage As String)
        ' With both cleared, blEventOnTimeOut stops counting, and late replies or disconnects from
        ' the meter return False.
        intWaitCnt = -1
        intJobHIDNo = 0
        lblStatus.Text = strMessage
        SetJobButtons(True)
    End Sub

    Private Sub SetJobButtons(ByVal blEnabled As Boolean)
        ' Both groups are toggled together, so no read, write, maintenance form or delete form can
        ' open while a job waits for replies.
        grpMeter.Enabled = blEnabled
        grpDelete.Enabled = blEnabled
    End Sub

#End Region

End Class
