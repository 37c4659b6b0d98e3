' Lets the user choose the three RFID buzzer flags and a buzzer volume, and test that volume. On
' load, LoadConfig fills the checkboxes from the getIni values, and the form then saves the system
' master volume and mute state in def_volume and def_mute. Update writes the flags and volume
' through PgRfidexeXML and closes the form. Volume Test changes the real system volume, and
' FormClosing puts back the saved values.
Option Strict On
Option Explicit On

Public Class frmGLSetting

    'ボリュームのデフォルト値
    Private def_mute As Boolean
    ''' <summary>
    ''' Master volume is a fraction from 0 to 1 that maps to the trackbar times 100. If Load fails
    ''' before it is read, it stays 0 and def_mute stays False, and closing then applies those
    ''' values.
    ''' </summary>
    Private def_volume As Single

    ''' <summary>
    ''' XMLファイルから設定を読み込む
    ''' </summary>
    Private Sub LoadConfig()

        ' Any nonzero value from a getIni function checks its box. Exceptions are swallowed, so a
        ' failure leaves the boxes in their designer state.
        Try

            If (getIniBuzzarOnConnected() <> 0) Then
                Me.chkBuzzarOnConnected.Checked = True
            Else
                Me.chkBuzzarOnConnected.Checked = False
            End If

            If (getIniBuzzarOnErrDisconnected() <> 0) Then
                Me.chkBuzzarOnErrDisconnected.Checked = True
            Else
                Me.chkBuzzarOnErrDisconnected.Checked = False
            End If

            If (getIniBuzzarOnDisconnected() <> 0) Then
                Me.chkBuzzarOnDisconnected.Checked = True
            Else
                Me.chkBuzzarOnDisconnected.Checked = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' 設定をXMLファイルに書き出し
    ''' </summary>
    Private Sub SaveConfig()

        ' Each box is written as "1" or "0". A False return from SetValueBySettingConfig becomes
        ' an IOException named after the key, and it is rethrown to btnUpdate_Click. Keys written
        ' before a failure stay written.
        Try

            If (Me.chkBuzzarOnConnected.Checked = True) Then
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "1") Then Throw New IO.IOException("BuzzarOnConnected")
            Else
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "0") Then Throw New IO.IOException("BuzzarOnConnected")
            End If

            If (Me.chkBuzzarOnErrDisconnected.Checked = True) Then
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "1") Then Throw New IO.IOException("BuzzarOnErrDisconnected")
            Else
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "0") Then Throw New IO.IOException("BuzzarOnErrDisconnected")
            End If

            If (Me.chkBuzzarOnDisconnected.Checked = True) Then
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "1") Then Throw New IO.IOException("BuzzarOnDisconnected")
            Else
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "0") Then Throw New IO.IOException("BuzzarOnDisconnected")
            End If



        Catch ex As Exception
            Throw
        End Try

    End Sub

    '********************************************************************************
    'Form event
    '********************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try

            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmGLSetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Runs on every close, whether from Update, Cancel or the window frame, so a volume set by
        ' Volume Test does not outlive the form.
        Using myVolume As New MMDeviceApi.CAEndpointVolume()
            'Modify Volume
            myVolume.MasterVolume = Me.def_volume
            myVolume.Mute = Me.def_mute
        End Using

    End Sub

    Private Sub frmGLSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' LoadConfig swallows its own errors, so the volume capture below still runs.
            Me.LoadConfig()

            'ボリューム初期値
            Using myVolume As New MMDeviceApi.CAEndpointVolume()
                'Get Volume
                Me.def_volume = myVolume.MasterVolume
                Me.def_mute = myVolume.Mute

                'Load Buzzar volume.
                Dim sttmp As String = PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "BuzzarVol")

                ' A missing or non-numeric stored value falls back to the current system volume,
                ' so 0.35 shows as 35.
                If Not IsNumeric(sttmp) Then
                    Me.trkVolume.Value = CInt(Me.def_volume * 100)
                Else
                    Dim inttmp As Integer
                    inttmp = Integer.Parse(sttmp)
                    ' Clamps a stored value into the trackbar range, so 150 becomes the maximum.
                    If inttmp < Me.trkVolume.Minimum Then
                        inttmp = Me.trkVolume.Minimum
                    End If
                    If inttmp > Me.trkVolume.Maximum Then
                        inttmp = Me.trkVolume.Maximum
                    End If
                    Me.trkVolume.Value = inttmp
                End If

            End Using

            ' Sets the label directly because assigning an unchanged Value does not raise
            ' ValueChanged.
            Me.lblVol.Text = CStr(Me.trkVolume.Value)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Try

            ' Any save failure ends in the Catch below, which shows the message and leaves the
            ' form open.
            Call SaveConfig()

            'Save Buzzar volume.
            If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarVol", Me.trkVolume.Value.ToString) Then Throw New IO.IOException("BuzzarVol")

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, "設定を保存できませんでした。" & Environment.NewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnVolTest_Click(sender As Object, e As EventArgs) Handles btnVolTest.Click

        ' Sets the system volume to the slider value divided by 100, so 40 becomes 0.4, and
        ' unmutes it. The change is not undone here; closing the form restores it.
        Using myVolume As New MMDeviceApi.CAEndpointVolume()
            'Modify Volume
            myVolume.MasterVolume = CSng(Me.trkVolume.Value / 100)
            myVolume.Mute = False
            Threading.Thread.Sleep(100)
            Call PlaySound()
        End Using

    End Sub

    Private Sub trkVolume_ValueChanged(sender As Object, e As EventArgs) Handles trkVolume.ValueChanged
        Me.lblVol.Text = CStr(Me.trkVolume.Value)
    End Sub
End Class
