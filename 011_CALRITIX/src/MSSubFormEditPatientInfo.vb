''' <summary>
''' Reads one numbered patient record from a meter over HID into this form, and writes the edited
''' record back. Each button handler sends the first command and registers a receive callback
''' through SendHID. The callback uses intRecvCnt to tell which reply has arrived and sends the next
''' command in the chain. Read replies are stored in bRecvBuff1 and bRecvBuff2 and then decoded by
''' SetData. Before a write, blCheckData validates the form and MakeSendData builds strSendData1 and
''' strSendData2. The form stays disabled during an exchange, and each ending branch in the
''' callbacks enables it again.
''' </summary>
Public Class MSSubFormEditPatientInfo
    Inherits CALRITIX.MSSubFormTemplate
    Dim intRecvCnt As Integer
    Dim bRecvBuff1(64) As Byte
    Dim bRecvBuff2(64) As Byte
    Dim strSendData1, strSendData2 As String
    ''' <summary>
    ''' Hour (objListH) and minute (objListL) combo boxes for eight time slots, indexed 1 to 8 with
    ''' index 0 unused. The Load handler fills them, and SetData, blCheckData and MakeSendData all
    ''' loop over them.
    ''' </summary>
    Dim objListH(8) As ComboBox
    Dim objListL(8) As ComboBox

    Private Sub MSSubFormEditPatientInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Edit patient Info No meter. = " + intHIDNo.ToString
        ' For setting time
        objListH(1) = cmbbTimeZoneBBH : objListH(2) = cmbbTimeZoneABH
        objListH(3) = cmbbTimeZoneBLH : objListH(4) = cmbbTimeZoneALH
        objListH(5) = cmbbTimeZoneBDH : objListH(6) = cmbbTimeZoneADH
        objListH(7) = cmbbTimeZoneBSH : objListH(8) = cmbbTimeZoneMNH
        objListL(1) = cmbbTimeZoneBBM : objListL(2) = cmbbTimeZoneABM
        objListL(3) = cmbbTimeZoneBLM : objListL(4) = cmbbTimeZoneALM
        objListL(5) = cmbbTimeZoneBDM : objListL(6) = cmbbTimeZoneADM
        objListL(7) = cmbbTimeZoneBSM : objListL(8) = cmbbTimeZoneMNM
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        Dim strOrder As String
        Dim bClearBuff As Byte()
        ReDim bClearBuff(64)
        If MsgBox("Import patient information.", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then Exit Sub
        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal) : Exit Sub
        End If
        Me.Enabled = False
        strOrder = "R132A" + Format(nudNumber.Value, "0000") + "|"
        SendHID(strOrder, AddressOf RecvReadPatientInfo)
        ' Starts at stage 0 so the callback handles the first reply as the answer to the R132A
        ' request.
        intRecvCnt = 0
    End Sub

    Private Sub RecvReadPatientInfo(ByVal bRData As Byte())
        Dim strCmd As String
        Dim bClearBuff As Byte()
        ReDim bClearBuff(64)
        Select Case intRecvCnt
            Case 0
                ' A reply whose byte 1 is &H15 is treated as a refusal, and the exchange ends
                ' here.
                If bRData(1) = &H15 Then
                    MsgBox("Patient information does not exist.", MsgBoxStyle.SystemModal)
                    ReceiveProc = Nothing
                    Me.Enabled = True
                    Exit Sub
                End If
                ByteCopy(bRData, bRecvBuff1)
                ' The record arrives in two halves, so SetData only runs after the R132B reply is
                ' stored in bRecvBuff2.
                strCmd = "R132B" + Format(nudNumber.Value, "0000") + "|"
                SendHID(strCmd, AddressOf RecvReadPatientInfo)
                intRecvCnt = 1
            Case Else
                ReceiveProc = Nothing
                If bRData(1) = &H15 Then
                    MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
                    Me.Enabled = True
                    Exit Sub
                End If
                ByteCopy(bRData, bRecvBuff2)
                SetData(bRecvBuff1, bRecvBuff2)
                MsgBox("Patient information is imported.", MsgBoxStyle.SystemModal)
                Me.Enabled = True
        End Select
    End Sub

    Private Sub SetData(ByVal bData2 As Byte(), ByVal bData3 As Byte())
        ' Two digits at offset 1 give the ID length, and the 15-character padded field from offset
        ' 3 is cut to that length. For example, "05ABCDE" followed by spaces yields "ABCDE".
        txtPatientID.Text = strLeft(strByte2String(bData2, 3, 15), Val(strByte2String(bData2, 1, 2)))
        txtPatientName.Text = strByte2String(bData2, 18, 15)

        Dim byData As Byte
        ' The flag byte is sent as two hex characters. A clear bit 0 means the name is shown, and
        ' a set bit 7 means the order ID type, matching what MakeSendData writes.
        byData = bHex2Bin1(strByte2String(bData2, 33, 2))
        If (byData And &H1) = 0 Then
            cbDispPName.Checked = True
        Else
            cbDispPName.Checked = False
        End If

        If (byData And &H80) = 0 Then
            rbtnIDTypePatient.Checked = True
        Else
            rbtnIDTypeOrder.Checked = True
        End If

        ' For setting time
        Dim i As Integer
        For i = 1 To 8
            ' Each slot takes 4 characters: two hour digits, then two minute digits. Only the
            ' first minute digit becomes the index, so slot 3 reads hour "07" at offset 9 and
            ' minute "30" at offset 11, giving index 3.
            objListH(i).SelectedIndex = Val(strByte2String(bData3, (i - 1) * 4 + 1, 2))
            objListL(i).SelectedIndex = Val(strLeft(strByte2String(bData3, (i - 1) * 4 + 3, 2), 1))
        Next i

        ' The thresholds follow the 32 time characters: low in 3 digits at offset 33, high in 4
        ' digits at offset 36.
        nudThresholdLow.Value = Val(strByte2String(bData3, 33, 3))
        nudThresholdHigh.Value = Val(strByte2String(bData3, 36, 4))
    End Sub

    Private Sub btnWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWrite.Click
        Dim strOrder As String
        Dim strMsg As String = ""
        Dim bClearBuff As Byte()
        ReDim bClearBuff(64)
        If blCheckData(strMsg) = False Then
            MsgBox(strMsg, MsgBoxStyle.SystemModal) : Exit Sub
        End If
        If MsgBox("Import patient information.", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then Exit Sub
        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal) : Exit Sub
        End If
        ' Must run before sending, because the callback later sends strSendData1 and strSendData2
        ' as the second and third packets.
        MakeSendData()
        Me.Enabled = False
        strOrder = "W135A" + Format(nudNumber.Value, "0000") + "|"
        SendHID(strOrder, AddressOf RecvWritePatientInfo)
        intRecvCnt = 0
    End Sub

    Private Sub RecvWritePatientInfo(ByVal bRData As Byte())
        Dim strCmd As String
        Dim bClearBuff As Byte()
        ReDim bClearBuff(64)
        Select Case intRecvCnt
            Case 0
                If bRData(1) = &H15 Then
                    MsgBox("Patient information does not exist.", MsgBoxStyle.SystemModal)
                    ReceiveProc = Nothing
                    Me.Enabled = True
                    Exit Sub
                End If
                ByteCopy(bRData, bRecvBuff1)
                ' The second packet carries the ID, name and flag fields.
                strCmd = "W135B" + strSendData1 + "|"
                SendHID(strCmd, AddressOf RecvWritePatientInfo)
                intRecvCnt = 1
            Case 1
                If bRData(1) = &H15 Then
                    MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
                    ReceiveProc = Nothing
                    Me.Enabled = True
                    Exit Sub
                End If
                ' The third packet carries the eight time slots and both thresholds.
                strCmd = "W135C" + strSendData2 + "|"
                SendHID(strCmd, AddressOf RecvWritePatientInfo)
                intRecvCnt = 2
            Case Else
                ReceiveProc = Nothing
                If bRData(1) = &H15 Then
                    MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
                    Me.Enabled = True
                    Exit Sub
                End If
                MsgBox("Patient information is exported.", MsgBoxStyle.SystemModal)
                Me.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns True unless a check fails, and puts the first failure's message in strMsg. It also
    ''' trims the ID and name text boxes in place, so MakeSendData encodes the trimmed text.
    ''' </summary>
    Private Function blCheckData(ByRef strMsg As String) As Boolean
        Dim i, n As Integer
        Dim lnArray(8) As Long
        Dim blDateFlag As Boolean
        blCheckData = True
        txtPatientID.Text = Trim(txtPatientID.Text)
        If Len(txtPatientID.Text) > 15 Then
            strMsg = "Patient ID digits exceed 15." : blCheckData = False : Exit Function
        ElseIf Len(txtPatientID.Text) = 0 Then
            strMsg = "Specify patient ID." : blCheckData = False : Exit Function
        End If
        txtPatientName.Text = Trim(txtPatientName.Text)
        If Len(txtPatientName.Text) > 15 Then
            strMsg = "Patient name exceeds 15 digits." : blCheckData = False : Exit Function
        End If
        If rbtnIDTypeOrder.Checked = False And rbtnIDTypePatient.Checked = False Then
            strMsg = "Select ID type." : blCheckData = False : Exit Function
        End If
        For i = 1 To 8
            ' Converts each slot to minutes as hour index × 60 plus minute index × 10. For
            ' example, hour index 7 with minute index 3 gives 450.
            lnArray(i) = objListH(i).SelectedIndex * 60 + objListL(i).SelectedIndex * 10
        Next i
        blDateFlag = False
        ' Compares each slot with the next one, with slot 8 wrapping round to slot 1. Equal times
        ' are rejected, and only one drop is allowed, the wrap past midnight. Times of 420, 480 …
        ' 1320 pass because only the 1320-to-420 step drops.
        For i = 1 To 8
            n = i + 1
            If i = 8 Then n = 1
            If lnArray(i) = lnArray(n) Then strMsg = "Clock setting is wrong." : blCheckData = False : Exit Function
            If lnArray(i) > lnArray(n) Then
                If blDateFlag = True Then strMsg = "Clock setting is wrong." : blCheckData = False : Exit Function
                blDateFlag = True
            End If
        Next i
        ' High must lie between 120 and 800, and low between 10 and 100, both inclusive.
        If nudThresholdHigh.Value > 800 Then
            strMsg = "High value exceeds 800." : blCheckData = False : Exit Function
        ElseIf nudThresholdHigh.Value < 120 Then
            strMsg = "High value is lower than 120." : blCheckData = False : Exit Function
        End If
        If nudThresholdLow.Value > 100 Then
            strMsg = "Low value exceeds 100." : blCheckData = False : Exit Function
        ElseIf nudThresholdLow.Value < 10 Then
            strMsg = "Low values less than 10." : blCheckData = False : Exit Function
        End If
    End Function


    Sub MakeSendData()
        Dim i As Integer
        Dim strData As String
        Dim bData As Integer
        ' strSendData1 is 34 characters: a 2-digit ID length, the ID and the name each
        ' space-padded to 15, and 2 hex flag digits. Validation keeps the length at 15 or less.
        strData = Format(Len(txtPatientID.Text), "00") ' 2 byte
        strData = strData & strLeft(txtPatientID.Text & strRepeat(" ", 15), 15) '15 byte
        strData = strData & strLeft(txtPatientName.Text & strRepeat(" ", 15), 15) '15 byte
        bData = 0
        If cbDispPName.Checked = False Then bData = bData Or &H1
        If rbtnIDTypeOrder.Checked = True Then bData = bData Or &H80
        ' Left-pads to two hex digits, so a flag value of 1 becomes "01" and &H81 becomes "81".
        strData = strData & strRight("00" + Hex(bData), 2) ' 1 byte
        strSendData1 = strData
        ' strData for TypeC
        strData = ""
        For i = 1 To 8
            ' Each slot adds 4 digits. Hour index 7 with minute index 3 gives "0730", the reverse
            ' of SetData's parsing.
            strData = strData + Format(objListH(i).SelectedIndex, "00") + Format((objListL(i).SelectedIndex * 10), "00")
        Next i
        ' Appends the 3-digit low and 4-digit high thresholds after the 32 time digits, making
        ' strSendData2 39 characters.
        strData = strData + Format(nudThresholdLow.Value, "000")
        strData = strData + Format(nudThresholdHigh.Value, "0000")
        strSendData2 = strData
    End Sub
End Class
