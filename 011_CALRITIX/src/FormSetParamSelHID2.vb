''' <summary>
''' Shows a dialog where the user picks which of up to ten meters will receive a parameter set. The
''' constructor fills ten slots (checkbox, serial label, name label) from caller arrays indexed 1 to
''' 10. OK packs the checked slot numbers into the caller's intSelNo array from index 1 and writes
''' their count to intMaxNo(0). Cancel writes 0 there. Arrays are reference types, so the caller
''' reads these results from its own arrays after the form closes. The remaining handlers swap the
''' OK and Cancel button images as the mouse and focus move.
''' </summary>
Public Class FormSetParamSelHID2

    '******************************************************************************
    'クラス名      ：FormSetParamSelHID2
    '
    '機能          ：パラメータセットの対象メータ選択画面
    '
    '補足          ：なし
    '
    '変更履歴      ：1.00 2012/12/27
    '
    '******************************************************************************
#Region "局所変数定義"

    '********************************************
    '局所変数定義
    '********************************************
    Private intSelNo() As Integer                       '選択されたシリアルNo
    ''' <summary>
    ''' The three control arrays are indexed by meter number 1 to 10. They are built in the
    ''' constructor with an unused Nothing at index 0.
    ''' </summary>
    Private objCBMeter() As CheckBox                    '選択対象ＣＢ
    Private objLblSerial() As Label                     'シリアルNo
    Private objLblMachineName() As Label                'メータ名
    ''' <summary>
    ''' The caller's array, of which only element 0 is used. It receives the number of selected
    ''' meters on OK, or 0 on Cancel.
    ''' </summary>
    Private intMaxNo() As Integer                       '選択されたメータ数

#End Region

#Region "コンストラクタ"

    '******************************************************************************
    'ファンクション名：Sub New
    '
    '機能               New
    '
    '返り値             なし
    '
    '機能説明           コンストラクタ
    '
    '備考               なし
    '******************************************************************************
    Public Sub New(ByVal blMeterEnable() As Boolean, ByVal blMeterWritable() As Boolean, _
                   ByVal strSerialNo() As String, ByVal strMachineName() As String, ByVal intSelNo() As Integer, ByVal intMaxNo() As Integer)

        ' この呼び出しは、Windows フォーム デザイナで必要です。

        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '********************************************
        '変数初期化
        '********************************************
        Me.intSelNo = intSelNo
        ' Stores references to the caller's arrays rather than copies, so the writes in
        ' btnOk_Click and btnCancel_Click land in the caller's data.
        Me.intMaxNo = intMaxNo
        ' Index 0 is filled with Nothing so that meter n sits at index n. Every loop here runs 1
        ' To 10 and never reads index 0.
        Me.objCBMeter = New CheckBox(10) {Nothing, cbMNo01, cbMNo02, cbMNo03, cbMNo04, cbMNo05, _
                                              cbMNo06, cbMNo07, cbMNo08, cbMNo09, cbMNo10}
        Me.objLblSerial = New Label(10) {Nothing, lblSerialNoM01, lblSerialNoM02, lblSerialNoM03, lblSerialNoM04, lblSerialNoM05, _
                                       lblSerialNoM06, lblSerialNoM07, lblSerialNoM08, lblSerialNoM09, lblSerialNoM10}
        Me.objLblMachineName = New Label(10) {Nothing, lblMachineNameM01, lblMachineNameM02, lblMachineNameM03, lblMachineNameM04, lblMachineNameM05, _
                                           lblMachineNameM06, lblMachineNameM07, lblMachineNameM08, lblMachineNameM09, lblMachineNameM10}
        '********************************************
        'メータ選択設定
        '********************************************
        For intIndex As Integer = 1 To 10

            ' Each slot ends in one of three states. Enabled and writable gives a checkable,
            ' pre-checked box with both labels. Enabled but unwritable gives a disabled, unchecked
            ' box with "(Unwritable)" appended to the name. Not enabled gives a disabled,
            ' unchecked box with blank labels. All four input arrays must reach index 10, or the
            ' loop throws.
            If blMeterEnable(intIndex) = True Then
                If blMeterWritable(intIndex) = True Then
                    ' Writable meters start checked, so pressing OK straight away selects every
                    ' writable meter.
                    objCBMeter(intIndex).Enabled = True
                    objCBMeter(intIndex).Checked = True
                    objLblSerial(intIndex).Text = strSerialNo(intIndex)
                    objLblMachineName(intIndex).Text = strMachineName(intIndex)
                Else
                    ' Disabled and unchecked, so btnOk_Click can never put an unwritable meter
                    ' into intSelNo.
                    objCBMeter(intIndex).Enabled = False
                    objCBMeter(intIndex).Checked = False
                    objLblSerial(intIndex).Text = strSerialNo(intIndex)
                    ' The serial is still shown so the user can see which meter is present but
                    ' cannot receive the parameters.
                    objLblMachineName(intIndex).Text = strMachineName(intIndex) & "(Unwritable)"
                End If
            Else
                objCBMeter(intIndex).Enabled = False
                objCBMeter(intIndex).Checked = False
                ' Blank labels mark an empty slot. Any text left over from the designer is
                ' cleared.
                objLblSerial(intIndex).Text = ""
                objLblMachineName(intIndex).Text = ""
            End If
        Next intIndex
    End Sub

#End Region

#Region "コントロールイベント"

    '******************************************************************************
    'ファンクション名：btnOk_Click
    '
    '機能               Okボタン押下
    '
    '返り値             なし
    '
    '機能説明           Okボタン押下時の処理
    '
    '備考               なし
    '******************************************************************************
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' intMNo counts checked boxes and is also the next write position in intSelNo. For
        ' example, if slots 2, 5 and 9 are checked, intSelNo(1)=2, intSelNo(2)=5, intSelNo(3)=9
        ' and intMaxNo(0)=3. Entries after intMNo keep whatever the caller had there, so the
        ' caller must read only up to intMaxNo(0).
        Dim intMNo As Integer = 0
        For intIndex As Integer = 1 To 10

            '********************************************
            '選択されたシリアルNoを保存
            '********************************************
            If objCBMeter(intIndex).Checked = True Then
                intMNo = intMNo + 1
                ' Writing at index intMNo after incrementing leaves intSelNo(0) untouched.
                ' intSelNo therefore needs up to eleven elements when all ten boxes are checked.
                intSelNo(intMNo) = intIndex
            End If
        Next intIndex
        ' With nothing checked, a system-modal message is shown and the form stays open.
        ' intMaxNo(0) is not changed, though intSelNo has not been written either.
        If intMNo = 0 Then
            MsgBox("Select the meter.", vbSystemModal)
            Exit Sub
        Else
            ' The count is written only once at least one meter is selected, then the dialog
            ' closes.
            intMaxNo(0) = intMNo
            Me.Close()
        End If
    End Sub

    '******************************************************************************
    'ファンクション名：btnCancel_Click
    '
    '機能               キャンセルボタン押下
    '
    '返り値             なし
    '
    '機能説明           キャンセルボタン押下時の処理
    '
    '備考               なし
    '******************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' 0 tells the caller that nothing was selected. It is written before closing so it
        ' overrides any value the caller left in intMaxNo(0).
        intMaxNo(0) = 0
        Me.Close()
    End Sub

    '******************************************************************************
    'ファンクション名：FormSetParamSelHID2_KeyUp
    '
    '機能               キー押下後
    '
    '返り値             なし
    '
    '機能説明           キー押下後の処理
    '
    '備考               なし
    '******************************************************************************
    Private Sub FormSetParamSelHID2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape closes the form without writing intMaxNo(0). Unlike Cancel, the caller then sees
        ' whatever value it stored there before showing the form.
        Select Case e.KeyCode
            Case Keys.Escape        'Escキー押下
                Me.Close()
        End Select
    End Sub
    '**************************************************************************************
    'ファンクション名   ボタン押下時
    '機能               マウスのボタンが押されたときに発生します
    '戻り値             なし
    '機能説明           ボタンが押されたとき(フォーカスにかかわらず)イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnOk_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOk.MouseDown
        ' The OK image follows one pattern: btnPress on mouse down and on gaining focus, btnOn
        ' while the pointer moves over the button, and btnNormal on mouse up, pointer leave and
        ' focus loss.
        btnOk.Image = My.Resources.btnPress
    End Sub
    '**************************************************************************************
    'ファンクション名   マウスレリーブ時
    '機能               マウスポインタがコントロールから離れたときに発生します
    '戻り値             なし
    '機能説明           レリーブ時イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnOk_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.MouseLeave
        ' Restores the plain image when the pointer leaves, even if the button still has keyboard
        ' focus.
        btnOk.Image = My.Resources.btnNormal
    End Sub
    '**************************************************************************************
    'ファンクション名   マウス移動時
    '機能               フォームの上にマウス ポインタが移動したときに発生します
    '戻り値             なし
    '機能説明           移動時イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnOk_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOk.MouseMove
        ' MouseMove fires repeatedly while the pointer is over the button. After a MouseUp resets
        ' the image, the next movement switches it back to btnOn.
        btnOk.Image = My.Resources.btnOn
    End Sub
    '**************************************************************************************
    'ファンクション名   マウスレリーブ時
    '機能               マウスのボタンが押されたあと開放されたときに発生します
    '戻り値             なし
    '機能説明           レリーブ時イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnOk_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOk.MouseUp
        ' Reset after release. If the click closes the form, this image is never seen again.
        btnOk.Image = My.Resources.btnNormal
    End Sub
    '**************************************************************************************
    'ファンクション名   フォーカス取得
    '機能               コントロールがKeyboard Focusを取得したときに発生します
    '戻り値             なし
    '機能説明           フォーカス取得
    '備考               なし
    '**************************************************************************************
    Private Sub btnOk_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Enter
        ' Gaining focus, by tabbing or by a click, shows the pressed image until a mouse event or
        ' loss of focus replaces it.
        btnOk.Image = My.Resources.btnPress
    End Sub
    '**************************************************************************************
    'ファンクション名   フォーカス消失
    '機能               フォーカスを失うときに発生します
    '戻り値             なし
    '機能説明           フォーカス消失
    '備考               なし
    '**************************************************************************************
    Private Sub btnOk_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Leave
        ' Losing focus always returns to the normal image, whatever the mouse last did.
        btnOk.Image = My.Resources.btnNormal
    End Sub
    '**************************************************************************************
    'ファンクション名   ボタン押下時
    '機能               マウスのボタンが押されたときに発生します
    '戻り値             なし
    '機能説明           ボタンが押されたとき(フォーカスにかかわらず)イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnCancel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        ' The Cancel button mirrors the OK button's image handling exactly, using the same three
        ' shared resource images.
        btnCancel.Image = My.Resources.btnPress
    End Sub
    '**************************************************************************************
    'ファンクション名   マウスレリーブ時
    '機能               マウスポインタがコントロールから離れたときに発生します
    '戻り値             なし
    '機能説明           レリーブ時イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnCancel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        ' Pointer leaving Cancel restores the plain image regardless of focus.
        btnCancel.Image = My.Resources.btnNormal
    End Sub
    '**************************************************************************************
    'ファンクション名   マウス移動時
    '機能               フォームの上にマウス ポインタが移動したときに発生します
    '戻り値             なし
    '機能説明           移動時イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnCancel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        ' Hover image, reapplied on every pointer movement over Cancel.
        btnCancel.Image = My.Resources.btnOn
    End Sub
    '**************************************************************************************
    'ファンクション名   マウスレリーブ時
    '機能               マウスのボタンが押されたあと開放されたときに発生します
    '戻り値             なし
    '機能説明           レリーブ時イメージを変えます
    '備考               なし
    '**************************************************************************************
    Private Sub btnCancel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        ' Release restores the normal image until the pointer moves again.
        btnCancel.Image = My.Resources.btnNormal
    End Sub
    '**************************************************************************************
    'ファンクション名   フォーカス取得
    '機能               コントロールがKeyboard Focusを取得したときに発生します
    '戻り値             なし
    '機能説明           フォーカス取得
    '備考               なし
    '**************************************************************************************
    Private Sub btnCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        ' Cancel gaining focus shows the pressed image, the same as OK.
        btnCancel.Image = My.Resources.btnPress
    End Sub
    '**************************************************************************************
    'ファンクション名   フォーカス消失
    '機能               フォーカスを失うときに発生します
    '戻り値             なし
    '機能説明           フォーカス消失
    '備考               なし
    '**************************************************************************************
    Private Sub btnCancel_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Leave
        ' Losing focus returns Cancel to its normal image.
        btnCancel.Image = My.Resources.btnNormal
    End Sub
#End Region

End Class
