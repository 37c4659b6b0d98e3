<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingForm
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
        Me.TabSavePath = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtSavePath = New System.Windows.Forms.TextBox()
        Me.BtnSelectFolder = New System.Windows.Forms.Button()
        Me.TabOption = New System.Windows.Forms.TabPage()
        Me.ChkIdZeroPadding = New System.Windows.Forms.CheckBox()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabSavePath.SuspendLayout()
        Me.TabOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabSavePath)
        Me.TabControl1.Controls.Add(Me.TabOption)
        Me.TabControl1.Location = New System.Drawing.Point(16, 17)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(457, 112)
        Me.TabControl1.TabIndex = 0
        '
        'TabSavePath
        '
        Me.TabSavePath.BackColor = System.Drawing.SystemColors.Control
        Me.TabSavePath.Controls.Add(Me.Label1)
        Me.TabSavePath.Controls.Add(Me.TxtSavePath)
        Me.TabSavePath.Controls.Add(Me.BtnSelectFolder)
        Me.TabSavePath.Location = New System.Drawing.Point(4, 22)
        Me.TabSavePath.Name = "TabSavePath"
        Me.TabSavePath.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSavePath.Size = New System.Drawing.Size(449, 86)
        Me.TabSavePath.TabIndex = 0
        Me.TabSavePath.Text = "Output destination"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Save folder:"
        '
        'TxtSavePath
        '
        Me.TxtSavePath.Location = New System.Drawing.Point(78, 32)
        Me.TxtSavePath.Name = "TxtSavePath"
        Me.TxtSavePath.Size = New System.Drawing.Size(330, 19)
        Me.TxtSavePath.TabIndex = 1
        '
        'BtnSelectFolder
        '
        Me.BtnSelectFolder.Location = New System.Drawing.Point(414, 31)
        Me.BtnSelectFolder.Name = "BtnSelectFolder"
        Me.BtnSelectFolder.Size = New System.Drawing.Size(21, 21)
        Me.BtnSelectFolder.TabIndex = 2
        Me.BtnSelectFolder.Text = "..."
        Me.BtnSelectFolder.UseVisualStyleBackColor = True
        '
        'TabOption
        '
        Me.TabOption.BackColor = System.Drawing.SystemColors.Control
        Me.TabOption.Controls.Add(Me.ChkIdZeroPadding)
        Me.TabOption.Location = New System.Drawing.Point(4, 22)
        Me.TabOption.Name = "TabOption"
        Me.TabOption.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOption.Size = New System.Drawing.Size(449, 86)
        Me.TabOption.TabIndex = 1
        Me.TabOption.Text = "Export options"
        '
        'ChkIdZeroPadding
        '
        Me.ChkIdZeroPadding.AutoSize = True
        Me.ChkIdZeroPadding.Location = New System.Drawing.Point(11, 34)
        Me.ChkIdZeroPadding.Name = "ChkIdZeroPadding"
        Me.ChkIdZeroPadding.Size = New System.Drawing.Size(250, 16)
        Me.ChkIdZeroPadding.TabIndex = 0
        Me.ChkIdZeroPadding.Text = "Zero-fill the patient ID in the file name"
        Me.ChkIdZeroPadding.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Location = New System.Drawing.Point(209, 137)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(127, 44)
        Me.BtnSave.TabIndex = 1
        Me.BtnSave.Text = "Save"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(342, 137)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(127, 44)
        Me.BtnClose.TabIndex = 2
        Me.BtnClose.Text = "Close"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'SettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 196)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.BtnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MeasExport Setting"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabSavePath.ResumeLayout(False)
        Me.TabSavePath.PerformLayout()
        Me.TabOption.ResumeLayout(False)
        Me.TabOption.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabSavePath As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtSavePath As System.Windows.Forms.TextBox
    Friend WithEvents BtnSelectFolder As System.Windows.Forms.Button
    Friend WithEvents TabOption As System.Windows.Forms.TabPage
    Friend WithEvents ChkIdZeroPadding As System.Windows.Forms.CheckBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button

End Class
