''' <summary>
''' 印刷の並び順選択画面
''' </summary>
''' <remarks>
''' OK sets My.Settings.QC_PRINT_SORT_DIV (QCCommon.QCPrintSortDiv) and returns DialogResult.Yes;
''' Cancel and Esc return DialogResult.No.
''' </remarks>
Public Class FrmSubQCPrintSort

    ''' <summary>
    ''' FormLoadイベント(前回の並び順を選択)
    ''' </summary>
    Private Sub FrmSubQCPrintSort_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any stored value other than the two named orders, including one never saved, falls to
        ' Case Else, so the dialog opens with exactly one of the three buttons checked and
        ' RdoDayTime is the default.
        Select Case My.Settings.QC_PRINT_SORT_DIV
            Case QCCommon.QCPrintSortDiv.DayTime_Value
                RdoDayTimeValue.Checked = True
            Case QCCommon.QCPrintSortDiv.Value_DayTime
                RdoValueDayTime.Checked = True
            Case Else
                RdoDayTime.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' 選択した並び順を保存して閉じる
    ''' </summary>
    Private Sub SetPrintSort()
        ' The buttons are tested in this order, and anything else falls to DayTime, the same
        ' fallback Load uses, so a value saved here always reads back as the button that was
        ' checked.
        If RdoDayTimeValue.Checked Then
            My.Settings.QC_PRINT_SORT_DIV = QCCommon.QCPrintSortDiv.DayTime_Value
        ElseIf RdoValueDayTime.Checked Then
            My.Settings.QC_PRINT_SORT_DIV = QCCommon.QCPrintSortDiv.Value_DayTime
        Else
            My.Settings.QC_PRINT_SORT_DIV = QCCommon.QCPrintSortDiv.DayTime
        End If
        ' Setting DialogResult on a modally shown form closes it, so this line is what ends the
        ' dialog after OK.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    ''' <summary>
    ''' Escape leaves QC_PRINT_SORT_DIV untouched, so the previously saved order stays in effect.
    ''' </summary>
    Private Sub FrmSubQCPrintSort_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.DialogResult = Windows.Forms.DialogResult.No
        End Select
    End Sub

    ''' <summary>
    ''' The three label buttons swap between the pressed, hover and normal images to look like push
    ''' buttons.
    ''' </summary>
    Private Sub lblBtnOk_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnOk.MouseDown
        lblBtnOk.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnOk_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnOk.MouseEnter
        lblBtnOk.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnOk_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnOk.MouseLeave
        lblBtnOk.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' The action runs only if the cursor is still inside the label on release, so dragging off
    ''' before letting go cancels the click.
    ''' </summary>
    Private Sub lblBtnOk_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnOk.MouseUp
        lblBtnOk.Image = My.Resources.btnNormal
        If lblBtnOk.ClientRectangle.Contains(lblBtnOk.PointToClient(Cursor.Position)) Then
            SetPrintSort()
        End If
    End Sub

    Private Sub lblBtnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnCancel.MouseDown
        lblBtnCancel.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnCancel.MouseEnter
        lblBtnCancel.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnCancel.MouseLeave
        lblBtnCancel.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Cancel uses the same release-inside test and, like Escape, changes no setting.
    ''' </summary>
    Private Sub lblBtnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnCancel.MouseUp
        lblBtnCancel.Image = My.Resources.btnNormal
        If lblBtnCancel.ClientRectangle.Contains(lblBtnCancel.PointToClient(Cursor.Position)) Then
            Me.DialogResult = Windows.Forms.DialogResult.No
        End If
    End Sub

End Class
