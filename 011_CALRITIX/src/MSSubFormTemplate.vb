' A Windows form base for per-meter sub-windows that talks to one HID meter through the main
' form's shared communication and mode objects. Init must run first to bind the meter number and
' fetch those objects. SendHID writes a command and stores a callback that OnCommRecv later feeds
' received bytes to, and closing the form raises EndEvent.
Imports System.Windows.Forms

Public Class MSSubFormTemplate
    Friend Const bACK As Byte = &H6
    Friend Const bENQ As Byte = &H5
    Friend Const bNAK As Byte = &H15
    Friend Const bEOT As Byte = &H4
    Friend intHIDNo As Integer
    Friend HIDCommCntr As ClassHIDForBG
    Friend ReceiveProc As ReceiveHID
    Friend MainMode As MainModeControl
    Friend objMainForm As MainForm
    Friend Event EndEvent()

    Friend Sub New()
        InitializeComponent()
    End Sub

    Friend Sub Init(ByVal intHIDNo As Integer, ByVal objMainForm As MainForm)
        Me.intHIDNo = intHIDNo
        Me.objMainForm = objMainForm
        HIDCommCntr = objMainForm.HIDCommCntr
        MainMode = objMainForm.MainMode

    End Sub
    
    Private Sub SubMSFormTemplate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent EndEvent()
    End Sub

    ''' <summary>
    ''' Before any SendHID, ReceiveProc is Nothing, so received data is dropped.
    ''' </summary>
    Friend Sub OnCommRecv(ByVal bRecvData() As Byte)
        If IsNothing(ReceiveProc) = False Then
            ReceiveProc(bRecvData)
        End If
    End Sub

    'Basic Communication
    ' Send Command
    Friend Sub SendHID(ByVal strSend As String, ByVal dlgProc As ReceiveHID)
        ' VB array bounds are inclusive, so the buffer holds MY_REPORT_LENGTH + 1 bytes; it is
        ' zeroed first.
        Dim bSendData(ClassHIDForBG.MY_REPORT_LENGTH) As Byte

        FillByte(bSendData, 0)
        blString2Byte(strSend, 1, Len(strSend), bSendData, 1)
        HIDCommCntr.hid_puts(intHIDNo, bSendData, ClassHIDForBG.MY_REPORT_LENGTH)

        ' Replies reaching OnCommRecv go to this callback until the next SendHID replaces it.
        ReceiveProc = dlgProc
        MainMode.ReqHID(intHIDNo, MainModeControl.iHIDReqSett)

        HIDCommCntr.hid_recv_thread_entry(intHIDNo)
    End Sub

    Friend Overridable Sub ShutComm()
        MsgBox("Meter is disconnected.", vbSystemModal, Nothing)
        Me.Close()
    End Sub

    'Access MainForm Information
    Friend Function blCheckMeter() As Boolean
        ' Slots 0 to 10 exist, but only 1 to 10 are filled, so a meter number of 0 always gives
        ' False.
        Dim bMeter(10) As Boolean
        Dim strSerialNo(10) As String


        GetMainFormInfo1(bMeter, strSerialNo)

        If bMeter(intHIDNo) = True Then
            blCheckMeter = True
        Else
            blCheckMeter = False
        End If

    End Function
    ''' <summary>
    ''' The arrays are passed ByVal, but as reference types their elements are still written for the
    ''' caller.
    ''' </summary>
    Friend Sub GetMainFormInfo1(ByVal blMeterEnable() As Boolean, ByVal strMSerialNo() As String)
        Dim i As Integer

        For i = 1 To 10
            If objMainForm.sMainTask(i).blCheckMeterComm() Then
                blMeterEnable(i) = True
                strMSerialNo(i) = objMainForm.sFormControlTable(i).lblSerialNo.Text
            Else
                blMeterEnable(i) = False
                strMSerialNo(i) = Nothing
            End If
        Next
    End Sub
    Friend Delegate Sub ReceiveHID(ByVal bRecvData() As Byte)
End Class
