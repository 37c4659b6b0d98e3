<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSubQCPrintSort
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSubQCPrintSort))
        Me.LblSort = New System.Windows.Forms.Label()
        Me.RdoDayTime = New System.Windows.Forms.RadioButton()
        Me.RdoDayTimeValue = New System.Windows.Forms.RadioButton()
        Me.RdoValueDayTime = New System.Windows.Forms.RadioButton()
        Me.lblBtnOk = New System.Windows.Forms.Label()
        Me.lblBtnCancel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblSort
        '
        Me.LblSort.AutoSize = True
        Me.LblSort.Location = New System.Drawing.Point(22, 15)
        Me.LblSort.Name = "LblSort"
        Me.LblSort.Size = New System.Drawing.Size(90, 23)
        Me.LblSort.TabIndex = 0
        Me.LblSort.Text = "Print order"
        '
        'RdoDayTime
        '
        Me.RdoDayTime.AutoSize = True
        Me.RdoDayTime.Location = New System.Drawing.Point(36, 48)
        Me.RdoDayTime.Name = "RdoDayTime"
        Me.RdoDayTime.Size = New System.Drawing.Size(200, 27)
        Me.RdoDayTime.TabIndex = 1
        Me.RdoDayTime.Text = "Date and time"
        '
        'RdoDayTimeValue
        '
        Me.RdoDayTimeValue.AutoSize = True
        Me.RdoDayTimeValue.Location = New System.Drawing.Point(36, 82)
        Me.RdoDayTimeValue.Name = "RdoDayTimeValue"
        Me.RdoDayTimeValue.Size = New System.Drawing.Size(200, 27)
        Me.RdoDayTimeValue.TabIndex = 2
        Me.RdoDayTimeValue.Text = "Date, then conc."
        '
        'RdoValueDayTime
        '
        Me.RdoValueDayTime.AutoSize = True
        Me.RdoValueDayTime.Location = New System.Drawing.Point(36, 116)
        Me.RdoValueDayTime.Name = "RdoValueDayTime"
        Me.RdoValueDayTime.Size = New System.Drawing.Size(200, 27)
        Me.RdoValueDayTime.TabIndex = 3
        Me.RdoValueDayTime.Text = "Conc., then date and time"
        '
        'lblBtnOk
        '
        Me.lblBtnOk.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnOk.Image = My.Resources.Resources.btnNormal
        Me.lblBtnOk.Location = New System.Drawing.Point(329, 13)
        Me.lblBtnOk.Name = "lblBtnOk"
        Me.lblBtnOk.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnOk.TabIndex = 4
        Me.lblBtnOk.Text = "OK"
        Me.lblBtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnCancel
        '
        Me.lblBtnCancel.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnCancel.Image = My.Resources.Resources.btnNormal
        Me.lblBtnCancel.Location = New System.Drawing.Point(329, 59)
        Me.lblBtnCancel.Name = "lblBtnCancel"
        Me.lblBtnCancel.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnCancel.TabIndex = 5
        Me.lblBtnCancel.Text = "Cancel"
        Me.lblBtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmSubQCPrintSort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 23.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(477, 160)
        Me.Controls.Add(Me.lblBtnCancel)
        Me.Controls.Add(Me.lblBtnOk)
        Me.Controls.Add(Me.RdoValueDayTime)
        Me.Controls.Add(Me.RdoDayTimeValue)
        Me.Controls.Add(Me.RdoDayTime)
        Me.Controls.Add(Me.LblSort)
        Me.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSubQCPrintSort"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblSort As System.Windows.Forms.Label
    Friend WithEvents RdoDayTime As System.Windows.Forms.RadioButton
    Friend WithEvents RdoDayTimeValue As System.Windows.Forms.RadioButton
    Friend WithEvents RdoValueDayTime As System.Windows.Forms.RadioButton
    Friend WithEvents lblBtnOk As System.Windows.Forms.Label
    Friend WithEvents lblBtnCancel As System.Windows.Forms.Label
End Class
