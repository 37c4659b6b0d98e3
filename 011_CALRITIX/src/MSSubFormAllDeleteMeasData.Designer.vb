<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubFormAllDeleteMeasData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubFormAllDeleteMeasData))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtLastMeasDate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoLastMeasDate = New System.Windows.Forms.RadioButton()
        Me.rdoFixedDate = New System.Windows.Forms.RadioButton()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.dtpFixedDate = New System.Windows.Forms.DateTimePicker()
        Me.SuspendLayout()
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
        Me.btnClose.Location = New System.Drawing.Point(278, 124)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(125, 40)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Quit"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtLastMeasDate
        '
        Me.txtLastMeasDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLastMeasDate.Location = New System.Drawing.Point(235, 30)
        Me.txtLastMeasDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtLastMeasDate.MaxLength = 2
        Me.txtLastMeasDate.Name = "txtLastMeasDate"
        Me.txtLastMeasDate.Size = New System.Drawing.Size(45, 25)
        Me.txtLastMeasDate.TabIndex = 0
        Me.txtLastMeasDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(288, 35)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 18)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "years"
        '
        'rdoLastMeasDate
        '
        Me.rdoLastMeasDate.AutoSize = True
        Me.rdoLastMeasDate.Checked = True
        Me.rdoLastMeasDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoLastMeasDate.ForeColor = System.Drawing.Color.White
        Me.rdoLastMeasDate.Location = New System.Drawing.Point(28, 33)
        Me.rdoLastMeasDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoLastMeasDate.Name = "rdoLastMeasDate"
        Me.rdoLastMeasDate.Size = New System.Drawing.Size(203, 22)
        Me.rdoLastMeasDate.TabIndex = 9
        Me.rdoLastMeasDate.TabStop = True
        Me.rdoLastMeasDate.Text = "Last measurement date from "
        Me.rdoLastMeasDate.UseVisualStyleBackColor = True
        '
        'rdoFixedDate
        '
        Me.rdoFixedDate.AutoSize = True
        Me.rdoFixedDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoFixedDate.ForeColor = System.Drawing.Color.White
        Me.rdoFixedDate.Location = New System.Drawing.Point(28, 69)
        Me.rdoFixedDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoFixedDate.Name = "rdoFixedDate"
        Me.rdoFixedDate.Size = New System.Drawing.Size(171, 22)
        Me.rdoFixedDate.TabIndex = 10
        Me.rdoFixedDate.Text = "Before the specified date"
        Me.rdoFixedDate.UseVisualStyleBackColor = True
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
        Me.btnDelete.Location = New System.Drawing.Point(141, 124)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(125, 40)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'dtpFixedDate
        '
        Me.dtpFixedDate.CustomFormat = "yyyy/MM/dd"
        Me.dtpFixedDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpFixedDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFixedDate.Location = New System.Drawing.Point(234, 69)
        Me.dtpFixedDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpFixedDate.Name = "dtpFixedDate"
        Me.dtpFixedDate.Size = New System.Drawing.Size(130, 25)
        Me.dtpFixedDate.TabIndex = 1
        '
        'MSSubFormAllDeleteMeasData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(434, 181)
        Me.Controls.Add(Me.dtpFixedDate)
        Me.Controls.Add(Me.rdoFixedDate)
        Me.Controls.Add(Me.rdoLastMeasDate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.txtLastMeasDate)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.Name = "MSSubFormAllDeleteMeasData"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delete all blood glucose data"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents txtLastMeasDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdoLastMeasDate As System.Windows.Forms.RadioButton
    Friend WithEvents rdoFixedDate As System.Windows.Forms.RadioButton
    Friend WithEvents dtpFixedDate As System.Windows.Forms.DateTimePicker
End Class
