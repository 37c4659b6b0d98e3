''' <summary>
''' Shows a popup where the user picks one of ten meters, and hands the choice back by writing into
''' an integer array supplied by the caller. The constructor fills three control arrays from three
''' parallel input arrays, so that meter number i lines up with radio button i and its two labels;
''' rows whose enable flag is False are disabled and left blank. OK writes the number of the first
''' checked meter, 1 to 10, into element 0 of the shared array and closes the form, and Cancel
''' writes 0 there. The other handlers only swap the button images for the pressed, hover and normal
''' states.
''' </summary>
Public Class FormSetParamSelHID1

    ' ========================================
    '  定数
    ' ========================================


    ' ========================================
    '  変数
    ' ========================================
    ' 選択されたNo
    Private intSelNo As Integer() ' 0=Cancel, 1-10

    ' ラジオボタン用の配列
    Private objRbtnMeter As RadioButton()
    ''' <summary>
    ''' Like objRbtnMeter, element i holds the label for meter i and element 0 is Nothing, so the
    ''' same index serves all three arrays.
    ''' </summary>
    Private objLblSerial As Label()
    Private objLblMachineName As Label()
    ' ========================================
    '  Form関連関数
    ' ========================================
    '---------------------------------------------------------------------------
    '   機能  : コンストラクタ
    '   入力  : bool[] blMeterEnable : 機差計の設定
    '         : string[] strSerialNo  : シリアルNo
    '         : string[] strMachineName : マシンナンバー
    '         : int[] intSelNo : 選択されたNo
    '   出力  : 無し
    '   戻り値: 無し
    '---------------------------------------------------------------------------
    Public Sub New(ByVal blMeterEnable() As Boolean, _
                   ByVal strSerialNo() As String, _
                   ByVal strMachineName() As String, _
                   ByVal intSelNo() As Integer)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The caller's array reference is kept rather than copied, so the caller can read element
        ' 0 after the form closes. The array needs at least one element.
        Me.intSelNo = intSelNo

        Dim i As Integer

        ' The leading Nothing makes the index equal the control number, for example index 3 is
        ' rbtnNo03, so the loops can run from 1 to 10.
        Me.objRbtnMeter = New RadioButton() {Nothing, _
                                             rbtnNo01, rbtnNo02, rbtnNo03, rbtnNo04, rbtnNo05, _
                                             rbtnNo06, rbtnNo07, rbtnNo08, rbtnNo09, rbtnNo10}
        Me.objLblSerial = New Label() {Nothing, _
                                       lblSerialNoM01, lblSerialNoM02, lblSerialNoM03, _
                                       lblSerialNoM04, lblSerialNoM05, lblSerialNoM06, _
                                       lblSerialNoM07, lblSerialNoM08, lblSerialNoM09, _
                                       lblSerialNoM10}
        Me.objLblMachineName = New Label() {Nothing, _
                                            lblMachineNameM01, lblMachineNameM02, lblMachineNameM03, _
                                            lblMachineNameM04, lblMachineNameM05, lblMachineNameM06, _
                                            lblMachineNameM07, lblMachineNameM08, lblMachineNameM09, _
                                            lblMachineNameM10}

        ' 各機差に応じたON/OFF
        For i = 1 To 10
            ' Indexes 1 to 10 of all three input arrays are read, so each array needs at least 11
            ' elements. Index 0 is ignored.
            If blMeterEnable(i) Then
                objRbtnMeter(i).Enabled = True
                objLblSerial(i).Text = strSerialNo(i)
                objLblMachineName(i).Text = strMachineName(i)
            Else
                ' A disabled radio button cannot be checked by the user, so the OK scan below
                ' cannot return a meter whose enable flag was False.
                objRbtnMeter(i).Enabled = False
                objLblSerial(i).Text = ""
                objLblMachineName(i).Text = ""
            End If
        Next i
    End Sub

    ' ========================================
    '  イベント関連関数
    ' ========================================
    '---------------------------------------------------------------------------
    '   機能  : OKボタン押下時のイベントハンドラ
    '   入力  : object sender
    '         : EventArgs e
    '   出力  : ステータスラベル
    '   戻り値: 無し
    '---------------------------------------------------------------------------
    Private Sub btnOk_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnOk.Click
        ' テストモードのラジオボタンを見てswitch
        Dim i As Integer
        ' The scan stops at the first checked button. If none is checked, the For loop ends with i
        ' at 11, which the next test detects.
        For i = 1 To 10
            If objRbtnMeter(i).Checked Then Exit For
        Next i

        ' 1つもボードが選択されていなければメッセージを表示し、復帰
        If i > 10 Then
            ' SystemModal keeps the message above other windows. The form stays open so the user
            ' can make a choice.
            MsgBox("Select the meter.", MsgBoxStyle.SystemModal)
            Return
        End If
        ' 1つでもボードが選択されていればNoを記憶してポップアップを閉じる
        Me.intSelNo(0) = i
        ' Element 0 has already been set, for example to 4 when rbtnNo04 is checked, before the
        ' form closes.
        Me.Close()
    End Sub
    '---------------------------------------------------------------------------
    '   機能  : Cancelボタン押下時のイベントハンドラ
    '   入力  : object sender
    '         : EventArgs e
    '   出力  : ステータスラベル
    '   戻り値: 無し
    '---------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Noを記憶してポップアップを閉じ、復帰
        Me.intSelNo(0) = 0
        ' A value of 0 tells the caller that no meter was chosen.
        Me.Close()
    End Sub

    Private Sub btnOk_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOk.MouseDown
        ' Pressing the mouse shows the pressed image. MouseUp and MouseLeave put the normal image
        ' back, and moving over the button shows the hover image.
        btnOk.Image = My.Resources.btnPress
    End Sub

    Private Sub btnOk_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.MouseLeave
        btnOk.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnOk_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOk.MouseMove
        btnOk.Image = My.Resources.btnOn
    End Sub

    Private Sub btnOk_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOk.MouseUp
        btnOk.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' When the button gets keyboard focus it shows the same pressed image as a mouse press, and
    ''' Leave restores the normal image.
    ''' </summary>
    Private Sub btnOk_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Enter
        btnOk.Image = My.Resources.btnPress
    End Sub

    Private Sub btnOk_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Leave
        btnOk.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        btnCancel.Image = My.Resources.btnPress
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        btnCancel.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        btnCancel.Image = My.Resources.btnOn
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        btnCancel.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        btnCancel.Image = My.Resources.btnPress
    End Sub
    ''' <summary>
    ''' Mirrors btnOk_Leave: when focus moves away, the Cancel button goes back to its normal image.
    ''' </summary>
    Private Sub btnCancel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Leave
        btnCancel.Image = My.Resources.btnNormal
    End Sub



End Class
