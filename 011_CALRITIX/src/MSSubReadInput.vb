''' <summary>
''' Shows the meter's live input state, polling it over and over. Load checks that the meter is
''' connected and sends the read command. The reply handler decodes one status value into eight
''' labels and then starts Timer1. Each tick stops the timer, checks the connection again and sends
''' the next read. A new read is therefore sent only after the last reply was handled, and the form
''' closes when the meter is missing.
''' </summary>
Public Class MSSubReadInput

    Private Sub MSSubFormTimeSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Enter a State No meter." & Format(intHIDNo, "0")
        If blCheckMeter() = False Then
            Timer1.Enabled = False
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal, Nothing)
            Me.Close()
            Exit Sub
        End If
        'Meter communications
        SendInPutRead()
    End Sub

    'Send input status meter
    Private Sub SendInPutRead()
        ' RecvInputRead is passed as the handler for the reply to this command.
        Call SendHID("R500|", AddressOf RecvInputRead)
    End Sub

    'Reply from the state input meter
    'Input: bRData = Meter returns data
    Private Sub RecvInputRead(ByVal bRData() As Byte)
        'Disable receive processing
        ReceiveProc = Nothing

        'Normal answer
        If bRData(1) <> &H15 Then
            ' The two characters from offset 1 are parsed as hex, one bit per input: "2B" gives
            ' 43, bits 0, 1, 3 and 5, so left and middle are pressed, the sensor is in and FNo. 1
            ' shows "No holes".
            Dim bVal As Integer = Val("&H" & strByte2String(bRData, 1, 2))
            'Button left
            If bVal And &H1 Then
                lblButtonLeft.Text = "Press"
            Else
                lblButtonLeft.Text = "Release"
            End If
            'Button in the Middle
            If bVal And &H2 Then
                lblButtonMiddle.Text = "Press"
            Else
                lblButtonMiddle.Text = "Release"
            End If
            'Right button
            If bVal And &H4 Then
                lblButtonRight.Text = "Press"
            Else
                lblButtonRight.Text = "Release"
            End If
            'Sensor insert
            If bVal And &H8 Then
                lblSensorIn.Text = "Yes"
            Else
                lblSensorIn.Text = "None"
            End If
            'USB insert
            If bVal And &H10 Then
                lblUSBIn.Text = "Yes"
            Else
                lblUSBIn.Text = "None"
            End If
            'FNo. 1
            If bVal And &H20 Then
                ' The sense is inverted here: a set bit means no holes.
                lblFNo1.Text = "No holes"
            Else
                lblFNo1.Text = "Hole"
            End If
            'FNo. 2
            If bVal And &H40 Then
                lblFNo2.Text = "No holes"
            Else
                lblFNo2.Text = "Hole"
            End If
            'Button (bar code)
            If bVal And &H80 Then
                lblButtonBarCode.Text = "Press"
            Else
                lblButtonBarCode.Text = "Release"
            End If

            ' Polling restarts only after a normal reply.
            Timer1.Enabled = True

        Else
            ' The timer is not re-enabled on this path, so polling stops after an abnormal reply.
            MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal, Nothing)
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopping the timer keeps ticks from piling up while the read or message box is pending.
        Timer1.Enabled = False
        'Is counter connected?
        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal, Nothing)
            Me.Close()
            Exit Sub
        End If
        'Meter communications
        SendInPutRead()
    End Sub

End Class
