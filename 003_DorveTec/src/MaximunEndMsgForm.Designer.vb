<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaximunEndMsgForm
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
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lbltitle = New System.Windows.Forms.Label()
        Me.lblSubMessage = New System.Windows.Forms.Label()
        Me.PicImg = New System.Windows.Forms.PictureBox()
        CType(Me.PicImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("メイリオ", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMessage.Location = New System.Drawing.Point(5, 80)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(1221, 81)
        Me.lblMessage.TabIndex = 5
        Me.lblMessage.Text = "Data transfer is completed. Disconnect the cable."
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'lbltitle
        '
        Me.lbltitle.Font = New System.Drawing.Font("メイリオ", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbltitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbltitle.Location = New System.Drawing.Point(5, 10)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(824, 81)
        Me.lbltitle.TabIndex = 6
        Me.lbltitle.Text = "Data transfer is completed."
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubMessage
        '
        Me.lblSubMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSubMessage.Font = New System.Drawing.Font("メイリオ", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSubMessage.ForeColor = System.Drawing.Color.Red
        Me.lblSubMessage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSubMessage.Location = New System.Drawing.Point(5, 690)
        Me.lblSubMessage.Name = "lblSubMessage"
        Me.lblSubMessage.Size = New System.Drawing.Size(1221, 52)
        Me.lblSubMessage.TabIndex = 34
        Me.lblSubMessage.Text = "Transferring data. Please wait…"
        Me.lblSubMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PicImg
        '
        Me.PicImg.Location = New System.Drawing.Point(184, 192)
        Me.PicImg.Name = "PicImg"
        Me.PicImg.Size = New System.Drawing.Size(926, 473)
        Me.PicImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicImg.TabIndex = 7
        Me.PicImg.TabStop = False
        '
        'MaximunEndMsgForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1264, 762)
        Me.Controls.Add(Me.lblSubMessage)
        Me.Controls.Add(Me.PicImg)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lbltitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MaximunEndMsgForm"
        Me.Text = "MaximumEndMsgForm"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PicImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents PicImg As System.Windows.Forms.PictureBox
    Friend WithEvents lblSubMessage As System.Windows.Forms.Label
End Class
