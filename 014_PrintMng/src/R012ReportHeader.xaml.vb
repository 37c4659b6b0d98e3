' Fills a report header's labels with the page number, total page count, the current time, and the
' colon-prefixed ward ID, term and meter values, then fixes the header's size. Any exception is
' written to the action log instead of being thrown.
Imports System.Printing

Partial Public Class R012ReportHeader
#Region "Constant and Members"
    Private Const CLASS_NAME As String = "R012ReportHeader"
#End Region

#Region "Function"

    Public Sub SetPrm(ByVal prmPageCount As String, ByVal prmAllPageCount As String, ByVal SetByotoId As String, ByVal SetTerm As String, ByVal SetMeter As String)
        Try
            '===& = ByVal SetByotoId               As String (病棟ID)

            lblPage.Content = prmPageCount
            lblAllPage.Content = prmAllPageCount
            ' The time is read when SetPrm runs, so each header shows the moment it was filled
            ' rather than when it was printed.
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")
            lblByoto.Content = ": " & SetByotoId
            lblDispTerm.Content = ": " & SetTerm
            lblMeter.Content = ": " & SetMeter

            ' The size is set after the labels so the header always ends up 1053 by 100.
            Me.Height = 100.0
            Me.Width = 1053.0

        Catch ex As Exception
            ' Only the message is logged and the caller sees no error, so labels set before the
            ' failure keep their new values.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Forms, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

#End Region

End Class
