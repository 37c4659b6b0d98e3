<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormHIDDebugLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHIDDebugLog))
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cbDispEnable = New System.Windows.Forms.CheckBox()
        Me.btnRenewal = New System.Windows.Forms.Button()
        Me.nudDispNum = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Button()
        CType(Me.nudDispNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(31, 36)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.Size = New System.Drawing.Size(499, 379)
        Me.txtLog.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'cbDispEnable
        '
        Me.cbDispEnable.AutoSize = True
        Me.cbDispEnable.Checked = True
        Me.cbDispEnable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbDispEnable.Location = New System.Drawing.Point(564, 179)
        Me.cbDispEnable.Name = "cbDispEnable"
        Me.cbDispEnable.Size = New System.Drawing.Size(43, 16)
        Me.cbDispEnable.TabIndex = 1
        Me.cbDispEnable.Text = "Yes"
        Me.cbDispEnable.UseVisualStyleBackColor = True
        '
        'btnRenewal
        '
        Me.btnRenewal.Location = New System.Drawing.Point(564, 293)
        Me.btnRenewal.Name = "btnRenewal"
        Me.btnRenewal.Size = New System.Drawing.Size(82, 51)
        Me.btnRenewal.TabIndex = 2
        Me.btnRenewal.Text = "To view the latest data"
        Me.btnRenewal.UseVisualStyleBackColor = True
        '
        'nudDispNum
        '
        Me.nudDispNum.Location = New System.Drawing.Point(580, 229)
        Me.nudDispNum.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDispNum.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudDispNum.Name = "nudDispNum"
        Me.nudDispNum.Size = New System.Drawing.Size(75, 19)
        Me.nudDispNum.TabIndex = 3
        Me.nudDispNum.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(536, 214)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of display characters"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(563, 350)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(82, 42)
        Me.btnClear.TabIndex = 5
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'FormHIDDebugLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 438)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudDispNum)
        Me.Controls.Add(Me.btnRenewal)
        Me.Controls.Add(Me.cbDispEnable)
        Me.Controls.Add(Me.txtLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormHIDDebugLog"
        Me.Text = "FormHIDDebugLog"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.nudDispNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cbDispEnable As System.Windows.Forms.CheckBox
    Friend WithEvents btnRenewal As System.Windows.Forms.Button
    Friend WithEvents nudDispNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
End Class
