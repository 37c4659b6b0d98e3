''' <summary>
''' Lets the user switch a meter's barcode reader on or off and pull its read result, one command at
''' a time. Each button asks for confirmation, checks the meter with blCheckMeter, disables the form
''' and passes a command string plus a reply handler to SendHID. The matching Recv handler clears
''' the shared ReceiveProc, judges the reply by its byte at index 1, reports with a message box and
''' re-enables the form. Because the form stays disabled until that handler runs, a second command
''' cannot be started while one is waiting.
''' </summary>
Public Class MSSubControlBarCode

    '-------------------------------------------------------------------------------
    '　処理説明　：コンストラクタ
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Friend Sub New()

        ' この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：ロード処理
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub MSSubFormTimeSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window title carries the meter number from intHIDNo, formatted as a plain integer.
        Me.Text = "Barcode control No meter." & Format(intHIDNo, "0")

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：Lightsをクリック
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLightOn.Click

        If MsgBox("Turn on barcode.", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        ' The form stays disabled until RecvLightOn runs, so if no reply arrives it is never
        ' re-enabled here.
        Me.Enabled = False
        SendHID("W4031|", AddressOf RecvLightOn)

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：バーコードリーダーON応答
    '　引数　　　：バイトデータ
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub RecvLightOn(ByVal bRData() As Byte)

        ' ReceiveProc is cleared before the reply is read, so the handler is detached even when
        ' the reply reports failure.
        ReceiveProc = Nothing
        ' Byte 6 (ASCII ACK) at index 1 means success; any other value is treated as failure. The
        ' reply must hold at least two bytes.
        If bRData(1) = 6 Then
            MsgBox("Turn on barcode.", MsgBoxStyle.SystemModal)
        Else
            MsgBox("Unable to turn barcode on.", MsgBoxStyle.SystemModal)
        End If

        Me.Enabled = True

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：Lights Outをクリック
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub btnLightOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLightOff.Click

        If MsgBox("Turn off barcode.", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        ' Same pattern as the light-on button, sending the off command instead.
        Me.Enabled = False
        SendHID("W4030|", AddressOf RecvLightOff)

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：バーコードリーダーOFF応答
    '　引数　　　：バイトデータ
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub RecvLightOff(ByVal bRData() As Byte)

        ReceiveProc = Nothing

        ' Only ACK (6) counts as success here.
        If bRData(1) = 6 Then
            MsgBox("Turn off barcode.", MsgBoxStyle.SystemModal)
        Else
            MsgBox("Unable to turn barcode off.", MsgBoxStyle.SystemModal)
        End If

        Me.Enabled = True

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：Readをクリック
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click

        If MsgBox("Import barcode result.", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        Me.Enabled = False
        ' Sends the read command, and RecvRead fills the result box from the reply.
        SendHID("R403|", AddressOf RecvRead)

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：バーコード読込応答
    '　引数　　　：バイトデータ
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub RecvRead(ByVal bRData() As Byte)

        ReceiveProc = Nothing
        ' This check is the reverse of the light handlers: only NAK (&H15) counts as failure, so
        ' any other value at index 1 is taken as a result.
        If bRData(1) <> &H15 Then
            ' The result text is built from the reply bytes starting at index 1, with 55 passed as
            ' the length argument.
            txtResult.Text = strByte2String(bRData, 1, 55)
            MsgBox("Barcode result is imported.", MsgBoxStyle.SystemModal)
        Else
            ' On failure the previous result is cleared, so stale text is not shown as the current
            ' read.
            txtResult.Text = Nothing
            MsgBox("Unable to import barcode result.", MsgBoxStyle.SystemModal)
        End If

        Me.Enabled = True

    End Sub

End Class
