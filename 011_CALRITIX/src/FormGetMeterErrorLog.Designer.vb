<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGetMeterErrorLog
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.cmbSerialNo = New System.Windows.Forms.ComboBox()
        Me.btnGetLog = New System.Windows.Forms.Button()
        Me.dgErrorLog = New System.Windows.Forms.DataGridView()
        Me.colErrorDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colErrorNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colErrorExplanation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgErrorLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSerialNo
        '
        Me.lblSerialNo.Location = New System.Drawing.Point(12, 16)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.Size = New System.Drawing.Size(80, 20)
        Me.lblSerialNo.TabIndex = 0
        Me.lblSerialNo.Text = "Meter"
        '
        'cmbSerialNo
        '
        Me.cmbSerialNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerialNo.Location = New System.Drawing.Point(96, 12)
        Me.cmbSerialNo.Name = "cmbSerialNo"
        Me.cmbSerialNo.Size = New System.Drawing.Size(420, 20)
        Me.cmbSerialNo.TabIndex = 1
        '
        'btnGetLog
        '
        Me.btnGetLog.Location = New System.Drawing.Point(532, 8)
        Me.btnGetLog.Name = "btnGetLog"
        Me.btnGetLog.Size = New System.Drawing.Size(140, 30)
        Me.btnGetLog.TabIndex = 2
        Me.btnGetLog.Text = "Get from meter"
        '
        'dgErrorLog
        '
        Me.dgErrorLog.AllowUserToAddRows = False
        Me.dgErrorLog.AllowUserToDeleteRows = False
        Me.dgErrorLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colErrorDate, Me.colErrorNo, Me.colErrorExplanation})
        Me.dgErrorLog.Location = New System.Drawing.Point(12, 48)
        Me.dgErrorLog.Name = "dgErrorLog"
        Me.dgErrorLog.ReadOnly = True
        Me.dgErrorLog.RowHeadersVisible = False
        Me.dgErrorLog.Size = New System.Drawing.Size(660, 360)
        Me.dgErrorLog.TabIndex = 3
        '
        'colErrorDate
        '
        Me.colErrorDate.HeaderText = "Date"
        Me.colErrorDate.Name = "colErrorDate"
        Me.colErrorDate.Width = 140
        '
        'colErrorNo
        '
        Me.colErrorNo.HeaderText = "Error No"
        Me.colErrorNo.Name = "colErrorNo"
        Me.colErrorNo.Width = 90
        '
        'colErrorExplanation
        '
        Me.colErrorExplanation.HeaderText = "Explanation"
        Me.colErrorExplanation.Name = "colErrorExplanation"
        Me.colErrorExplanation.Width = 400
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 420)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(540, 24)
        Me.lblStatus.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(562, 416)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 32)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'FormGetMeterErrorLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 458)
        Me.Controls.Add(Me.lblSerialNo)
        Me.Controls.Add(Me.cmbSerialNo)
        Me.Controls.Add(Me.btnGetLog)
        Me.Controls.Add(Me.dgErrorLog)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormGetMeterErrorLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meter error log"
        CType(Me.dgErrorLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents cmbSerialNo As System.Windows.Forms.ComboBox
    Friend WithEvents btnGetLog As System.Windows.Forms.Button
    Friend WithEvents dgErrorLog As System.Windows.Forms.DataGridView
    Friend WithEvents colErrorDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colErrorNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colErrorExplanation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
