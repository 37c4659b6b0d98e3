<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaximumMsgForm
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
        Me.components = New System.ComponentModel.Container()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.PnlProgress = New System.Windows.Forms.Panel()
        Me.PnlProgressChild = New System.Windows.Forms.Panel()
        Me.lblSubMessage = New System.Windows.Forms.Label()
        Me.pnlValue = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblProgressPercent = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAllcount = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.PnlProgress.SuspendLayout()
        Me.pnlValue.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("メイリオ", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(5, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(684, 81)
        Me.lblTitle.TabIndex = 32
        Me.lblTitle.Text = "Transfer in process"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("メイリオ", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMessage.Location = New System.Drawing.Point(5, 81)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(1221, 81)
        Me.lblMessage.TabIndex = 31
        Me.lblMessage.Text = "Transfer in process.  Please wait…"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlProgress
        '
        Me.PnlProgress.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PnlProgress.Controls.Add(Me.PnlProgressChild)
        Me.PnlProgress.Location = New System.Drawing.Point(35, 482)
        Me.PnlProgress.Name = "PnlProgress"
        Me.PnlProgress.Size = New System.Drawing.Size(1200, 50)
        Me.PnlProgress.TabIndex = 28
        '
        'PnlProgressChild
        '
        Me.PnlProgressChild.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlProgressChild.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.PnlProgressChild.Location = New System.Drawing.Point(0, 0)
        Me.PnlProgressChild.Name = "PnlProgressChild"
        Me.PnlProgressChild.Size = New System.Drawing.Size(1123, 50)
        Me.PnlProgressChild.TabIndex = 28
        '
        'lblSubMessage
        '
        Me.lblSubMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSubMessage.Font = New System.Drawing.Font("メイリオ", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSubMessage.ForeColor = System.Drawing.Color.Red
        Me.lblSubMessage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSubMessage.Location = New System.Drawing.Point(9, 672)
        Me.lblSubMessage.Name = "lblSubMessage"
        Me.lblSubMessage.Size = New System.Drawing.Size(1221, 81)
        Me.lblSubMessage.TabIndex = 33
        Me.lblSubMessage.Text = "Transfer in process.  Please wait…"
        Me.lblSubMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlValue
        '
        Me.pnlValue.Controls.Add(Me.Label5)
        Me.pnlValue.Controls.Add(Me.Label4)
        Me.pnlValue.Controls.Add(Me.lblProgressPercent)
        Me.pnlValue.Controls.Add(Me.Label1)
        Me.pnlValue.Controls.Add(Me.lblAllcount)
        Me.pnlValue.Controls.Add(Me.Label2)
        Me.pnlValue.Controls.Add(Me.lblCount)
        Me.pnlValue.Location = New System.Drawing.Point(427, 538)
        Me.pnlValue.Name = "pnlValue"
        Me.pnlValue.Size = New System.Drawing.Size(459, 56)
        Me.pnlValue.TabIndex = 34
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(356, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 41)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "%"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(405, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 41)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = ")"
        '
        'lblProgressPercent
        '
        Me.lblProgressPercent.AutoSize = True
        Me.lblProgressPercent.BackColor = System.Drawing.Color.Transparent
        Me.lblProgressPercent.Font = New System.Drawing.Font("メイリオ", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblProgressPercent.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProgressPercent.Location = New System.Drawing.Point(284, 15)
        Me.lblProgressPercent.Margin = New System.Windows.Forms.Padding(0)
        Me.lblProgressPercent.Name = "lblProgressPercent"
        Me.lblProgressPercent.Size = New System.Drawing.Size(72, 41)
        Me.lblProgressPercent.TabIndex = 35
        Me.lblProgressPercent.Text = "100"
        Me.lblProgressPercent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(253, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 41)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "("
        '
        'lblAllcount
        '
        Me.lblAllcount.AutoSize = True
        Me.lblAllcount.Font = New System.Drawing.Font("メイリオ", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblAllcount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAllcount.Location = New System.Drawing.Point(144, 15)
        Me.lblAllcount.Name = "lblAllcount"
        Me.lblAllcount.Size = New System.Drawing.Size(72, 41)
        Me.lblAllcount.TabIndex = 33
        Me.lblAllcount.Text = "999"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(113, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 35)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "/"
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCount.Font = New System.Drawing.Font("メイリオ", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCount.Location = New System.Drawing.Point(41, 15)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(72, 41)
        Me.lblCount.TabIndex = 31
        Me.lblCount.Text = "999"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MaximumMsgForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1264, 762)
        Me.Controls.Add(Me.pnlValue)
        Me.Controls.Add(Me.lblSubMessage)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.PnlProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MaximumMsgForm"
        Me.Text = "MaximumMsgForm"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PnlProgress.ResumeLayout(False)
        Me.pnlValue.ResumeLayout(False)
        Me.pnlValue.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents PnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lblSubMessage As System.Windows.Forms.Label
    Friend WithEvents pnlValue As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblProgressPercent As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblAllcount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents PnlProgressChild As System.Windows.Forms.Panel
End Class
