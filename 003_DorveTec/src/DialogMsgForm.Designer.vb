<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogMsgForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.PnlProgress = New System.Windows.Forms.Panel()
        Me.PnlProgressChild = New System.Windows.Forms.Panel()
        Me.lblSubMessage = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAllcount = New System.Windows.Forms.Label()
        Me.PnlProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(400, 30)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Transferring data. Please wait…"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlProgress
        '
        Me.PnlProgress.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PnlProgress.Controls.Add(Me.PnlProgressChild)
        Me.PnlProgress.Location = New System.Drawing.Point(12, 45)
        Me.PnlProgress.Name = "PnlProgress"
        Me.PnlProgress.Size = New System.Drawing.Size(400, 20)
        Me.PnlProgress.TabIndex = 1
        '
        'PnlProgressChild
        '
        Me.PnlProgressChild.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.PnlProgressChild.Location = New System.Drawing.Point(0, 0)
        Me.PnlProgressChild.Name = "PnlProgressChild"
        Me.PnlProgressChild.Size = New System.Drawing.Size(0, 20)
        Me.PnlProgressChild.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(250, 70)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(70, 20)
        Me.lblCount.TabIndex = 2
        Me.lblCount.Text = "0"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(320, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "/"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAllcount
        '
        Me.lblAllcount.Location = New System.Drawing.Point(340, 70)
        Me.lblAllcount.Name = "lblAllcount"
        Me.lblAllcount.Size = New System.Drawing.Size(70, 20)
        Me.lblAllcount.TabIndex = 4
        Me.lblAllcount.Text = "0"
        Me.lblAllcount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubMessage
        '
        Me.lblSubMessage.ForeColor = System.Drawing.Color.Red
        Me.lblSubMessage.Location = New System.Drawing.Point(12, 95)
        Me.lblSubMessage.Name = "lblSubMessage"
        Me.lblSubMessage.Size = New System.Drawing.Size(400, 20)
        Me.lblSubMessage.TabIndex = 5
        Me.lblSubMessage.Text = "*Do not disconnect the cable halfway through."
        '
        'DialogMsgForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(424, 124)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblSubMessage)
        Me.Controls.Add(Me.lblAllcount)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.PnlProgress)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "DialogMsgForm"
        Me.ShowInTaskbar = False
        Me.Text = "DorveTec"
        Me.TopMost = True
        Me.PnlProgress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents PnlProgress As System.Windows.Forms.Panel
    Friend WithEvents PnlProgressChild As System.Windows.Forms.Panel
    Friend WithEvents lblSubMessage As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAllcount As System.Windows.Forms.Label
End Class
