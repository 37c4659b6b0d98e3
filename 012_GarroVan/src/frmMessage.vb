' A message dialog that shows gMessage and closes on OK or after a countdown. Shown copies the
' text, resets the count and starts a 500 ms timer. Each tick adds one, and the form closes at the
' 14th tick, about seven seconds.
Option Explicit On
Public Class frmMessage
    Private Const CLOSE_TIMER As Integer = 7000
    Private Const TIMER_INTERVAL As Integer = 500
    Private Const TIMER_COUNT As Integer = 14
    Public gMessage As String
    Private mTimerCount As Integer

    Public Sub SetTimerCountClose()
        ' Setting the count to 13 leaves one tick, so the form closes within about 500 ms. A call
        ' made before Shown is undone, because Shown resets the count to 0.
        mTimerCount = 13
    End Sub

    Private Sub frmMessage_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            'Enable the Timer here
            lblMessage.Text = gMessage
            mTimerCount = 0
            timClose.Interval = TIMER_INTERVAL
            timClose.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub timClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timClose.Tick
        Try
            mTimerCount = mTimerCount + 1
            If mTimerCount >= TIMER_COUNT Then
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
