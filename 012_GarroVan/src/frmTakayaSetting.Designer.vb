<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTakayaSetting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTakayaSetting))
        Me.grpBuzzar = New System.Windows.Forms.GroupBox()
        Me.chkBuzzarOnErrDisconnected = New System.Windows.Forms.CheckBox()
        Me.chkBuzzarOnDisconnected = New System.Windows.Forms.CheckBox()
        Me.chkBuzzarOnConnected = New System.Windows.Forms.CheckBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpBuzzar.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBuzzar
        '
        Me.grpBuzzar.Controls.Add(Me.chkBuzzarOnErrDisconnected)
        Me.grpBuzzar.Controls.Add(Me.chkBuzzarOnDisconnected)
        Me.grpBuzzar.Controls.Add(Me.chkBuzzarOnConnected)
        Me.grpBuzzar.Location = New System.Drawing.Point(12, 12)
        Me.grpBuzzar.Name = "grpBuzzar"
        Me.grpBuzzar.Size = New System.Drawing.Size(260, 106)
        Me.grpBuzzar.TabIndex = 0
        Me.grpBuzzar.TabStop = False
        Me.grpBuzzar.Text = "Buzzer sound"
        '
        'chkBuzzarOnErrDisconnected
        '
        Me.chkBuzzarOnErrDisconnected.AutoSize = True
        Me.chkBuzzarOnErrDisconnected.Location = New System.Drawing.Point(24, 52)
        Me.chkBuzzarOnErrDisconnected.Name = "chkBuzzarOnErrDisconnected"
        Me.chkBuzzarOnErrDisconnected.Size = New System.Drawing.Size(168, 16)
        Me.chkBuzzarOnErrDisconnected.TabIndex = 2
        Me.chkBuzzarOnErrDisconnected.Text = "Ringing in the abnormal exit"
        Me.chkBuzzarOnErrDisconnected.UseVisualStyleBackColor = True
        '
        'chkBuzzarOnDisconnected
        '
        Me.chkBuzzarOnDisconnected.AutoSize = True
        Me.chkBuzzarOnDisconnected.Location = New System.Drawing.Point(24, 79)
        Me.chkBuzzarOnDisconnected.Name = "chkBuzzarOnDisconnected"
        Me.chkBuzzarOnDisconnected.Size = New System.Drawing.Size(213, 16)
        Me.chkBuzzarOnDisconnected.TabIndex = 1
        Me.chkBuzzarOnDisconnected.Text = "Ringing in the successful completion"
        Me.chkBuzzarOnDisconnected.UseVisualStyleBackColor = True
        '
        'chkBuzzarOnConnected
        '
        Me.chkBuzzarOnConnected.AutoSize = True
        Me.chkBuzzarOnConnected.Location = New System.Drawing.Point(24, 25)
        Me.chkBuzzarOnConnected.Name = "chkBuzzarOnConnected"
        Me.chkBuzzarOnConnected.Size = New System.Drawing.Size(148, 16)
        Me.chkBuzzarOnConnected.TabIndex = 0
        Me.chkBuzzarOnConnected.Text = "Ringing at the beginning"
        Me.chkBuzzarOnConnected.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(20, 200)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(118, 50)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Register"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(144, 200)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(118, 50)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmTakayaSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.grpBuzzar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTakayaSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setting"
        Me.grpBuzzar.ResumeLayout(False)
        Me.grpBuzzar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpBuzzar As System.Windows.Forms.GroupBox
    Friend WithEvents chkBuzzarOnConnected As System.Windows.Forms.CheckBox
    Friend WithEvents chkBuzzarOnDisconnected As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkBuzzarOnErrDisconnected As System.Windows.Forms.CheckBox
End Class
