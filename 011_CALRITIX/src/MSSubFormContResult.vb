''' <summary>
''' Reads one stored control measurement from the meter over USB HID and shows it on the form. The
''' Read button checks the entered number, disables the form and sends an "R112A" request, with
''' RecvContRead as the reply handler. RecvContRead uses intRecvCnt to tell the two replies apart.
''' It saves the first reply in bRecvBuff1, then sends "R112B" for the same number. When the second
''' reply arrives, it hands both buffers to SetData, which decodes fixed-position text fields and
''' flag bits into the labels, check boxes and combo boxes. Every path that ends the exchange
''' re-enables the form.
''' </summary>
Friend Class MSSubFormContResult
    Inherits MSSubFormTemplate
    'USB HIDのデータ初期化状態
    Dim intRecvCnt As Integer
    ''' <summary>
    ''' Both buffers have 65 bytes (indexes 0 to 64). The R112A reply is kept here until the R112B
    ''' reply arrives, because SetData needs both at once.
    ''' </summary>
    Dim bRecvBuff1(64) As Byte
    Dim bRecvBuff2(64) As Byte

    Private Sub MSSubFormContResult_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Measurement result(control) display No meter. = " + intHIDNo.ToString
    End Sub

    Private Sub btnEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub

    '基本画面が最初に開かれたときの初期化処理
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnDataRead_Click_1(sender As System.Object, e As System.EventArgs) Handles btnDataRead.Click
        Dim bSendData(64) As Byte

        ' Val returns 0 for text that is not numeric, so only an empty box is rejected here.
        If txtMeasNo.Text = vbNullString Then
            MsgBox("Specify the number.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        ' Numbers up to 10000 pass this check.
        If Val(txtMeasNo.Text) > 10000 Then
            MsgBox("Number is too big.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        If MsgBox("Import measurement results (control).", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        '測定装置の確認
        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        '処理中は当画面を触らせないようにする
        Me.Enabled = False
        ' The number is padded to four digits. For example, "37" produces the request
        ' "R112A0037|".
        Dim strSend As String = "R112A" & Format(Val(txtMeasNo.Text), "0000") & "|"
        SendHID(strSend, AddressOf RecvContRead)
        ' A value of 0 makes the next reply be handled as the R112A response.
        intRecvCnt = 0
    End Sub

    Private Sub RecvContRead(bRData() As Byte)
        Dim bSendData(64) As Byte

        ' The first reply must be handled before R112B is sent, because the meter has to receive
        ' R112A and R112B in that order.
        If (intRecvCnt = 0) Then
            '初回送信時はR112AとR112Bの順番でデータを送信する必要があるため処理を分ける
            'R112Aのレスポンス
            If bRData(1) = &H15 Then
                MsgBox("The data is not available.", MsgBoxStyle.SystemModal)
                ReceiveProc = Nothing
                Me.Enabled = True
                Exit Sub
            End If

            '最初を待避
            Call ByteCopy(bRData, bRecvBuff1)

            'R112Bを送信
            Dim strSend As String = "R112B" & Format(Val(txtMeasNo.Text), "0000") & "|"
            ' The number is read again from the text box, which cannot change while the form is
            ' disabled. The same handler is registered for the second reply.
            SendHID(strSend, AddressOf RecvContRead)
            intRecvCnt = 1
        Else
            'R112Bのレスポンス
            ReceiveProc = Nothing
            ' ReceiveProc is cleared before the check, so the exchange ends whether or not this
            ' reply succeeds.
            If bRData(1) = &H15 Then
                MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
                Me.Enabled = True
                Exit Sub
            End If

            Call ByteCopy(bRData, bRecvBuff2)

            'データセット
            Call SetData(bRecvBuff1, bRecvBuff2)
            MsgBox("Control data is imported.", MsgBoxStyle.SystemModal)
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' bData2 is the R112A reply and bData3 is the R112B reply. Fields are read by start index and
    ''' length, beginning at index 1, so byte 0 is never shown.
    ''' </summary>
    Private Sub SetData(bData2() As Byte, bData3() As Byte)
        Dim bFlag1 As Byte
        Dim bFlag2 As Byte
        Dim bFlag3 As Byte

        lblMeasConc.Text = strByte2String(bData2, 1, 4)
        ' Only the last two digits of the year are stored, so "20" is added in front: yy becomes
        ' "20yy".
        lblDate.Text = ("20" & strByte2String(bData2, 5, 2) & "/" & _
                        strByte2String(bData2, 7, 2) & "/" & _
                        strByte2String(bData2, 9, 2) & " " & _
                        strByte2String(bData2, 11, 2) & ":" & _
                        strByte2String(bData2, 13, 2) & ":" & _
                        strByte2String(bData2, 15, 2))

        ' Each flag byte is sent as two hex characters at offsets 17, 19 and 21, and bHex2Bin1
        ' converts them to a byte.
        bFlag1 = bHex2Bin1(strByte2String(bData2, 17, 2))
        bFlag2 = bHex2Bin1(strByte2String(bData2, 19, 2))
        bFlag3 = bHex2Bin1(strByte2String(bData2, 21, 2))

        If (bFlag1 And &H1) <> 0 Then
            cbCont.Checked = True
        Else
            cbCont.Checked = False
        End If

        If (bFlag1 And &H2) <> 0 Then
            cbDelete.Checked = True
        Else
            cbDelete.Checked = False
        End If

        If (bFlag1 And &H4) <> 0 Then
            cbTemperture.Checked = True
        Else
            cbTemperture.Checked = False
        End If

        ' Bits 3 and 4 give an index from 0 to 3. For example, bFlag1 = &H10 gives &H10 / 8 = 2,
        ' and &H18 gives 3.
        cmbbContType.SelectedIndex = (bFlag1 And &H18) / 8

        ' A set bit selects index 0; a clear bit selects index 1.
        If (bFlag1 And &H20) <> 0 Then
            cmbbQCResult.SelectedIndex = 0
        Else
            cmbbQCResult.SelectedIndex = 1
        End If

        If (bFlag1 And &H40) <> 0 Then
            cbHigh2.Checked = True
        Else
            cbHigh2.Checked = False
        End If
        If (bFlag1 And &H80) <> 0 Then
            cbLow2.Checked = True
        Else
            cbLow2.Checked = False
        End If
        If (bFlag2 And &H1) <> 0 Then
            cbRevisedByUser.Checked = True
        Else
            cbRevisedByUser.Checked = False
        End If
        If (bFlag2 And &H20) <> 0 Then
            cbControleNoRead.Checked = True
        Else
            cbControleNoRead.Checked = False
        End If
        If (bFlag2 And &H40) <> 0 Then
            cbNurseIDReadSet.Checked = True
        Else
            cbNurseIDReadSet.Checked = False
        End If
        If (bFlag2 And &H80) <> 0 Then
            cbSensorNoReadSet.Checked = True
        Else
            cbSensorNoReadSet.Checked = False
        End If
        ' In bFlag3 the meaning is reversed: a set bit leaves the "was read" box unchecked.
        If (bFlag3 And &H1) <> 0 Then
            cbControlIDWasRead.Checked = False
        Else
            cbControlIDWasRead.Checked = True
        End If
        If (bFlag3 And &H4) <> 0 Then
            cbSensorIDWasRead.Checked = False
        Else
            cbSensorIDWasRead.Checked = True
        End If
        If (bFlag3 And &H10) <> 0 Then
            cbNurseIDWasRead.Checked = False
        Else
            cbNurseIDWasRead.Checked = True
        End If

        ' These fields fill R112A offsets 23 to 39 with no gaps.
        lblMeasNo.Text = strByte2String(bData2, 23, 5)
        lblCRangeUpper.Text = strByte2String(bData2, 28, 4)
        lblCRangeLower.Text = strByte2String(bData2, 32, 3)
        lblMeasNoSeq.Text = strByte2String(bData2, 35, 5)


        ' Each R112B field is a two-character digit count followed by a fixed-width, space-trimmed
        ' value. The expiry dates are two-character year and month pairs.
        lblNurseIDDigit.Text = strByte2String(bData3, 1, 2) + "Digit"
        lblNurseID.Text = Trim(strByte2String(bData3, 3, 15))
        lblContLotNoDigit.Text = strByte2String(bData3, 18, 2) + "Digit"
        lblContLotNo.Text = Trim(strByte2String(bData3, 20, 7))
        lblSensorLotNoDigit.Text = strByte2String(bData3, 27, 2) + "Digit"
        lblSensorLotNo.Text = Trim(strByte2String(bData3, 29, 7))
        lblContExpiryDate.Text = strByte2String(bData3, 36, 2) + "Year" + strByte2String(bData3, 38, 2) + "Month"
        lblSensorExpiryDate.Text = strByte2String(bData3, 40, 2) + "Year" + strByte2String(bData3, 42, 2) + "Month"
    End Sub

End Class
