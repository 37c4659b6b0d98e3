''' <summary>
''' Fills its labels from LockMessage's second message set when built, then on load places the
''' panels and keeps the form topmost.
''' </summary>
Public Class MaximumMsgForm
    Dim LockMessager As New LockMessage

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        lblTitle.Text = LockMessager.GetTitle2
        lblMessage.Text = LockMessager.GetMessage2
        lblSubMessage.Text = LockMessager.GetSubMessage2

    End Sub

    Private Sub MaximumMsgForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iMsg_y_Pos As Double
        ' For a 400-pixel-high form the progress panel starts at 260, and the value panel sits 10
        ' pixels below it.
        iMsg_y_Pos = Me.Height * 0.65

        PnlProgress.Width = Me.Width - 70
        PnlProgress.Left = 35
        PnlProgress.Top = iMsg_y_Pos

        Dim val_y_post As Double
        val_y_post = iMsg_y_Pos + PnlProgress.Height + 10

        pnlValue.Top = val_y_post
        pnlValue.Left = (Me.Width - pnlValue.Width) / 2

        Me.TopMost = True


    End Sub


End Class
