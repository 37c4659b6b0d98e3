' A settings form for three buzzer options. On load it reads each flag through ComFunc and ticks
' the matching box when the value is nonzero. Update writes every box back as "1" or "0" under
' RfidSetting through PgRfidexeXML, and closes only if all three writes succeed. Cancel closes
' without writing anything.
Option Explicit On
Public Class frmTakayaSetting
    ''' <summary>
    ''' Any nonzero value counts as on. If a read throws, the remaining checks are skipped silently,
    ''' and those boxes keep their initial state.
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

            If ComFunc.getIniBuzzarOnDisconnected <> 0 Then
                chkBuzzarOnDisconnected.Checked = True
            Else
                chkBuzzarOnDisconnected.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes 1 or 0 under RfidSetting. Errors are passed on to the caller, so if a write fails,
    ''' the keys written before it stay changed and btnUpdate reports it and keeps the form open.
    ''' </summary>
    Private Sub SaveConfig()
        ' Keys are written one at a time: connected, then error-disconnected, then disconnected. A
        ' False return becomes an IOException whose message is the key name. btnUpdate displays
        ' that key name.
        Try
            If chkBuzzarOnConnected.Checked = True Then
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "1") Then Throw New IO.IOException("BuzzarOnConnected")
            Else
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnConnected", "0") Then Throw New IO.IOException("BuzzarOnConnected")
            End If

            If chkBuzzarOnErrDisconnected.Checked = True Then
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "1") Then Throw New IO.IOException("BuzzarOnErrDisconnected")
            Else
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnErrDisconnected", "0") Then Throw New IO.IOException("BuzzarOnErrDisconnected")
            End If

            If chkBuzzarOnDisconnected.Checked = True Then
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "1") Then Throw New IO.IOException("BuzzarOnDisconnected")
            Else
                If Not PgRfidexeXML.SetValueBySettingConfig("RfidSetting", "BuzzarOnDisconnected", "0") Then Throw New IO.IOException("BuzzarOnDisconnected")
            End If
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its stack trace intact, so btnUpdate
            ' sees both the IOExceptions and any other failure.
            Throw
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the checkboxes from stored settings before the form first appears.
    ''' </summary>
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
            ' The error box is captioned with the form's title and shows the exception message.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
