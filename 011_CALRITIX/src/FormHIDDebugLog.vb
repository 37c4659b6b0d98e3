''' <summary>
''' Keeps a rolling text log of HID traffic for display. DispText can be called from any thread: it
''' formats one packet as a line, appends it to the shared buffer strDispString under a lock and
''' raises blReqDisp. On each tick, Timer1 checks that flag, drops the oldest lines until the buffer
''' is no longer than nudDispNum.Value characters, and shows the result if cbDispEnable is checked.
''' btnRenewal redraws the buffer on demand, and btnClear empties both the buffer and the text box.
''' </summary>
Public Class FormHIDDebugLog


    Dim strDispString As String = Nothing
    Dim blReqDisp As Boolean = False



    Public Sub DispText(ByVal iType As Integer, ByVal bData() As Byte, ByVal intHIDNo As Integer)

        Dim dataLen As Integer
        Dim iCnt As Integer

        ' Byte 0 is skipped and the payload runs up to the first zero byte. For {x,65,66,0} the
        ' zero is at index 3, so dataLen is 2; with no zero, every byte after index 0 is taken.
        dataLen = bData.Count - 1 'キャラクタ数
        For iCnt = 1 To bData.Count - 1
            If bData(iCnt) = 0 Then
                dataLen = iCnt - 1
                Exit For
            End If
        Next
        Dim data As String
        Dim direction As String

        ' Only type 0 is logged as sent ("S"); any other value is logged as received ("R").
        If iType = 0 Then
            direction = "S"
        Else
            direction = "R"
        End If
        data = strByte2String(bData, 1, dataLen)
        data = strChangeControlChar(data)
        data = "Meter=" + intHIDNo.ToString + "," + direction + ",DATA=""" + data + """" + vbCrLf
        ' The lock keeps the append and the flag together so the timer never reads half an update.
        SyncLock Me
            strDispString += data
            blReqDisp = True
        End SyncLock


    End Sub
    Private Function strChangeControlChar(ByVal strDispString As String) As String
        Dim strWork As String
        Dim strRetString As String = Nothing
        Dim iCnt As Integer

        ' Four control characters become bracketed names and the rest pass through unchanged; an
        ' empty input returns Nothing.
        For iCnt = 1 To Len(strDispString)
            strWork = Mid(strDispString, iCnt, 1)
            Select Case strWork
                Case ChrW(6)
                    strWork = "[ACK]"
                Case ChrW(&H15)
                    strWork = "[NAK]"
                Case ChrW(4)
                    strWork = "[EOT]"
                Case ChrW(5)
                    strWork = "[ENQ]"
            End Select
            strRetString += strWork
        Next
        Return (strRetString)
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first match, or 0 when there is none.
    ''' </summary>
    Private Function iSearch(ByVal strString As String, ByVal strChar As String) As Integer
        Dim iSeartPos As Integer = 0

        Dim iCnt As Integer
        For iCnt = 1 To Len(strString)
            If Mid(strString, iCnt, Len(strChar)) = strChar Then
                iSeartPos = iCnt
                Exit For
            End If
        Next
        Return (iSeartPos)
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim iSeartPos As Integer
        Dim strWork As String
        If blReqDisp Then
            SyncLock Me
                blReqDisp = False
                strWork = strDispString

                ' Whole lines are cut from the front, so the newest lines stay within the
                ' character limit.
                Do While Len(strWork) > nudDispNum.Value
                    iSeartPos = iSearch(strWork, vbLf)
                    strWork = strRight(strWork, Len(strWork) - iSeartPos)
                    strDispString = strWork
                Loop

            End SyncLock
            If cbDispEnable.Checked Then

                txtLog.Text = strWork

            End If
        End If
    End Sub

    Private Sub btnRenewal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenewal.Click
        txtLog.Text = strDispString
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        SyncLock Me
            strDispString = Nothing
        End SyncLock
        txtLog.Text = Nothing
    End Sub

    Private Sub FormHIDDebugLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
    End Sub
End Class
