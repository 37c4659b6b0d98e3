' Drives the main instrument-monitoring window. It loads the ward, environment and data-master
' records, binds each instrument slot's display controls, and creates one ClassMainFormTask per
' table slot. Button clicks, USB, HID receive, database-completion and timeout events then go
' through TaskDispatch, which picks a handler from TaskTable by the current intMainStat and the
' event number. InitDB loads the records that SetVisibleEachButton reads. InitForm builds the
' tasks before starting Timer1. While the settings or meter error-log form is open, MainMode's
' per-table request state decides whether HID traffic goes to that form or to the instrument's
' task.
Imports System.Runtime.InteropServices.Marshal
Imports CALRITIX.Common
Imports CALRITIX.Parameter
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Initialization process"

    ''' <summary>
    ''' Initialize form.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub InitForm()
        ' One handler covers the whole sequence, so a failure at any step logs the error, shows a
        ' modal message and skips the remaining steps, including starting Timer1.
        Try
            Dim clsByoto As New Parameter.MyByoto
            Dim intTableNo As Integer
            Dim intRetCD As Integer
            Dim bvByoto As Parameter.MyByoto.ByotoInfo
            bvByoto = New Parameter.MyByoto.ByotoInfo

            ' GetByotoInfo fills bvByoto and signals failure with -1; any other return is treated
            ' as success.
            intRetCD = clsByoto.GetByotoInfo(bvByoto)

            If intRetCD = -1 Then
                MyCommon.OutputLog(CLASS_NAME, "InitForm", 1, "Error occurred when obtaining meter ward information." + clsByoto.Message)

                ' On a read failure the ward labels are hidden through SetMainButton(False), but
                ' the function buttons are still re-evaluated from the environment settings.
                lblByotoName.Text = "DB obtaining error"
                'メインボタンの表示
                SetMainButton(False)

            Else
                ' The ward labels are shown only when UseKbn is "1". An empty ward name still
                ' shows them, with "Unspecified" as the text. UseKbn other than "1" hides them.
                If bvByoto.UseKbn = "1" Then
                    If bvByoto.ByotoName.Equals("") = False Then
                        lblByotoName.Text = bvByoto.ByotoName
                        'メインボタンの表示
                        SetMainButton(True)
                    Else
                        lblByotoName.Text = "Unspecified"
                        'メインボタンの表示
                        SetMainButton(True)
                    End If
                Else
                    lblByotoName.Text = "Unspecified"
                    'メインボタンの表示
                    SetMainButton(False)
                End If
            End If

            'Initialization of form control table
            Call InitFormControlTable()

            'Initialization of task instance
            For intTableNo = 1 To intMaxGBHID
                ' Each task gets its table number and its own control-table slot.
                ' InitFormControlTable must therefore have run, and does just above. Slots run
                ' from 1 to intMaxGBHID; index 0 is not used.
                sMainTask(intTableNo) = New ClassMainFormTask(Me, intTableNo, sFormControlTable(intTableNo))
            Next
            'Initialization of instrument operation object
            For intTableNo = 1 To intMaxGBHID
                ' Construction and HID initialisation are done in two separate passes, so every
                ' slot from 1 to intMaxGBHID holds a task before the first initformHID call.
                sMainTask(intTableNo).initformHID()
            Next

            '動作開始
            Timer1.Interval = 100
            ' The timer starts last because timeout handlers such as TaskProc0107 loop over every
            ' sMainTask entry, and those entries exist only after the loops above.
            Timer1.Start()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "InitForm", 1, "Error occurred when initializing the form." + ex.Message)
            MsgBox("Error occurred when initializing the form." + vbCrLf + ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
        End Try
    End Sub

    ''' <summary>
    ''' メインボタンの状態を設定する
    ''' </summary>
    ''' <param name="bByotoFlg"></param>
    ''' <remarks></remarks>
    Private Sub SetMainButton(ByVal bByotoFlg As Boolean)

        '病棟名の保持
        If bByotoFlg = True Then
            ' bByotoFlg controls only the ward title and name labels. The function buttons below
            ' are recalculated whatever its value.
            lblByotoTitle.Visible = True
            lblByotoName.Visible = True
        Else
            lblByotoTitle.Visible = False
            lblByotoName.Visible = False
        End If

        '各ボタンの表示
        Call SetVisibleEachButton()

    End Sub

    ''' <summary>
    ''' Each character of the machine's ApprovalSetting string, counted from 1 by Mid, switches one
    ''' button. Positions 2 to 6 control the approval, report, meter list, error-log and settings
    ''' buttons. Positions 7 and 8 apply only when barcodes are enabled. If the setting is
    ''' "01010000", position 2 shows lblBtnMeasResult, position 3 hides lblBtnMeasMaster, position 4
    ''' shows lblBtnMeterList, and the rest stay hidden. A string too short for a position makes Mid
    ''' return "", so that button is hidden.
    ''' </summary>
    Private Sub SetVisibleEachButton()
        Dim strApprovalSetting As String

        '初期値設定
        lblBtnUnregist.Visible = False
        ' These two buttons are hidden first because the barcode block below can only turn them
        ' on, never off.
        lblBtnOrder.Visible = False

        'Get user settings
        Using InfPoctEnvironmentDao As New InfPoctEnvironmentDao
            ' The environment record is read again on every call, so changes saved while the
            ' settings form was open take effect when EndSetParam calls this method.
            mclsInfPoctEnvRec = InfPoctEnvironmentDao.GetInfPoctEnvData(System.Environment.MachineName)
        End Using
        strApprovalSetting = mclsInfPoctEnvRec.ApprovalSetting

        '承認ボタン
        If Mid(strApprovalSetting, 2, 1) = "1" Then
            lblBtnMeasResult.Visible = True
        Else
            lblBtnMeasResult.Visible = False
        End If

        '報告ボタン（感染症報告）
        If Mid(strApprovalSetting, 3, 1) = "1" Then
            lblBtnMeasMaster.Visible = True
        Else
            lblBtnMeasMaster.Visible = False
        End If

        'Measurement Device List
        If Mid(strApprovalSetting, 4, 1) = "1" Then
            lblBtnMeterList.Visible = True
        Else
            lblBtnMeterList.Visible = False
        End If

        'Meter ErrorLog Download button
        If Mid(strApprovalSetting, 5, 1) = "1" Then
            MyBtnGetMeterErrorLog.Visible = True
        Else
            MyBtnGetMeterErrorLog.Visible = False
        End If


        '設定
        If Mid(strApprovalSetting, 6, 1) = "1" Then
            lblBtnSetting.Visible = True
        Else
            lblBtnSetting.Visible = False
        End If

        'バーコード有りの場合
        If mclsDataMasterRec.BarCordId = "1" Then

            ' The unregistered-results and order buttons need both the barcode flag in
            ' mclsDataMasterRec and their own setting character. mclsDataMasterRec is loaded by
            ' InitDB in this file, so InitDB is expected to run before InitForm.
            If Mid(strApprovalSetting, 7, 1) = "1" Then
                lblBtnUnregist.Visible = True
            End If

            If Mid(strApprovalSetting, 8, 1) = "1" Then
                lblBtnOrder.Visible = True
            End If

        End If


    End Sub


    ''' <summary>
    ''' Initialization process of DB
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub InitDB()
        ' Each stage either completes or logs, shows a modal error and exits. Later stages and the
        ' records they load are then left unset for the rest of startup.
        Try
            Dim clsCommon As New MyCommon
            Dim ret_code As Integer

            ' MyCommon.InitDB reports failure as -1, and its Message text is added to the log and
            ' dialog.
            ret_code = clsCommon.InitDB()
            If ret_code = -1 Then
                MyCommon.OutputLog(CLASS_NAME, "InitDB", 1, "Error occurred when setting DB initial values." + clsCommon.Message)
                MsgBox("Error occurred when setting DB initial values." + vbCrLf + clsCommon.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
                Exit Sub
            End If

            'get user settings
            Try
                Using InfPoctEnvironmentDao As New InfPoctEnvironmentDao
                    ' The environment record is keyed by the local machine name, so each
                    ' workstation gets its own approval settings.
                    mclsInfPoctEnvRec = InfPoctEnvironmentDao.GetInfPoctEnvData(System.Environment.MachineName)
                End Using
            Catch ex As Exception
                MyCommon.OutputLog(CLASS_NAME, "InitDB", 1, "Error occurred when setting DB initial values." + clsCommon.Message)

                MsgBox("Error occurred when setting DB initial values." + vbCrLf + clsCommon.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")

                Exit Sub
            End Try


            Try
                ' This loads the data-master record whose BarCordId gates the barcode-only buttons
                ' in SetVisibleEachButton.
                Using InfDataMasterDao As New DataMasterDao
                    'アプリケーション区分そろわない時エラーにならないよう
                    mclsDataMasterRec = InfDataMasterDao.GetInfDataMaster
                End Using
            Catch ex As Exception
                MyCommon.OutputLog(CLASS_NAME, "InitDB", 1, "Error occurred when setting DB initial values." + clsCommon.Message)

                MsgBox("Error occurred when setting DB initial values." + vbCrLf + clsCommon.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")

                Exit Sub
            End Try


        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "InitDB", 1, "Error occurred when setting DB initial values." + ex.Message)
            MsgBox("Error occurred when setting DB initial values." + vbCrLf + ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
        End Try
    End Sub

    ''' <summary>
    ''' Update the ward name
    ''' </summary>
    ''' <param name="strByotoName">ward name</param>
    ''' <remarks></remarks>
    Public Sub UpdateByotoName(ByVal strByotoName As String, ByVal strUseKbn As String)
        ' The same rule InitForm applies at startup, for callers that change the ward later:
        ' UseKbn "1" shows the ward labels, with "Unspecified" when the name is empty. Any
        ' exception falls back to hiding them.
        Try
            If strUseKbn = "1" Then
                If strByotoName.Equals("") = False Then
                    lblByotoName.Text = strByotoName
                    SetMainButton(True)
                Else
                    lblByotoName.Text = "Unspecified"
                    SetMainButton(True)
                End If
            Else
                lblByotoName.Text = "Unspecified"
                SetMainButton(False)
            End If
        Catch ex As Exception
            lblByotoName.Text = "Unspecified"
            SetMainButton(False)
        End Try
    End Sub

    ''' <summary>
    ''' Initialization of form control table
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitFormControlTable()

        'RGV table
        sFormControlTable(1).lblStateMach = lblStateMach1                    'Operation state : DeviceReadState
        ' Each slot collects the labels one instrument position writes to. The comments name the
        ' device read each label displays. ClassMainFormTask receives the whole slot, so a task
        ' only touches its own row of the screen.
        sFormControlTable(1).lblProdName = lblProdNameM1                     'Machine name : DeviceReadMachine
        sFormControlTable(1).lblSerialNo = lblSerialNoM1                     'serial No. : DeviceReadSerial
        sFormControlTable(1).lblSoftVer = lblSoftVerM1                       'Soft version : DeviceReadSoftVer
        sFormControlTable(1).lblStateDataRcv = lblStateDataRcvM1             'Data receipt state : DeviceReadResultReceiptStatus
        sFormControlTable(1).lblStateCharge = lblStateChargeM1               'Charging state :DeviceReadChargeStatus
        sFormControlTable(2).lblStateMach = lblStateMach2
        sFormControlTable(2).lblProdName = lblProdNameM2
        sFormControlTable(2).lblSerialNo = lblSerialNoM2
        sFormControlTable(2).lblSoftVer = lblSoftVerM2
        sFormControlTable(2).lblStateDataRcv = lblStateDataRcvM2
        sFormControlTable(2).lblStateCharge = lblStateChargeM2
        sFormControlTable(3).lblStateMach = lblStateMach3
        sFormControlTable(3).lblProdName = lblProdNameM3
        sFormControlTable(3).lblSerialNo = lblSerialNoM3
        sFormControlTable(3).lblSoftVer = lblSoftVerM3
        sFormControlTable(3).lblStateDataRcv = lblStateDataRcvM3
        sFormControlTable(3).lblStateCharge = lblStateChargeM3
        sFormControlTable(4).lblStateMach = lblStateMach4
        sFormControlTable(4).lblProdName = lblProdNameM4
        sFormControlTable(4).lblSerialNo = lblSerialNoM4
        sFormControlTable(4).lblSoftVer = lblSoftVerM4
        sFormControlTable(4).lblStateDataRcv = lblStateDataRcvM4
        sFormControlTable(4).lblStateCharge = lblStateChargeM4
        sFormControlTable(5).lblStateMach = lblStateMach5
        sFormControlTable(5).lblProdName = lblProdNameM5
        sFormControlTable(5).lblSerialNo = lblSerialNoM5
        sFormControlTable(5).lblSoftVer = lblSoftVerM5
        sFormControlTable(5).lblStateDataRcv = lblStateDataRcvM5
        sFormControlTable(5).lblStateCharge = lblStateChargeM5
        sFormControlTable(6).lblStateMach = lblStateMach6
        sFormControlTable(6).lblProdName = lblProdNameM6
        sFormControlTable(6).lblSerialNo = lblSerialNoM6
        sFormControlTable(6).lblSoftVer = lblSoftVerM6
        sFormControlTable(6).lblStateDataRcv = lblStateDataRcvM6
        sFormControlTable(6).lblStateCharge = lblStateChargeM6
        sFormControlTable(7).lblStateMach = lblStateMach7
        sFormControlTable(7).lblProdName = lblProdNameM7
        sFormControlTable(7).lblSerialNo = lblSerialNoM7
        sFormControlTable(7).lblSoftVer = lblSoftVerM7
        sFormControlTable(7).lblStateDataRcv = lblStateDataRcvM7
        sFormControlTable(7).lblStateCharge = lblStateChargeM7
        sFormControlTable(8).lblStateMach = lblStateMach8
        sFormControlTable(8).lblProdName = lblProdNameM8
        sFormControlTable(8).lblSerialNo = lblSerialNoM8
        sFormControlTable(8).lblSoftVer = lblSoftVerM8
        sFormControlTable(8).lblStateDataRcv = lblStateDataRcvM8
        sFormControlTable(8).lblStateCharge = lblStateChargeM8
        sFormControlTable(9).lblStateMach = lblStateMach9
        sFormControlTable(9).lblProdName = lblProdNameM9
        sFormControlTable(9).lblSerialNo = lblSerialNoM9
        sFormControlTable(9).lblSoftVer = lblSoftVerM9
        sFormControlTable(9).lblStateDataRcv = lblStateDataRcvM9
        sFormControlTable(9).lblStateCharge = lblStateChargeM9
        sFormControlTable(10).lblStateMach = lblStateMach10
        sFormControlTable(10).lblProdName = lblProdNameM10
        sFormControlTable(10).lblSerialNo = lblSerialNoM10
        sFormControlTable(10).lblSoftVer = lblSoftVerM10
        sFormControlTable(10).lblStateDataRcv = lblStateDataRcvM10
        sFormControlTable(10).lblStateCharge = lblStateChargeM10

        '全機種
        sFormControlTable(1).pgbDataRcv = pbgDataRcv01                     'State progress bar - RGV
        ' Every slot from 1 to 10 gets its own receive progress bar. The controls are numbered
        ' with two digits, unlike the status labels above.
        sFormControlTable(2).pgbDataRcv = pbgDataRcv02
        sFormControlTable(3).pgbDataRcv = pbgDataRcv03
        sFormControlTable(4).pgbDataRcv = pbgDataRcv04
        sFormControlTable(5).pgbDataRcv = pbgDataRcv05
        sFormControlTable(6).pgbDataRcv = pbgDataRcv06
        sFormControlTable(7).pgbDataRcv = pbgDataRcv07
        sFormControlTable(8).pgbDataRcv = pbgDataRcv08
        sFormControlTable(9).pgbDataRcv = pbgDataRcv09
        sFormControlTable(10).pgbDataRcv = pbgDataRcv10

        ' Slots 1 to 10 also each get a machine-name label. Index 0 of the table is left
        ' unassigned, matching the 1-based table numbers used everywhere else.
        sFormControlTable(1).lblMachineName = lblMachineNameM01         'Machine name - RGV(1st)
        sFormControlTable(2).lblMachineName = lblMachineNameM02
        sFormControlTable(3).lblMachineName = lblMachineNameM03
        sFormControlTable(4).lblMachineName = lblMachineNameM04
        sFormControlTable(5).lblMachineName = lblMachineNameM05
        sFormControlTable(6).lblMachineName = lblMachineNameM06
        sFormControlTable(7).lblMachineName = lblMachineNameM07
        sFormControlTable(8).lblMachineName = lblMachineNameM08
        sFormControlTable(9).lblMachineName = lblMachineNameM09
        sFormControlTable(10).lblMachineName = lblMachineNameM10

    End Sub

#End Region

#Region "task control processing"

    ''' <summary>
    ''' Task Initialization
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMainTask()

        ' Set state
        intMainStat = MStatIdle

        ' intTimer is the countdown TaskProc0107 uses to space out device scans. Resetting it here
        ' gives a full interval before the first scan.
        intTimer = TimeOutCnt
        ' The state/event trace that TaskDispatch appends to is cleared, so it only shows
        ' transitions since this initialisation.
        MainForm.TaskStateLogging.Reset()


        ' スタンドアロンの場合のみ、処理を実行する
        If blStandAlone = True Then
            ' In standalone mode the main-display event is dispatched at once, so the form shows
            ' without any outside request.
            DispMainForm()
        End If

    End Sub

    ''' <summary>
    ''' Show main form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispMainForm()
        ' Main Form
        TaskDispatch(MEvtDispMain, 0)
    End Sub

#End Region

    Private Sub lblBtnEndSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnEndSetting.Click
        ' The end button only raises MEvtClickEnd. Whether anything happens depends on the
        ' TaskTable cell for the current state.
        TaskDispatch(MEvtClickEnd, 0)
    End Sub

    Private Sub lblBtnEndSetting_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnEndSetting.MouseDown
        ' The MouseDown, MouseLeave, MouseMove and MouseUp handlers only swap the label's image
        ' between pressed, normal and hover resources to imitate a button. They never dispatch
        ' events.
        Me.lblBtnEndSetting.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnEndSetting_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnEndSetting.MouseLeave
        lblBtnEndSetting.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnEndSetting_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnEndSetting.MouseMove
        lblBtnEndSetting.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnEndSetting_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnEndSetting.MouseUp
        lblBtnEndSetting.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' USB communication OnComm event
    ''' </summary>
    ''' <param name="iTblNo">Processing target table number</param>
    ''' <remarks></remarks>
    Private Sub USBOnComm(ByVal iTblNo As Integer)
        ' Connect and disconnect notifications carry the table number, so the dispatched handler
        ' can reach that instrument's task.
        TaskDispatch(MEvtUSBOnComm, iTblNo)
    End Sub

    ''' <summary>
    ''' USB communications OffComm event
    ''' </summary>
    ''' <param name="iTblNo">Processing target table number</param>
    ''' <remarks></remarks>
    Private Sub USBOffComm(ByVal iTblNo As Integer)
        TaskDispatch(MEvtUSBOffComm, iTblNo)
    End Sub

    ''' <summary>
    ''' Reception data occurrence event
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HIDCommCntr_HID_receive(ByVal bRecvData() As Byte, ByVal intTableNo As Integer, ByVal blResult As Boolean) Handles HIDCommCntr.HID_receive
        ' TaskDispatch passes only the event and table numbers, so the received bytes and result
        ' flag are kept in per-table arrays for the handler to read. A later receive for the same
        ' table overwrites them.
        bHIDRecvData(intTableNo) = bRecvData
        blHIDRecvResult(intTableNo) = blResult
        TaskDispatch(MEvtHIDRecv, intTableNo)
    End Sub

    Private Sub lblBtnSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnSetting.Click
        ' Opening settings is not done here. The current state's handler decides whether to open
        ' the form at once or wait for HID traffic to finish.
        TaskDispatch(MEvtClickSet, 0)
    End Sub

    Private Sub lblBtnSetting_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnSetting.MouseDown
        Me.lblBtnSetting.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnSetting_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnSetting.MouseLeave
        lblBtnSetting.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnSetting_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnSetting.MouseMove
        lblBtnSetting.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnSetting_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnSetting.MouseUp
        lblBtnSetting.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' timeout event
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TimeOut()
        ' Dispatches the periodic timeout event. In each state shown, that handler passes it on to
        ' every instrument task.
        TaskDispatch(MEvtTimeOut, 0)
    End Sub

    Private Sub EndSetParam() Handles sFormSetCtrl.EndEvent

        ' The event is dispatched first so the settings form is torn down. The button visibility
        ' is then re-read, picking up any approval-setting changes saved in that form.
        TaskDispatch(MEvtEndSet, 0)

        SetVisibleEachButton()

    End Sub

    Private Sub EndGetErrLog(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles sFormGetErrLog.FormClosed
        ' Closing the error-log form, by any means, is what ends the error-log state.
        TaskDispatch(MEvtEndErrLog, 0)
    End Sub

    Private Sub MyBtnGetMeterErrorLog_ButtonClick() Handles MyBtnGetMeterErrorLog.ButtonClick
        TaskDispatch(MEvtClickkErrLog, 0)
    End Sub


    ''' <summary>
    ''' Called with the outcome of a database access for one table. It converts the outcome into the
    ''' OK or NG event so the state machine, not the caller, decides what follows.
    ''' </summary>
    Friend Sub EndDBAccess(ByVal iTblNo As Integer, ByVal blResult As Boolean)

        If blResult = True Then
            TaskDispatch(MEvtEndDBAccOK, iTblNo)
        Else
            TaskDispatch(MEvtEndDBAccNG, iTblNo)
        End If

    End Sub

    ''' <summary>
    ''' Determine which method to invoke by using event delegate
    ''' </summary>
    ''' <param name="intEventNo">Processing target event number</param>
    ''' <param name="iTblNo">Processing target table number</param>
    ''' <remarks></remarks>
    Private Sub TaskDispatch(ByVal intEventNo As Integer, ByVal iTblNo As Integer)

        ' Logging happens before the handler runs, so the trace records the event even if the
        ' handler throws.
        MainForm.TaskStateLogging.AddLog(intMainStat, intEventNo)

        ' TaskTable is indexed by state row and then event column, both stored 0-based while
        ' states and events are numbered from 1. In state 2 with event 6, the call is
        ' TaskTable(1)(5). Handlers change intMainStat, so the next event is looked up in the new
        ' row.
        TaskTable(intMainStat - 1)(intEventNo - 1)(intEventNo, iTblNo)


    End Sub

    ''' <summary>
    ''' A do-nothing handler for TaskTable cells where the event is ignored in that state.
    ''' </summary>
    Private Sub TaskProcIdle(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '0

    End Sub


    Private Sub TaskProc0101(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '1

        ' The window is restored, shown, kept on top and enabled before the state moves to the
        ' main display.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Visible = True
        Me.TopMost = True
        Me.Enabled = True

        If blStandAlone = False Then
            ' IsBgShow is set only when not standalone. Standalone mode clears it.
            IsBgShow = True
        Else
            IsBgShow = False
        End If

        ' Set state
        intMainStat = MStatMFDisp

    End Sub

    Private Sub TaskProc0103(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '3
        'OnComm event for instrument connection

        sMainTask(iTblNo).EventOnComm()

    End Sub

    Private Sub TaskProc0104(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '4
        'OnComm event for disconnecting instrument

        sMainTask(iTblNo).EventOffComm()

        ' After a disconnect, the table's pending HID request is reset to none, so nothing stays
        ' reserved for a device that is gone.
        MainMode.ReqHID(iTblNo, MainModeControl.iHIDReqNone)
    End Sub

    Private Sub TaskProc0105(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '5

        ' This reads the buffer and result that HIDCommCntr_HID_receive stored for this table just
        ' before dispatching.
        sMainTask(iTblNo).EventOnRecv(bHIDRecvData(iTblNo), blHIDRecvResult(iTblNo))

    End Sub


    ''' <summary>
    ''' In the main display state each timeout is passed to every instrument task. Less often, it
    ''' also scans for new devices and checks for synchronous updates.
    ''' </summary>
    Private Sub TaskProc0107(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '7

        'Instrument work console 
        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID
            ' The tasks get the tick before the countdown check, so they see every timeout, not
            ' just the ones that lead to a scan.
            sMainTask(iIndex).EventOnTimeOut()
        Next

        '依頼起動判定用
        intTimer = intTimer - 1
        ' The rest runs only when the countdown reaches 1 or less. If TimeOutCnt were 10, calls
        ' would leave 9, 8 and so on, and the ninth call, leaving 1, would go on before the reset
        ' below.
        If intTimer > 1 Then
            Exit Sub
        End If

        If mGetDeviceFlg = False Then
            ' The flag is set before scanning, so later ticks skip the scan for as long as it
            ' stays True.
            mGetDeviceFlg = True
            Try
                ' The loop runs at most intMaxGBHID + 1 times and stops early when no new device
                ' is reported. The iTblNo parameter is reused to hold each new table number.
                For iIndex = 0 To intMaxGBHID
                    'Connected instrument confirmation process (increased connection)
                    SyncLock sUSBGetLock
                        ' The lock serialises access to the handle lookup with other code that
                        ' locks sUSBGetLock.
                        iTblNo = HIDCommCntr.get_new_device_handle()        'Consider the transfer of the table number
                    End SyncLock
                    If (iTblNo = -1) Then
                        Exit For
                    End If

                    '** Same as in OnComm **
                    'The initialization process of the instrument from which communication state confirmed
                    Try
                        ' Each new device goes through the same connect event as a real OnComm
                        ' notification. A failure for one device is logged, and the loop moves on
                        ' to the next.
                        USBOnComm(iTblNo)
                    Catch ex As Exception
                        MyCommon.OutputLog(CLASS_NAME, "TaskProc0107", 1, "Error occurred when initializing a newly connected device." + ex.Message)
                    End Try

                Next
            Catch ex As Exception
                MyCommon.OutputLog(CLASS_NAME, "TaskProc0107", 1, "Error occurred when initializing a newly connected device." + ex.Message)
            End Try
        End If

        ' The countdown restarts even when the scan threw, because the exception is caught
        ' above.
        intTimer = TimeOutCnt

        SyncLock objLock

            ' objLock and the flag together keep at most one ThreadUpdateSyncPUInfo running. The
            ' worker clears the flag when it finishes, on success or failure.
            If mThreadExecFlgSyncPUUpdate = False Then
                mThreadExecFlgSyncPUUpdate = True

                Dim tdCheckSyncPInfo As Thread

                ' The update check and database writes run off the UI thread, so they don't stall
                ' the timer-driven state machine.
                tdCheckSyncPInfo = New Thread(New ThreadStart(AddressOf ThreadUpdateSyncPUInfo))

                tdCheckSyncPInfo.Start()

            End If

        End SyncLock


    End Sub

    ''' <summary>
    ''' Synchronous patient/user update process thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ThreadUpdateSyncPUInfo()

        Try

            Dim iUpdateFlg As Integer

            ' The result is a bit set. Bit 1 asks for the patient-information update, bit 2 for
            ' the other one, and a value of 3 runs both. A non-zero And result converts to True.
            iUpdateFlg = intCheckSLUpdate()

            ' update check
            If (iUpdateFlg And 1) Then

                ' The recorded update time for each kind is refreshed only when its update returns
                ' True. A failed update is therefore found again on a later check.
                If blUpdateSyncPInfo("") = True Then
                    blUpDateDBIDUpdateInfo(1)
                End If

            End If

            ' update check
            If (iUpdateFlg And 2) Then

                If blUpdateSyncNInfoPrecedence("") = True Then
                    blUpDateDBIDUpdateInfo(0)
                End If

            End If

            ' The flag is cleared without objLock. TaskProc0107 starts another worker only after
            ' seeing it False.
            mThreadExecFlgSyncPUUpdate = False

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "ThreadUpdateSyncPUInfo", 1, "Synchronous patient/user update process thread execution error." + ex.Message)

            mThreadExecFlgSyncPUUpdate = False
        End Try

    End Sub

    Private Sub TaskProc0202(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '2

        ' When not standalone the end request only hides and minimises the window, so it can be
        ' shown again later. Standalone mode closes the form.
        Me.TopMost = False

        If blStandAlone = False Then
            Me.Visible = False
            Me.WindowState = FormWindowState.Minimized
            IsBgShow = False
        Else
            Me.Close()
        End If

        ' Set state
        intMainStat = MStatIdle

    End Sub


    Private Sub TaskProc0206(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '6  

        ' MainMode.blReqSetting decides whether settings can open now. When it refuses, the form
        ' is disabled and the state waits in MStatWaitDS, where TaskProc0407 retries on each
        ' timeout.
        If MainMode.blReqSetting() Then

            '画面設定部           
            Try
                Me.Enabled = False

                'Setting form
                sFormSetCtrl = New FormSetParam(Me)
                ' The handler is added here and removed in TaskProc0308 before the reference is
                ' dropped.
                AddHandler sFormSetCtrl.EndEvent, AddressOf EndSetParam   'Handler to knock the end to stay

                sFormSetCtrl.Show()
                ' The state changes only after Show succeeds. On an exception the form is
                ' re-enabled and MainMode's setting claim is released, leaving the state as it
                ' was.
                intMainStat = MStatSETTING

            Catch ex As Exception
                Me.Enabled = True
                MainMode.EndSetting()
            End Try

        Else

            '遷移元がHID通信中
            Me.Enabled = False
            intMainStat = MStatWaitDS

        End If

    End Sub

    Private Sub TaskProc0209(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '9  

        ' This follows the same pattern as opening settings, but for the meter error-log form.
        ' When refused, the state waits in MStatWaitErrL until TaskProc0607 retries.
        If MainMode.blReqSetting() Then

            '画面設定部           
            Try
                Me.Enabled = False

                'Setting form
                sFormGetErrLog = New FormGetMeterErrorLog(Me)
                ' Ending is tied to FormClosed, so any way of closing the error-log form
                ' dispatches MEvtEndErrLog.
                AddHandler sFormGetErrLog.FormClosed, AddressOf EndGetErrLog

                sFormGetErrLog.Show()
                intMainStat = MStatGetErrLog

            Catch ex As Exception
                Me.Enabled = True
                MainMode.EndSetting()
            End Try

        Else

            '遷移元がHID通信中
            Me.Enabled = False
            intMainStat = MStatWaitErrL

        End If

    End Sub


    Private Sub TaskProc0211(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '11  

        ' Database completions are passed straight to the task for that table, which acts on its
        ' own state.
        sMainTask(iTblNo).EventEndDBAccOK()

    End Sub


    Private Sub TaskProc0212(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '12  

        sMainTask(iTblNo).EventEndDBAccNG()

    End Sub

    Private Sub TaskProc0304(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '4
        'OnComm event for disconnecting instrument

        Dim intRecvHIDState As Integer

        '** Same as OnComm **

        sMainTask(iTblNo).EventOffComm()

        ' During settings, a disconnect is also reported to the settings form, but only when this
        ' table's HID request belongs to settings.
        intRecvHIDState = MainMode.intRecvHID(iTblNo)

        If intRecvHIDState = MainModeControl.iHIDReqSett Then
            sFormSetCtrl.blEventOnShutComm(iTblNo)
        End If

    End Sub

    Private Sub TaskProc0305(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '5
        'Receive data event of the instrument

        Dim intRecvHIDState As Integer

        ' Received data goes to the settings form when the table's request belongs to settings.
        ' Otherwise it goes to the task, and the table's request is cleared afterwards.
        intRecvHIDState = MainMode.intRecvHID(iTblNo)

        If intRecvHIDState = MainModeControl.iHIDReqSett Then
            sFormSetCtrl.blEventOnRecv(bHIDRecvData(iTblNo), blHIDRecvResult(iTblNo), iTblNo)
        Else

            sMainTask(iTblNo).EventOnRecv(bHIDRecvData(iTblNo), blHIDRecvResult(iTblNo))

            MainMode.ClearReqHID(iTblNo)
        End If

    End Sub

    Private Sub TaskProc0307(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '7

        'Instrument work console 
        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID
            sMainTask(iIndex).EventOnTimeOut()
        Next

        ' While settings are open, the timeout reaches both the instrument tasks and the settings
        ' form.
        sFormSetCtrl.blEventOnTimeOut()

    End Sub

    Private Sub TaskProc0308(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '8  

        ' The handler is removed before the reference is cleared, so the closed form keeps no
        ' subscription to this form.
        RemoveHandler sFormSetCtrl.EndEvent, AddressOf EndSetParam
        sFormSetCtrl = Nothing

        ' The setting claim and every settings-owned HID request are released before the tasks
        ' resume. After this, receive events go to tasks again.
        MainMode.EndSetting()
        MainMode.ClearReqHIDSetting()

        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID

            ' Empty slots are skipped. Each existing task has its read flag cleared and is told
            ' that settings have ended.
            If sMainTask(iIndex) Is Nothing = True Then
                Continue For
            Else
                sMainTask(iIndex).mMachineReadFlg = False

                sMainTask(iIndex).EventOnFormSetEnd()
            End If

        Next

        Me.Enabled = True

        ' Only after cleanup is the form re-enabled and the state returned to the main display.
        intMainStat = MStatMFDisp


    End Sub

    Private Sub TaskProc0407(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '7

        'Instrument work console 
        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID
            sMainTask(iIndex).EventOnTimeOut()
        Next

        '遷移処理
        If MainMode.blReqSetting() Then

            sFormSetCtrl = New FormSetParam(Me)
            AddHandler sFormSetCtrl.EndEvent, AddressOf EndSetParam   'Handler to knock the end to stay

            sFormSetCtrl.Show()
            intMainStat = MStatSETTING

        End If

    End Sub

    Private Sub TaskProc0504(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '4
        'OnComm event for disconnecting instrument

        Dim intRecvHIDState As Integer

        '** Same as OnComm **

        sMainTask(iTblNo).EventOffComm()

        intRecvHIDState = MainMode.intRecvHID(iTblNo)

        If intRecvHIDState = MainModeControl.iHIDReqSett Then
            ' During the error-log state, a disconnect on a table whose HID request belongs to
            ' that form is also reported to the form.
            sFormGetErrLog.blEventOnShutComm(iTblNo)
        End If

    End Sub

    Private Sub TaskProc0505(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '5
        'Receive data event of the instrument

        Dim intRecvHIDState As Integer

        intRecvHIDState = MainMode.intRecvHID(iTblNo)

        ' Routing matches the settings state: data for a request owned by the error-log form goes
        ' to that form, and anything else goes to the task, whose request is then cleared.
        If intRecvHIDState = MainModeControl.iHIDReqSett Then

            sFormGetErrLog.blEventOnRecv(bHIDRecvData(iTblNo), blHIDRecvResult(iTblNo), iTblNo)

        Else

            sMainTask(iTblNo).EventOnRecv(bHIDRecvData(iTblNo), blHIDRecvResult(iTblNo))

            MainMode.ClearReqHID(iTblNo)
        End If

    End Sub

    Private Sub TaskProc0507(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '7

        'Instrument work console 
        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID
            sMainTask(iIndex).EventOnTimeOut()
        Next

        ' The error-log form gets each timeout after the instrument tasks.
        sFormGetErrLog.blEventOnTimeOut()

    End Sub

    Private Sub TaskProc0510(ByVal intEventNo As Integer, ByVal iTblNo As Integer)   '10  

        ' The handler is removed and the reference cleared before MainMode's claims are released,
        ' matching the settings teardown in TaskProc0308.
        RemoveHandler sFormGetErrLog.FormClosed, AddressOf EndGetErrLog

        sFormGetErrLog = Nothing

        MainMode.EndSetting()
        MainMode.ClearReqHIDSetting()

        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID
            ' Every task is told the form has ended so it can resume normal handling.
            sMainTask(iIndex).EventOnFormSetEnd()
        Next

        Me.Enabled = True

        intMainStat = MStatMFDisp


    End Sub

    Private Sub TaskProc0607(ByVal intEventNo As Integer, ByVal iTblNo As Integer) '7

        'Instrument work console 
        Dim iIndex As Integer
        For iIndex = 1 To intMaxGBHID
            sMainTask(iIndex).EventOnTimeOut()
        Next

        '遷移処理
        If MainMode.blReqSetting() Then

            sFormGetErrLog = New FormGetMeterErrorLog(Me)
            AddHandler sFormGetErrLog.FormClosed, AddressOf EndGetErrLog

            sFormGetErrLog.Show()
            intMainStat = MStatGetErrLog

        End If

    End Sub

    ''' <summary>
    ''' 同期患者情報・ユーザー情報の更新有無チェック
    ''' </summary>
    ''' <returns>update flags</returns>
    ''' <remarks></remarks>
    Public Function intCheckSLUpdate() As Integer

        ' The return value uses bit 1 when a listed update time has passed since the time stored
        ' in dbid_s, and bit 2 for the same test against dbid_p. 0 means nothing is due.
        Dim intRetUpdate As Integer

        Dim arlDBIDList As ArrayList
        Dim dbid_s As String
        Dim strDate As String
        Dim dbid_p As String
        Dim dbid_n_p As String


        dbid_s = Nothing
        dbid_p = Nothing
        dbid_n_p = Nothing
        arlDBIDList = New ArrayList()

        intRetUpdate = 0

        '===============================================================================
        ' Check update 
        '
        '===============================================================================

        intRetUpdate = 0

        ' The checks below compare the first 8 and next 6 characters of dbid_s and dbid_p with
        ' strDate, so they are treated as 14-character timestamps in the layout
        ' strTranse14DateTime produces.
        GetDBIDUpdate(dbid_s, dbid_p)
        ' Each list entry is compared with the 6-character time part of those timestamps, so the
        ' entries act as times of day at which an update is due.
        GetDBListUpDateList(arlDBIDList)

        strDate = strTranse14DateTime(Now)

        Dim i As Integer
        For i = 0 To arlDBIDList.Count - 1

            dbid_n_p = arlDBIDList(i)

            ' An entry is checked only when it is non-empty and dbid_s is set. VB string
            ' comparison treats Nothing like an empty string here, so both blocks below are
            ' skipped when dbid_s is empty.
            If dbid_s <> Nothing And dbid_n_p.Equals("") = False Then
                Dim strDatePlusOneDay As String
                ' The day after the last update decides which window applies: same day, next day,
                ' or later.
                strDatePlusOneDay = strTranse14DateTime(dtranseFrom14DateTime(dbid_s).AddDays(1))


                '// If the order ID is "In the log as update date and time, currently is not updated, and the update of 
                '			order date and time." System date and the update date is "After the update date and time and"

                If Mid(strDate, 1, 8) = Mid(dbid_s, 1, 8) Then
                    ' If the date you want to check is a update date

                    If (Mid(dbid_s, 9, 6) < dbid_n_p) And (dbid_n_p <= Mid(strDate, 9, 6)) Then
                        ' On the same day, the entry counts if it lies after the last update time
                        ' and not after now. With a last update at 083000 and now at 120000, the
                        ' entry 100000 sets the bit and 130000 does not. The comparisons are
                        ' string comparisons, which order these fixed-width digit strings
                        ' correctly.
                        intRetUpdate = intRetUpdate Or 1
                    End If

                ElseIf Mid(strDate, 1, 8) = Mid(strDatePlusOneDay, 1, 8) Then
                    'date you want to check is a update date just after the ' Next 

                    If (Mid(dbid_s, 9, 6) < dbid_n_p) Or (dbid_n_p <= Mid(strDate, 9, 6)) Then
                        ' On the next day the window wraps past midnight, so either test is
                        ' enough. With a last update at 220000 and now at 060000, the entry 230000
                        ' counts, as does 050000.
                        intRetUpdate = intRetUpdate Or 1
                    End If

                ElseIf Mid(strDate, 1, 8) > Mid(strDatePlusOneDay, 1, 8) Then
                    ' If the date you want to check is later than the Next 
                    intRetUpdate = intRetUpdate Or 1

                End If


                ' ORDER_USERの機器からの結果取込
                strDatePlusOneDay = strTranse14DateTime(dtranseFrom14DateTime(dbid_p).AddDays(1))

                ' The same three-window test is applied to dbid_p, setting bit 2. It is still
                ' inside the dbid_s check above.
                If Mid(strDate, 1, 8) = Mid(dbid_p, 1, 8) Then
                    'IF the date you want to check is a update date

                    If (Mid(dbid_p, 9, 6) < dbid_n_p) And (dbid_n_p <= Mid(strDate, 9, 6)) Then
                        intRetUpdate = intRetUpdate Or 2

                    End If

                ElseIf Mid(strDate, 1, 8) = Mid(strDatePlusOneDay, 1, 8) Then
                    'If the date you want to check is a update date just

                    If (Mid(dbid_p, 9, 6) < dbid_n_p) Or (dbid_n_p <= Mid(strDate, 9, 6)) Then
                        intRetUpdate = intRetUpdate Or 2

                    End If

                ElseIf Mid(strDate, 1, 8) > Mid(strDatePlusOneDay, 1, 8) Then
                    'If the date you want to check is later than the Next 
                    intRetUpdate = intRetUpdate Or 2

                End If

            End If

        Next


        ' Bits set by any entry accumulate through Or, so one due entry of each kind is enough to
        ' return 3.
        Return intRetUpdate


    End Function

End Class
