''' <summary>
''' 画像ボタン（メイン画面のラベルボタンと同じ画像・動作のユーザーコントロール）
''' </summary>
''' <remarks>ButtonName が表示文字、クリックで ButtonClick を通知する。</remarks>
Public Class MyButton
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The label fills the whole control, so mouse input goes to it rather than to the UserControl;
    ''' WithEvents lets the Handles clauses below attach to it.
    ''' </summary>
    Private WithEvents lblButton As System.Windows.Forms.Label

    ''' <summary>
    ''' ボタンクリック通知
    ''' </summary>
    Public Event ButtonClick()

    ''' <summary>
    ''' Text and image are both centred on a transparent label, so the white caption is drawn over
    ''' the button image, which starts as the normal one.
    ''' </summary>
    Public Sub New()
        lblButton = New System.Windows.Forms.Label
        lblButton.Dock = DockStyle.Fill
        lblButton.Image = My.Resources.btnNormal
        lblButton.ImageAlign = ContentAlignment.MiddleCenter
        lblButton.TextAlign = ContentAlignment.MiddleCenter
        lblButton.BackColor = Color.Transparent
        lblButton.ForeColor = Color.White
        Me.Controls.Add(lblButton)
    End Sub

    ''' <summary>
    ''' ボタン表示文字
    ''' </summary>
    Public Property ButtonName() As String
        Get
            Return lblButton.Text
        End Get
        Set(ByVal value As String)
            lblButton.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards the label's click as the parameterless ButtonClick event, so a handler cannot tell
    ''' which MyButton fired from the event alone.
    ''' </summary>
    Private Sub lblButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblButton.Click
        RaiseEvent ButtonClick()
    End Sub

    ''' <summary>
    ''' Image states: btnPress on MouseDown, btnOn on every MouseMove, btnNormal on MouseUp and
    ''' MouseLeave.
    ''' </summary>
    Private Sub lblButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblButton.MouseDown
        lblButton.Image = My.Resources.btnPress
    End Sub

    Private Sub lblButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblButton.MouseLeave
        lblButton.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblButton.MouseMove
        lblButton.Image = My.Resources.btnOn
    End Sub

    ''' <summary>
    ''' After release the image goes back to normal even while the pointer is still over the button;
    ''' the next MouseMove sets btnOn again.
    ''' </summary>
    Private Sub lblButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblButton.MouseUp
        lblButton.Image = My.Resources.btnNormal
    End Sub

End Class
