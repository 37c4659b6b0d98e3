<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubFormAllDeleteQcData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubFormAllDeleteQcData))
        Me.dtpFixedDate = New System.Windows.Forms.DateTimePicker
        Me.rdoFixedDate = New System.Windows.Forms.RadioButton
        Me.rdoLastMeasDate = New System.Windows.Forms.RadioButton
        Me.txtLastMeasDate = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.lblSerial = New System.Windows.Forms.Label
        Me.cmbSerial = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'dtpFixedDate
        '
        Me.dtpFixedDate.CustomFormat = "yyyy/MM/dd"
        Me.dtpFixedDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpFixedDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFixedDate.Location = New System.Drawing.Point(261, 104)
        Me.dtpFixedDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpFixedDate.Name = "dtpFixedDate"
        Me.dtpFixedDate.Size = New System.Drawing.Size(130, 25)
        Me.dtpFixedDate.TabIndex = 2
        '
        'rdoFixedDate
        '
        Me.rdoFixedDate.AutoSize = True
        Me.rdoFixedDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoFixedDate.ForeColor = System.Drawing.Color.White
        Me.rdoFixedDate.Location = New System.Drawing.Point(19, 104)
        Me.rdoFixedDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoFixedDate.Name = "rdoFixedDate"
        Me.rdoFixedDate.Size = New System.Drawing.Size(171, 22)
        Me.rdoFixedDate.TabIndex = 18
        Me.rdoFixedDate.Text = "Before the specified date"
        Me.rdoFixedDate.UseVisualStyleBackColor = True
        '
        'rdoLastMeasDate
        '
        Me.rdoLastMeasDate.AutoSize = True
        Me.rdoLastMeasDate.Checked = True
        Me.rdoLastMeasDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoLastMeasDate.ForeColor = System.Drawing.Color.White
        Me.rdoLastMeasDate.Location = New System.Drawing.Point(19, 72)
        Me.rdoLastMeasDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoLastMeasDate.Name = "rdoLastMeasDate"
        Me.rdoLastMeasDate.Size = New System.Drawing.Size(240, 22)
        Me.rdoLastMeasDate.TabIndex = 17
        Me.rdoLastMeasDate.TabStop = True
        Me.rdoLastMeasDate.Text = "Last measurement date from before"
        Me.rdoLastMeasDate.UseVisualStyleBackColor = True
        '
        'txtLastMeasDate
        '
        Me.txtLastMeasDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLastMeasDate.Location = New System.Drawing.Point(261, 67)
        Me.txtLastMeasDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtLastMeasDate.MaxLength = 2
        Me.txtLastMeasDate.Name = "txtLastMeasDate"
        Me.txtLastMeasDate.Size = New System.Drawing.Size(45, 25)
        Me.txtLastMeasDate.TabIndex = 1
        Me.txtLastMeasDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(314, 73)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "years"
        '
        'btnClose
        '
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DimGray
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(370, 155)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(125, 40)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Quit"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DimGray
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.Image = My.Resources.Resources.btnNormal
        Me.btnDelete.Location = New System.Drawing.Point(228, 155)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(125, 40)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerial.ForeColor = System.Drawing.Color.White
        Me.lblSerial.Location = New System.Drawing.Point(16, 35)
        Me.lblSerial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(90, 18)
        Me.lblSerial.TabIndex = 19
        Me.lblSerial.Text = "Serial number"
        '
        'cmbSerial
        '
        Me.cmbSerial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerial.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSerial.FormattingEnabled = True
        Me.cmbSerial.Location = New System.Drawing.Point(158, 31)
        Me.cmbSerial.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbSerial.Name = "cmbSerial"
        Me.cmbSerial.Size = New System.Drawing.Size(343, 26)
        Me.cmbSerial.TabIndex = 0
        '
        'MSSubFormAllDeleteQcData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(514, 211)
        Me.Controls.Add(Me.cmbSerial)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.dtpFixedDate)
        Me.Controls.Add(Me.rdoFixedDate)
        Me.Controls.Add(Me.rdoLastMeasDate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.txtLastMeasDate)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.Name = "MSSubFormAllDeleteQcData"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delete all QC data"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpFixedDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents rdoFixedDate As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLastMeasDate As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents txtLastMeasDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents cmbSerial As System.Windows.Forms.ComboBox
End Class
