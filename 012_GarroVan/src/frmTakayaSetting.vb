Option Explicit On
Public Class frmTakayaSetting
    ''' <summary>
    ''' Any nonzero stored value checks the box; only 0 clears it.
    ''' </summary>
    Private Sub LoadConfig()
        Try
            If ComFunc.getIniBuzzarOnConnected <> 0 Then
                chkBuzzarOnConnected.Checked = True
            Else
                chkBuzzarOnConnected.Checked = False
            End If

            If ComFunc.getIniBuzzarOnErrDisconnected <> 0 Then
                chkBuzzarOnErrDisconnected.Checked = True
            Else
                chkBuzzarOnErrDisconnected.Checked = False
            End If

            ' This box is the one labelled as ringing on successful completion; the abnormal-exit
            ' case is BuzzarOnErrDisconnected.
            If ComFunc.getIniBuzzarOnDisconnected <> 0 Then
                chkBuzzarOnDisconnected.Checked = True
            Else
                chkBuzzarOnDisconnected.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes 1 or 0 under RfidSetting. Errors are swallowed here, so if a write fails, the keys
    ''' written before it stay changed and btnUpdate still closes the form.
    ''' </summary>
    Private Sub SaveConfig()
        Try
            If chkBuzzarOnConnected.Checked = True Then
                PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "1")
            Else
                PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "0")
            End If

            If chkBuzzarOnErrDisconnected.Checked = True Then
                PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "1")
            Else
                PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "0")
            End If

            If chkBuzzarOnDisconnected.Checked = True Then
                PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "1")
            Else
                PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "0")
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmTakayaSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            LoadConfig()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            SaveConfig()
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
