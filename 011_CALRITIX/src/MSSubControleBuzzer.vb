''' <summary>
''' Sounds a meter's buzzer at a chosen volume and pattern. Clicking the button checks the meter
''' connection, disables the form and sends one command through SendHID. RecvGoBuzzer then clears
''' ReceiveProc, checks for ACK and re-enables the form.
''' </summary>
Public Class MSSubControleBuzzer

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
        Me.Text = "Buzzer sound  No meter." & Format(intHIDNo, "0")
        ' Preselecting the first pattern keeps SelectedIndex from being -1 when the command is
        ' built.
        cmbbPatern.SelectedIndex = 0

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：Rumblingクリック
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub btnGoBuzzer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGoBuzzer.Click

        If blCheckMeter() = False Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

        Me.Enabled = False
        ' The command is "W402", then the volume as an integer, then the pattern index, then "|".
        ' With volume 3 the string begins "W4023".
        Dim strSendData As String = "W402" & Format(nudVolume.Value, "0") & Format(cmbbPatern.SelectedIndex, "") & "|"
        SendHID(strSendData, AddressOf RecvGoBuzzer)

    End Sub

    '-------------------------------------------------------------------------------
    '　処理説明　：ブザー応答
    '　引数　　　：バイトデータ
    '　備考　　　：
    '-------------------------------------------------------------------------------
    Private Sub RecvGoBuzzer(ByVal bRData() As Byte)

        ReceiveProc = Nothing
        ' Only ACK (6) at index 1 counts as success; any other reply is reported as a
        ' communication error.
        If bRData(1) = 6 Then
            MsgBox("Buzzer sounded.", MsgBoxStyle.SystemModal)
        Else
            MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
        End If

        Me.Enabled = True

    End Sub

End Class
