''' <summary>
''' Lets the user read a meter's name of up to 20 characters into the text box, or write the box's
''' text back to the meter. Each button confirms with the user and checks the meter connection. It
''' then disables the form and hands a command string to SendHID with one of the two Recv handlers
''' as the callback. The form is enabled again only inside that handler.
''' </summary>
Public Class MSSetFormMachineName
    Inherits MSSubFormTemplate
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Private Sub MSSetMachineNameSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The caption shows intHIDNo with no leading zeros, for example "Meter name setting No3".
        Me.Text = "Meter name setting No" & Format(intHIDNo, "0")
    End Sub

    '**Read
    Private Sub btnRead_Click(sender As Object, e As EventArgs) Handles btnRead.Click
        Dim bSend(64) As Byte
        If MsgBox("Are you sure to import Meter name?", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then Exit Sub

        If Not blCheckMeter() Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        ' The form stays disabled until RecvRead runs, so the user cannot start a second exchange
        ' while this one is open.
        Me.Enabled = False
        SendHID("R009|", AddressOf RecvRead)
    End Sub
    Private Sub RecvRead(bRData() As Byte)
        ReceiveProc = Nothing
        ' A value of &H15 in byte 1 marks a failed read. Any other value is taken as success.
        If bRData(1) = &H15 Then
            MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
        Else
            ' The name is taken from bRData(1) through bRData(20), and trailing or leading spaces
            ' are trimmed.
            txtMachineName.Text = Trim(strByte2String(bRData, 1, 20))
            MsgBox("Meter name is imported. ", MsgBoxStyle.SystemModal)
        End If
        Me.Enabled = True
    End Sub

    '**Write
    Private Sub btnWrite_Click(sender As Object, e As EventArgs) Handles btnWrite.Click
        Dim bSend(64) As Byte
        Dim strTemp As String
        strTemp = Trim(txtMachineName.Text)
        txtMachineName.Text = strTemp

        ' This check runs after trimming, so surrounding spaces do not count toward the
        ' 20-character limit.
        If Len(strTemp) > 20 Then
            MsgBox("Length exceeds 20.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        If MsgBox("Are you sure to export Meter name?", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then Exit Sub
        If Not blCheckMeter() Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Me.Enabled = False

        Dim sSend As String
        ' The name is padded with spaces to exactly 20 characters. For example, "ABC" becomes
        ' "W009ABC", then 17 spaces, then "|".
        sSend = "W009" & strLeft(strTemp & strRepeat(" ", 20), 20) & "|"
        SendHID(sSend, AddressOf RecvWrite)
    End Sub
    Private Sub RecvWrite(bRData() As Byte)
        ReceiveProc = Nothing
        ' Only &H6 in byte 1 counts as success. Every other value is reported as a communication
        ' error.
        If bRData(1) = &H6 Then
            MsgBox("Meter name is exported. ", MsgBoxStyle.SystemModal)
        Else
            MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
        End If
        Me.Enabled = True
    End Sub
End Class
