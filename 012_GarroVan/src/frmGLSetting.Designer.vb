<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGLSetting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGLSetting))
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpBuzzar = New System.Windows.Forms.GroupBox
        Me.chkBuzzarOnErrDisconnected = New System.Windows.Forms.CheckBox
        Me.chkBuzzarOnDisconnected = New System.Windows.Forms.CheckBox
        Me.chkBuzzarOnConnected = New System.Windows.Forms.CheckBox
        Me.grpVolume = New System.Windows.Forms.GroupBox
        Me.btnVolTest = New System.Windows.Forms.Button
        Me.trkVolume = New System.Windows.Forms.TrackBar
        Me.lblVol = New System.Windows.Forms.Label
        Me.grpBuzzar.SuspendLayout()
        Me.grpVolume.SuspendLayout()
        CType(Me.trkVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(21, 243)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(118, 50)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Register"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(145, 243)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(118, 50)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpBuzzar
        '
        Me.grpBuzzar.Controls.Add(Me.chkBuzzarOnErrDisconnected)
        Me.grpBuzzar.Controls.Add(Me.chkBuzzarOnDisconnected)
        Me.grpBuzzar.Controls.Add(Me.chkBuzzarOnConnected)
        Me.grpBuzzar.Location = New System.Drawing.Point(12, 12)
        Me.grpBuzzar.Name = "grpBuzzar"
        Me.grpBuzzar.Size = New System.Drawing.Size(260, 106)
        Me.grpBuzzar.TabIndex = 4
        Me.grpBuzzar.TabStop = False
        Me.grpBuzzar.Text = "Buzzing sound"
        '
        'chkBuzzarOnErrDisconnected
        '
        Me.chkBuzzarOnErrDisconnected.AutoSize = True
        Me.chkBuzzarOnErrDisconnected.Location = New System.Drawing.Point(24, 52)
        Me.chkBuzzarOnErrDisconnected.Name = "chkBuzzarOnErrDisconnected"
        Me.chkBuzzarOnErrDisconnected.Size = New System.Drawing.Size(136, 16)
        Me.chkBuzzarOnErrDisconnected.TabIndex = 2
        Me.chkBuzzarOnErrDisconnected.Text = "Ringing in the abnormal exit"
        Me.chkBuzzarOnErrDisconnected.UseVisualStyleBackColor = True
        '
        'chkBuzzarOnDisconnected
        '
        Me.chkBuzzarOnDisconnected.AutoSize = True
        Me.chkBuzzarOnDisconnected.Location = New System.Drawing.Point(24, 79)
        Me.chkBuzzarOnDisconnected.Name = "chkBuzzarOnDisconnected"
        Me.chkBuzzarOnDisconnected.Size = New System.Drawing.Size(136, 16)
        Me.chkBuzzarOnDisconnected.TabIndex = 1
        Me.chkBuzzarOnDisconnected.Text = "Ringing in the successful completion"
        Me.chkBuzzarOnDisconnected.UseVisualStyleBackColor = True
        '
        'chkBuzzarOnConnected
        '
        Me.chkBuzzarOnConnected.AutoSize = True
        Me.chkBuzzarOnConnected.Location = New System.Drawing.Point(24, 25)
        Me.chkBuzzarOnConnected.Name = "chkBuzzarOnConnected"
        Me.chkBuzzarOnConnected.Size = New System.Drawing.Size(112, 16)
        Me.chkBuzzarOnConnected.TabIndex = 0
        Me.chkBuzzarOnConnected.Text = "Ringing at the beginning"
        Me.chkBuzzarOnConnected.UseVisualStyleBackColor = True
        '
        'grpVolume
        '
        Me.grpVolume.Controls.Add(Me.lblVol)
        Me.grpVolume.Controls.Add(Me.btnVolTest)
        Me.grpVolume.Controls.Add(Me.trkVolume)
        Me.grpVolume.Location = New System.Drawing.Point(12, 124)
        Me.grpVolume.Name = "grpVolume"
        Me.grpVolume.Size = New System.Drawing.Size(260, 113)
        Me.grpVolume.TabIndex = 5
        Me.grpVolume.TabStop = False
        Me.grpVolume.Text = "Volume"
        '
        'btnVolTest
        '
        Me.btnVolTest.Location = New System.Drawing.Point(24, 69)
        Me.btnVolTest.Name = "btnVolTest"
        Me.btnVolTest.Size = New System.Drawing.Size(80, 38)
        Me.btnVolTest.TabIndex = 1
        Me.btnVolTest.Text = "Volume testing"
        Me.btnVolTest.UseVisualStyleBackColor = True
        '
        'trkVolume
        '
        Me.trkVolume.LargeChange = 10
        Me.trkVolume.Location = New System.Drawing.Point(9, 18)
        Me.trkVolume.Maximum = 100
        Me.trkVolume.Name = "trkVolume"
        Me.trkVolume.Size = New System.Drawing.Size(190, 45)
        Me.trkVolume.TabIndex = 0
        Me.trkVolume.TickFrequency = 10
        '
        'lblVol
        '
        Me.lblVol.BackColor = System.Drawing.Color.White
        Me.lblVol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVol.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblVol.Location = New System.Drawing.Point(205, 18)
        Me.lblVol.Name = "lblVol"
        Me.lblVol.Size = New System.Drawing.Size(35, 21)
        Me.lblVol.TabIndex = 2
        Me.lblVol.Text = "32"
        Me.lblVol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmGLSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(284, 302)
        Me.Controls.Add(Me.grpVolume)
        Me.Controls.Add(Me.grpBuzzar)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGLSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.grpBuzzar.ResumeLayout(False)
        Me.grpBuzzar.PerformLayout()
        Me.grpVolume.ResumeLayout(False)
        Me.grpVolume.PerformLayout()
        CType(Me.trkVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpBuzzar As System.Windows.Forms.GroupBox
    Friend WithEvents chkBuzzarOnErrDisconnected As System.Windows.Forms.CheckBox
    Friend WithEvents chkBuzzarOnDisconnected As System.Windows.Forms.CheckBox
    Friend WithEvents chkBuzzarOnConnected As System.Windows.Forms.CheckBox
    Friend WithEvents grpVolume As System.Windows.Forms.GroupBox
    Friend WithEvents trkVolume As System.Windows.Forms.TrackBar
    Friend WithEvents btnVolTest As System.Windows.Forms.Button
    Friend WithEvents lblVol As System.Windows.Forms.Label
End Class
