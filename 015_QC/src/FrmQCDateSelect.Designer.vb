<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQCDateSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQCDateSelect))
        Me.LblSerialNo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DtpStrDate = New System.Windows.Forms.DateTimePicker()
        Me.DtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.lblBtnCancel = New System.Windows.Forms.Label()
        Me.lblBtnOk = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblSerialNo
        '
        Me.LblSerialNo.AutoSize = True
        Me.LblSerialNo.Location = New System.Drawing.Point(22, 24)
        Me.LblSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSerialNo.Name = "LblSerialNo"
        Me.LblSerialNo.Size = New System.Drawing.Size(85, 23)
        Me.LblSerialNo.TabIndex = 20
        Me.LblSerialNo.Text = "Start date"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 68)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 23)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "End date"
        '
        'DtpStrDate
        '
        Me.DtpStrDate.CustomFormat = "yyyy/MM/dd"
        Me.DtpStrDate.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DtpStrDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpStrDate.Location = New System.Drawing.Point(116, 15)
        Me.DtpStrDate.Name = "DtpStrDate"
        Me.DtpStrDate.Size = New System.Drawing.Size(175, 36)
        Me.DtpStrDate.TabIndex = 1
        '
        'DtpEndDate
        '
        Me.DtpEndDate.CustomFormat = "yyyy/MM/dd"
        Me.DtpEndDate.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpEndDate.Location = New System.Drawing.Point(116, 60)
        Me.DtpEndDate.Name = "DtpEndDate"
        Me.DtpEndDate.Size = New System.Drawing.Size(175, 36)
        Me.DtpEndDate.TabIndex = 2
        '
        'lblBtnCancel
        '
        Me.lblBtnCancel.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnCancel.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.lblBtnCancel.Image = My.Resources.Resources.btnNormal
        Me.lblBtnCancel.Location = New System.Drawing.Point(324, 47)
        Me.lblBtnCancel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBtnCancel.Name = "lblBtnCancel"
        Me.lblBtnCancel.Size = New System.Drawing.Size(134, 63)
        Me.lblBtnCancel.TabIndex = 108
        Me.lblBtnCancel.Text = "Cancel"
        Me.lblBtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnOk
        '
        Me.lblBtnOk.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnOk.Image = My.Resources.Resources.btnNormal
        Me.lblBtnOk.Location = New System.Drawing.Point(329, 13)
        Me.lblBtnOk.Name = "lblBtnOk"
        Me.lblBtnOk.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnOk.TabIndex = 109
        Me.lblBtnOk.Text = "OK"
        Me.lblBtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmQCDateSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 23.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(477, 116)
        Me.Controls.Add(Me.lblBtnOk)
        Me.Controls.Add(Me.lblBtnCancel)
        Me.Controls.Add(Me.DtpEndDate)
        Me.Controls.Add(Me.DtpStrDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LblSerialNo)
        Me.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQCDateSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Display period"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblSerialNo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DtpStrDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents DtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblBtnCancel As System.Windows.Forms.Label
    Friend WithEvents lblBtnOk As System.Windows.Forms.Label
End Class
