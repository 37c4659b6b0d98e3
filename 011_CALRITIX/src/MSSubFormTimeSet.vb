''' <summary>
''' 時刻設定
''' </summary>
Public Class MSSubFormTimeSet
    Inherits MSSubFormTemplate

    Friend Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills every field from the PC clock when the form opens, so the form starts at the local
    ''' time until the meter's time is read. The weekday combo box uses index 0 for Sunday through 6
    ''' for Saturday; the receive and send code converts to and from the meter's weekday digit.
    ''' </summary>
    Private Sub MSSubFormTimeSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'タイトル
        Me.Text = "Set time.  No meter." & Format(intHIDNo, "0")

        '読込んでセット
        Dim nowTime As DateTime
        nowTime = Now

        'オブジェクトに値をセット
        Me.nudYear.Value = nowTime.Year
        Me.nudMonth.Value = nowTime.Month
        Me.nudDay.Value = nowTime.Day
        Me.nudHour.Value = nowTime.Hour
        Me.nudMinute.Value = nowTime.Minute
        Me.nudSecond.Value = nowTime.Second

        '曜日をセット
        If nowTime.DayOfWeek = DayOfWeek.Sunday Then
            Me.cmbbWeak.SelectedIndex = 0
        ElseIf nowTime.DayOfWeek = DayOfWeek.Monday Then
            Me.cmbbWeak.SelectedIndex = 1
        ElseIf nowTime.DayOfWeek = DayOfWeek.Tuesday Then
            Me.cmbbWeak.SelectedIndex = 2
        ElseIf nowTime.DayOfWeek = DayOfWeek.Wednesday Then
            Me.cmbbWeak.SelectedIndex = 3
        ElseIf nowTime.DayOfWeek = DayOfWeek.Thursday Then
            Me.cmbbWeak.SelectedIndex = 4
        ElseIf nowTime.DayOfWeek = DayOfWeek.Friday Then
            Me.cmbbWeak.SelectedIndex = 5
        ElseIf nowTime.DayOfWeek = DayOfWeek.Saturday Then
            Me.cmbbWeak.SelectedIndex = 6
        End If

    End Sub

    '日付を確認する処理
    Private Sub Date_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckDate.Click
        ' Starts at -1, which also clears the combo box selection. After the call it is used as
        ' the weekday index, so blCheckDate is expected to fill it for a valid date.
        Dim intDOW As Integer = -1
        If blCheckDate(Me.nudYear.Value, Me.nudMonth.Value, Me.nudDay.Value, intDOW) = False Then
            Me.cmbbWeak.SelectedIndex = -1
            MsgBox("The date is wrong.", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal)
        Else
            Me.cmbbWeak.SelectedIndex = intDOW
            MsgBox("The date is correct", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal)
        End If
    End Sub

    '現在の日付を読込んでセット
    Private Sub btnReadDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReadDate.Click

        Dim bRdata(64) As Byte

        If MsgBox("Import date/time.", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        ' Blocks further clicks while the request is pending. RecvReadDate turns the form back on
        ' in both its error path and its success path.
        Me.Enabled = False

        'デバイス現在時刻読込
        Call SendHID("R001|", AddressOf Me.RecvReadDate)

    End Sub

    Private Sub RecvReadDate(ByVal bRData() As Byte)

        ' Resets ReceiveProc before handling the reply. RecvWriteDate does the same as its first
        ' step.
        Me.ReceiveProc = Nothing

        ' Byte 0 is skipped. A value of &H15 (ASCII NAK) in byte 1 is taken as a failed exchange,
        ' and none of the fields change.
        If bRData(1) = &H15 Then
            MsgBox("Communication is abnormal.", vbOKOnly + MsgBoxStyle.SystemModal)
            Me.Enabled = True
            Exit Sub
        End If

        Dim strRData As String

        ' Takes 13 characters starting at byte 1, laid out as YYMMDDhhmmssW. For example,
        ' "2503141530452" gives year 2025, March 14, 15:30:45, and weekday digit 2.
        strRData = strByte2String(bRData, 1, 13)

        'オブジェクトに値をセット
        Me.nudYear.Value = Val(Mid(strRData, 1, 2)) + 2000 '年
        Me.nudMonth.Value = Val(Mid(strRData, 3, 2)) '月
        Me.nudDay.Value = Val(Mid(strRData, 5, 2)) '日
        Me.nudHour.Value = Val(Mid(strRData, 7, 2)) '時
        Me.nudMinute.Value = Val(Mid(strRData, 9, 2)) '分
        Me.nudSecond.Value = Val(Mid(strRData, 11, 2)) '秒
        ' The meter's weekday runs from 1 to 7. Mod 7 maps 7 to index 0 (Sunday), and 1 to 6 keep
        ' their own index (Monday to Saturday).
        Me.cmbbWeak.SelectedIndex = Val(Mid(strRData, 13, 1)) Mod 7 '曜日

        MsgBox("Read the date and time.", vbOKOnly + MsgBoxStyle.SystemModal)

        Me.Enabled = True

    End Sub

    '表示している時刻に設定する
    Private Sub btnWriteDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWriteDate.Click

        Dim strSendString As String
        Dim intDOW As Integer = -1
        Dim bRdata(64) As Byte

        '日付に誤りがないことを確認する
        If blCheckDate(Me.nudYear.Value, Me.nudMonth.Value, Me.nudDay.Value, intDOW) = False Then
            Me.cmbbWeak.SelectedIndex = -1
            MsgBox("The date is wrong.", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal)
            Exit Sub
        Else
            Me.cmbbWeak.SelectedIndex = intDOW
        End If

        If MsgBox("Read the date and time.", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        Me.Enabled = False

        '現在時刻設定
        strSendString = "W001"
        ' The year is sent as two digits, which holds only for years 2000 to 2099. This matches
        ' RecvReadDate adding 2000 back.
        strSendString += Microsoft.VisualBasic.Format(Me.nudYear.Value - 2000, "00") '年
        strSendString += Microsoft.VisualBasic.Format(Me.nudMonth.Value, "00") '月
        strSendString += Microsoft.VisualBasic.Format(Me.nudDay.Value, "00") '日
        strSendString += Microsoft.VisualBasic.Format(Me.nudHour.Value, "00") '時
        strSendString += Microsoft.VisualBasic.Format(Me.nudMinute.Value, "00") '分
        strSendString += Microsoft.VisualBasic.Format(Me.nudSecond.Value, "00") '秒
        ' Reverses the Mod 7 mapping used when reading. Sunday gives (0+6) Mod 7 + 1 = 7, Monday
        ' gives 1, and Saturday gives 6.
        strSendString += Microsoft.VisualBasic.Format((intDOW + 6) Mod 7 + 1, "0") '曜日
        strSendString += "|"

        Call SendHID(strSendString, AddressOf Me.RecvWriteDate)

    End Sub

    Private Sub RecvWriteDate(ByVal bRData() As Byte)

        Me.ReceiveProc = Nothing

        ' Only &H6 (ASCII ACK) in byte 1 counts as success. Any other value is reported as a
        ' failure.
        If bRData(1) = &H6 Then
            MsgBox("Set date and time.", vbOKOnly + MsgBoxStyle.SystemModal)
        Else
            MsgBox("Failed to set the date and time.", vbOKOnly + MsgBoxStyle.SystemModal)
        End If
        Me.Enabled = True

    End Sub

End Class
