<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mainForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabExport = New System.Windows.Forms.TabPage()
        Me.chkWarnLog = New System.Windows.Forms.CheckBox()
        Me.BtnSetting2 = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtEdDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtStDate = New System.Windows.Forms.DateTimePicker()
        Me.rdoTerm = New System.Windows.Forms.RadioButton()
        Me.rdoAll = New System.Windows.Forms.RadioButton()
        Me.btnOutPut = New System.Windows.Forms.Button()
        Me.TabImport = New System.Windows.Forms.TabPage()
        Me.BtnSetting1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Txt_Path = New System.Windows.Forms.TextBox()
        Me.Cmd_SelectFolder = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnClose1 = New System.Windows.Forms.Button()
        Me.BtnReadFile = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabExport.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabImport.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabExport)
        Me.TabControl1.Controls.Add(Me.TabImport)
        Me.TabControl1.Location = New System.Drawing.Point(16, 17)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(457, 212)
        Me.TabControl1.TabIndex = 0
        '
        'TabExport
        '
        Me.TabExport.BackColor = System.Drawing.SystemColors.Control
        Me.TabExport.Controls.Add(Me.chkWarnLog)
        Me.TabExport.Controls.Add(Me.BtnSetting2)
        Me.TabExport.Controls.Add(Me.BtnClose)
        Me.TabExport.Controls.Add(Me.GroupBox1)
        Me.TabExport.Controls.Add(Me.btnOutPut)
        Me.TabExport.Location = New System.Drawing.Point(4, 22)
        Me.TabExport.Name = "TabExport"
        Me.TabExport.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExport.Size = New System.Drawing.Size(449, 186)
        Me.TabExport.TabIndex = 0
        Me.TabExport.Text = "Create file"
        '
        'chkWarnLog
        '
        Me.chkWarnLog.AutoSize = True
        Me.chkWarnLog.Location = New System.Drawing.Point(9, 98)
        Me.chkWarnLog.Name = "chkWarnLog"
        Me.chkWarnLog.Size = New System.Drawing.Size(123, 16)
        Me.chkWarnLog.TabIndex = 9
        Me.chkWarnLog.Text = " Warning log output"
        Me.chkWarnLog.UseVisualStyleBackColor = True
        '
        'BtnSetting2
        '
        Me.BtnSetting2.Location = New System.Drawing.Point(9, 137)
        Me.BtnSetting2.Name = "BtnSetting2"
        Me.BtnSetting2.Size = New System.Drawing.Size(127, 44)
        Me.BtnSetting2.TabIndex = 8
        Me.BtnSetting2.Text = "Setting"
        Me.BtnSetting2.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(319, 137)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(127, 44)
        Me.BtnClose.TabIndex = 7
        Me.BtnClose.Text = "Close"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtEdDate)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.dtStDate)
        Me.GroupBox1.Controls.Add(Me.rdoTerm)
        Me.GroupBox1.Controls.Add(Me.rdoAll)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(9, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(437, 66)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period covered"
        '
        'dtEdDate
        '
        Me.dtEdDate.Location = New System.Drawing.Point(271, 39)
        Me.dtEdDate.Name = "dtEdDate"
        Me.dtEdDate.Size = New System.Drawing.Size(103, 19)
        Me.dtEdDate.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(248, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "～"
        '
        'dtStDate
        '
        Me.dtStDate.Location = New System.Drawing.Point(139, 39)
        Me.dtStDate.Name = "dtStDate"
        Me.dtStDate.Size = New System.Drawing.Size(103, 19)
        Me.dtStDate.TabIndex = 2
        '
        'rdoTerm
        '
        Me.rdoTerm.AutoSize = True
        Me.rdoTerm.Location = New System.Drawing.Point(24, 40)
        Me.rdoTerm.Name = "rdoTerm"
        Me.rdoTerm.Size = New System.Drawing.Size(105, 16)
        Me.rdoTerm.TabIndex = 1
        Me.rdoTerm.TabStop = True
        Me.rdoTerm.Text = "Specified period"
        Me.rdoTerm.UseVisualStyleBackColor = True
        '
        'rdoAll
        '
        Me.rdoAll.AutoSize = True
        Me.rdoAll.Location = New System.Drawing.Point(24, 18)
        Me.rdoAll.Name = "rdoAll"
        Me.rdoAll.Size = New System.Drawing.Size(37, 16)
        Me.rdoAll.TabIndex = 0
        Me.rdoAll.TabStop = True
        Me.rdoAll.Text = "All"
        Me.rdoAll.UseVisualStyleBackColor = True
        '
        'btnOutPut
        '
        Me.btnOutPut.Enabled = False
        Me.btnOutPut.Location = New System.Drawing.Point(187, 137)
        Me.btnOutPut.Name = "btnOutPut"
        Me.btnOutPut.Size = New System.Drawing.Size(127, 44)
        Me.btnOutPut.TabIndex = 0
        Me.btnOutPut.Text = "Create file"
        Me.btnOutPut.UseVisualStyleBackColor = True
        '
        'TabImport
        '
        Me.TabImport.BackColor = System.Drawing.SystemColors.Control
        Me.TabImport.Controls.Add(Me.BtnSetting1)
        Me.TabImport.Controls.Add(Me.GroupBox2)
        Me.TabImport.Controls.Add(Me.BtnClose1)
        Me.TabImport.Controls.Add(Me.BtnReadFile)
        Me.TabImport.Location = New System.Drawing.Point(4, 22)
        Me.TabImport.Name = "TabImport"
        Me.TabImport.Padding = New System.Windows.Forms.Padding(3)
        Me.TabImport.Size = New System.Drawing.Size(449, 186)
        Me.TabImport.TabIndex = 1
        Me.TabImport.Text = "Import file"
        '
        'BtnSetting1
        '
        Me.BtnSetting1.Location = New System.Drawing.Point(9, 137)
        Me.BtnSetting1.Name = "BtnSetting1"
        Me.BtnSetting1.Size = New System.Drawing.Size(127, 44)
        Me.BtnSetting1.TabIndex = 13
        Me.BtnSetting1.Text = "Setting"
        Me.BtnSetting1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Txt_Path)
        Me.GroupBox2.Controls.Add(Me.Cmd_SelectFolder)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 58)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(437, 48)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import file"
        '
        'Txt_Path
        '
        Me.Txt_Path.Location = New System.Drawing.Point(78, 18)
        Me.Txt_Path.Name = "Txt_Path"
        Me.Txt_Path.ReadOnly = True
        Me.Txt_Path.Size = New System.Drawing.Size(318, 19)
        Me.Txt_Path.TabIndex = 3
        '
        'Cmd_SelectFolder
        '
        Me.Cmd_SelectFolder.Location = New System.Drawing.Point(402, 16)
        Me.Cmd_SelectFolder.Name = "Cmd_SelectFolder"
        Me.Cmd_SelectFolder.Size = New System.Drawing.Size(21, 21)
        Me.Cmd_SelectFolder.TabIndex = 4
        Me.Cmd_SelectFolder.Text = "..."
        Me.Cmd_SelectFolder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "File path:"
        '
        'BtnClose1
        '
        Me.BtnClose1.Location = New System.Drawing.Point(319, 137)
        Me.BtnClose1.Name = "BtnClose1"
        Me.BtnClose1.Size = New System.Drawing.Size(127, 44)
        Me.BtnClose1.TabIndex = 10
        Me.BtnClose1.Text = "Close"
        Me.BtnClose1.UseVisualStyleBackColor = True
        '
        'BtnReadFile
        '
        Me.BtnReadFile.Enabled = False
        Me.BtnReadFile.Location = New System.Drawing.Point(187, 137)
        Me.BtnReadFile.Name = "BtnReadFile"
        Me.BtnReadFile.Size = New System.Drawing.Size(127, 44)
        Me.BtnReadFile.TabIndex = 9
        Me.BtnReadFile.Text = "Import file"
        Me.BtnReadFile.UseVisualStyleBackColor = True
        '
        'mainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 236)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "mainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MeasExport"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabExport.ResumeLayout(False)
        Me.TabExport.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabImport.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabExport As System.Windows.Forms.TabPage
    Friend WithEvents btnOutPut As System.Windows.Forms.Button
    Friend WithEvents TabImport As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtStDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents rdoTerm As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAll As System.Windows.Forms.RadioButton
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents dtEdDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents BtnSetting2 As System.Windows.Forms.Button
    Friend WithEvents BtnClose1 As System.Windows.Forms.Button
    Friend WithEvents BtnReadFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_Path As System.Windows.Forms.TextBox
    Friend WithEvents Cmd_SelectFolder As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnSetting1 As System.Windows.Forms.Button
    Friend WithEvents chkWarnLog As System.Windows.Forms.CheckBox

End Class
