''' <summary>
''' Edits the HCP ID and name held in a connected meter, addressed by the number in nudNumber. Read
''' sends one "R122A" command and RecvNurseInfo fills the two text boxes from the reply. Write is a
''' two-step exchange: "W125A" is sent first, and only if its reply is accepted does
''' RecvWriteNurseInfoA send "W125B" with the padded fields, ending in RecvWriteNurseInfoB. The form
''' stays disabled from each send until the final callback of that exchange re-enables it.
''' </summary>
Public Class MSSubFormEditNurseInfo

    '-----------------------------------------------------------------------------
    'フォームロードイベント
    '-----------------------------------------------------------------------------
    Private Sub MSSubFormEditNurseInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title carries intHIDNo so the user can see which meter the form is bound to.
        Me.Text = "HCP information editing No meter. = " & intHIDNo.ToString
    End Sub

    '-----------------------------------------------------------------------------
    'Readボタンクリックイベント
    '-----------------------------------------------------------------------------
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim bData(64) As Byte                   'メータ読込み配列
        Dim strCommand As String                '読込み時送信文字列

        If (MsgBox("Import HCP ID.", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, MsgBoxStyle)) = MsgBoxResult.Cancel) Then Exit Sub
        If (blCheckMeter() = False) Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        ' Disabled here and re-enabled only inside the reply handlers, so a second command cannot
        ' be started while one is pending.
        Me.Enabled = False

        '送信文字列取得
        strCommand = ""
        ' For example, number 7 gives "R122A0007|".
        strCommand = "R122A" & Format(nudNumber.Value, "0000") & "|"

        Call SendHID(strCommand, AddressOf RecvNurseInfo)   'メータ送信処理
    End Sub

    '-----------------------------------------------------------------------------
    'HCP情報読込み処理 
    '-----------------------------------------------------------------------------
    Private Sub RecvNurseInfo(ByVal bRData() As Byte)
        ' ReceiveProc is cleared before the reply is acted on.
        ReceiveProc = Nothing

        ' A reply byte of &H15 (ASCII NAK) means no record exists, so the text boxes are left
        ' unchanged.
        If (bRData(1) = &H15) Then
            MsgBox("HCP information does not exist.", MsgBoxStyle.SystemModal)

            Me.Enabled = True
            Exit Sub
        End If
        ' The ID is cut to the length given by the numeric text at bRData 1–2. For example, "08"
        ' keeps the first 8 characters of the 15-character field.
        txtNurseID.Text = _
            strLeft(strByte2String(bRData, 3, 15), CInt(Val(strByte2String(bRData, 1, 2))))
        txtNurseName.Text = _
            strByte2String(bRData, 18, 15)
        MsgBox("HCP information is imported.", MsgBoxStyle.SystemModal)

        Me.Enabled = True
    End Sub

    '-----------------------------------------------------------------------------
    'Writeボタンクリックイベント 
    '-----------------------------------------------------------------------------
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim bData(64) As Byte                   'メータ読込み配列
        Dim strVer As String = ""

        '項目チェック
        txtNurseID.Text = Trim(txtNurseID.Text)
        txtNurseName.Text = Trim(txtNurseName.Text)
        ' These checks keep the ID between 1 and 15 characters and the name to at most 15. This
        ' lets the fixed 15-character fields built for "W125B" hold them without loss.
        If (Len(txtNurseID.Text) = 0) Then
            MsgBox("Specify HCP ID.", MsgBoxStyle.SystemModal)
            Exit Sub
        ElseIf (Len(txtNurseID.Text) > 15) Then
            MsgBox("HCP ID exceeds 15 digits.", MsgBoxStyle.SystemModal)
            Exit Sub
        ElseIf (Len(txtNurseName.Text) > 15) Then
            MsgBox("HCP name exceeds 15 digits.  ", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        If (MsgBox("Export patient information.", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, MsgBoxStyle)) = MsgBoxResult.Cancel) Then Exit Sub
        If (blCheckMeter() = False) Then
            MsgBox("Meter is not connected.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Me.Enabled = False

        '送信文字列取得
        Dim strCommand As String
        strCommand = ""
        strCommand = "W125A" & Format(nudNumber.Value, "0000") & "|"

        ' Only the header command is sent here. The data follows from RecvWriteNurseInfoA.
        Call SendHID(strCommand, AddressOf RecvWriteNurseInfoA)   'メータ送信処理
    End Sub

    '-----------------------------------------------------------------------------
    'HCP情報書込み処理   
    '-----------------------------------------------------------------------------
    Private Sub RecvWriteNurseInfoA(ByVal bRData() As Byte)
        Dim bData(64) As Byte                   'メータ読込み配列

        ReceiveProc = Nothing
        ' A NAK reply to "W125A" stops the write before any data is sent.
        If (bRData(1) = &H15) Then
            MsgBox("HCP information does not exist.", MsgBoxStyle.SystemModal)
            Me.Enabled = True
            Exit Sub
        End If

        '送信文字列取得
        Dim strCommand As String
        strCommand = ""
        strCommand = "W125B"
        ' Here the number is formatted with two digits, while the "W125A" step used four. For
        ' example, 7 becomes "07".
        strCommand &= Format(nudNumber.Value, "00")
        ' Padding with 15 spaces, then taking 15 characters, gives a fixed width. For example,
        ' "AB12" becomes "AB12" followed by 11 spaces.
        strCommand &= strLeft(txtNurseID.Text & strRepeat(" ", 15), 15)
        strCommand &= strLeft(txtNurseName.Text & strRepeat(" ", 15), 15)
        strCommand &= "|"

        Call SendHID(strCommand, AddressOf RecvWriteNurseInfoB)   'メータ送信処理
    End Sub

    '-----------------------------------------------------------------------------
    'HCP情報書込み処理   
    '-----------------------------------------------------------------------------
    Private Sub RecvWriteNurseInfoB(ByVal bRData() As Byte)
        ReceiveProc = Nothing
        ' Only &H6 (ASCII ACK) counts as success. Any other byte is reported as a communication
        ' error.
        If (bRData(1) = &H6) Then
            MsgBox("HCP information is exported.", MsgBoxStyle.SystemModal)
        Else
            MsgBox("Communication is abnormal.", MsgBoxStyle.SystemModal)
        End If

        Me.Enabled = True
    End Sub

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

End Class
