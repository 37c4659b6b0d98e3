<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubFormAllDeletePatientData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubFormAllDeletePatientData))
        Me.rdoAllDeletePatientData = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoAllDeleteKartePatientData = New System.Windows.Forms.RadioButton()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rdoAllDeletePatientData
        '
        Me.rdoAllDeletePatientData.AutoSize = True
        Me.rdoAllDeletePatientData.Checked = True
        Me.rdoAllDeletePatientData.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoAllDeletePatientData.ForeColor = System.Drawing.Color.White
        Me.rdoAllDeletePatientData.Location = New System.Drawing.Point(28, 38)
        Me.rdoAllDeletePatientData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoAllDeletePatientData.Name = "rdoAllDeletePatientData"
        Me.rdoAllDeletePatientData.Size = New System.Drawing.Size(395, 22)
        Me.rdoAllDeletePatientData.TabIndex = 0
        Me.rdoAllDeletePatientData.TabStop = True
        Me.rdoAllDeletePatientData.Text = "Data of discharged patient with no blood glucose measurement"
        Me.rdoAllDeletePatientData.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(47, 66)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(364, 18)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "*Delete the target patient information from EHR-linked DB.  "
        '
        'rdoAllDeleteKartePatientData
        '
        Me.rdoAllDeleteKartePatientData.AutoSize = True
        Me.rdoAllDeleteKartePatientData.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoAllDeleteKartePatientData.ForeColor = System.Drawing.Color.White
        Me.rdoAllDeleteKartePatientData.Location = New System.Drawing.Point(28, 103)
        Me.rdoAllDeleteKartePatientData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoAllDeleteKartePatientData.Name = "rdoAllDeleteKartePatientData"
        Me.rdoAllDeleteKartePatientData.Size = New System.Drawing.Size(169, 22)
        Me.rdoAllDeleteKartePatientData.TabIndex = 1
        Me.rdoAllDeleteKartePatientData.Text = "All patient of EHR linkDB"
        Me.rdoAllDeleteKartePatientData.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DimGray
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = Global.CALRITIX.My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(293, 164)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(125, 40)
        Me.btnClose.TabIndex = 3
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
        Me.btnDelete.Image = Global.CALRITIX.My.Resources.Resources.btnNormal
        Me.btnDelete.Location = New System.Drawing.Point(151, 164)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(125, 40)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'MSSubFormAllDeletePatientData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(434, 219)
        Me.Controls.Add(Me.rdoAllDeleteKartePatientData)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rdoAllDeletePatientData)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.Name = CLASS_NAME
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delete all patient data"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdoAllDeletePatientData As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdoAllDeleteKartePatientData As System.Windows.Forms.RadioButton
End Class
