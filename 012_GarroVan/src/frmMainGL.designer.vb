<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainGL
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainGL))
        Me.timCheckPort = New System.Windows.Forms.Timer(Me.components)
        Me.ComPort = New System.IO.Ports.SerialPort(Me.components)
        Me.staStrip = New System.Windows.Forms.StatusStrip()
        Me.toolComPort = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Notify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.NotifiMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtLogDisp = New System.Windows.Forms.TextBox()
        Me.timInventory = New System.Windows.Forms.Timer(Me.components)
        Me.lblDataKensuu = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.prgStep = New System.Windows.Forms.ProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelpVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.staStrip.SuspendLayout()
        Me.NotifiMenu.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'timCheckPort
        '
        Me.timCheckPort.Interval = 3000
        '
        'ComPort
        '
        Me.ComPort.BaudRate = 115200
        '
        'staStrip
        '
        Me.staStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolComPort})
        Me.staStrip.Location = New System.Drawing.Point(0, 339)
        Me.staStrip.Name = "staStrip"
        Me.staStrip.Size = New System.Drawing.Size(328, 23)
        Me.staStrip.SizingGrip = False
        Me.staStrip.TabIndex = 1
        Me.staStrip.Text = "staStrip"
        '
        'toolComPort
        '
        Me.toolComPort.AutoSize = False
        Me.toolComPort.Name = "toolComPort"
        Me.toolComPort.Size = New System.Drawing.Size(150, 18)
        Me.toolComPort.Text = "Reader:"
        Me.toolComPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Notify
        '
        Me.Notify.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.Notify.ContextMenuStrip = Me.NotifiMenu
        Me.Notify.Icon = CType(resources.GetObject("Notify.Icon"), System.Drawing.Icon)
        Me.Notify.Text = "Rfid connection"
        Me.Notify.Visible = True
        '
        'NotifiMenu
        '
        Me.NotifiMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuEnd})
        Me.NotifiMenu.Name = "NotifiMenu"
        Me.NotifiMenu.Size = New System.Drawing.Size(99, 26)
        '
        'menuEnd
        '
        Me.menuEnd.Name = "menuEnd"
        Me.menuEnd.Size = New System.Drawing.Size(98, 22)
        Me.menuEnd.Text = "Quit"
        '
        'txtLogDisp
        '
        Me.txtLogDisp.Location = New System.Drawing.Point(12, 92)
        Me.txtLogDisp.Multiline = True
        Me.txtLogDisp.Name = "txtLogDisp"
        Me.txtLogDisp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLogDisp.Size = New System.Drawing.Size(296, 239)
        Me.txtLogDisp.TabIndex = 12
        '
        'timInventory
        '
        Me.timInventory.Interval = 1000
        '
        'lblDataKensuu
        '
        Me.lblDataKensuu.BackColor = System.Drawing.Color.White
        Me.lblDataKensuu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDataKensuu.Location = New System.Drawing.Point(275, 64)
        Me.lblDataKensuu.Name = "lblDataKensuu"
        Me.lblDataKensuu.Size = New System.Drawing.Size(33, 18)
        Me.lblDataKensuu.TabIndex = 17
        Me.lblDataKensuu.Text = "100"
        Me.lblDataKensuu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(216, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 12)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Number of obtained data"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.White
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(12, 64)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(158, 18)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "Label1"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'prgStep
        '
        Me.prgStep.Location = New System.Drawing.Point(12, 40)
        Me.prgStep.Maximum = 64
        Me.prgStep.Minimum = 1
        Me.prgStep.Name = "prgStep"
        Me.prgStep.Size = New System.Drawing.Size(296, 18)
        Me.prgStep.TabIndex = 14
        Me.prgStep.Value = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuTool, Me.menuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(328, 24)
        Me.MenuStrip1.TabIndex = 18
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menuTool
        '
        Me.menuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuSetting, Me.ToolStripSeparator1, Me.menuLog})
        Me.menuTool.Name = "menuTool"
        Me.menuTool.Size = New System.Drawing.Size(43, 20)
        Me.menuTool.Text = "Tool"
        '
        'menuSetting
        '
        Me.menuSetting.Name = "menuSetting"
        Me.menuSetting.Size = New System.Drawing.Size(140, 22)
        Me.menuSetting.Text = "Setting"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(137, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'menuLog
        '
        Me.menuLog.CheckOnClick = True
        Me.menuLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menuLog.Name = "menuLog"
        Me.menuLog.Size = New System.Drawing.Size(140, 22)
        Me.menuLog.Text = "Communication logging"
        Me.menuLog.Visible = False
        '
        'menuHelp
        '
        Me.menuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuHelpVersion})
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.Size = New System.Drawing.Size(48, 20)
        Me.menuHelp.Text = "Help"
        '
        'menuHelpVersion
        '
        Me.menuHelpVersion.Name = "menuHelpVersion"
        Me.menuHelpVersion.Size = New System.Drawing.Size(143, 22)
        Me.menuHelpVersion.Text = "Version information"
        '
        'frmMainGL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(328, 362)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lblDataKensuu)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.prgStep)
        Me.Controls.Add(Me.txtLogDisp)
        Me.Controls.Add(Me.staStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMainGL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RFID connections (for GL-leader)"
        Me.staStrip.ResumeLayout(False)
        Me.staStrip.PerformLayout()
        Me.NotifiMenu.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents timCheckPort As System.Windows.Forms.Timer
    Friend WithEvents ComPort As System.IO.Ports.SerialPort
    Friend WithEvents staStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents toolComPort As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Notify As System.Windows.Forms.NotifyIcon
    Friend WithEvents NotifiMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtLogDisp As System.Windows.Forms.TextBox
    Friend WithEvents timInventory As System.Windows.Forms.Timer
    Friend WithEvents lblDataKensuu As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents prgStep As System.Windows.Forms.ProgressBar
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents menuTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuHelpVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuLog As System.Windows.Forms.ToolStripMenuItem

End Class
