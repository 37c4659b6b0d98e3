<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainTakaya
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
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainTakaya))
        Me.ComPort = New System.IO.Ports.SerialPort(Me.components)
        Me.staStrip = New System.Windows.Forms.StatusStrip()
        Me.toolComPort = New System.Windows.Forms.ToolStripStatusLabel()
        Me.prgStep = New System.Windows.Forms.ProgressBar()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.timCheckPort = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHelpVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtLogDisp = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDataKensuu = New System.Windows.Forms.Label()
        Me.Notify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.NotifiMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.staStrip.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.NotifiMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComPort
        '
        Me.ComPort.BaudRate = 19200
        '
        'staStrip
        '
        Me.staStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolComPort})
        Me.staStrip.Location = New System.Drawing.Point(0, 339)
        Me.staStrip.Name = "staStrip"
        Me.staStrip.Size = New System.Drawing.Size(328, 23)
        Me.staStrip.SizingGrip = False
        Me.staStrip.TabIndex = 0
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
        'prgStep
        '
        Me.prgStep.Location = New System.Drawing.Point(12, 37)
        Me.prgStep.Maximum = 64
        Me.prgStep.Minimum = 1
        Me.prgStep.Name = "prgStep"
        Me.prgStep.Size = New System.Drawing.Size(296, 18)
        Me.prgStep.TabIndex = 8
        Me.prgStep.Value = 1
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.White
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(12, 61)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(158, 18)
        Me.lblStatus.TabIndex = 9
        Me.lblStatus.Text = "Label1"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'timCheckPort
        '
        Me.timCheckPort.Interval = 1000
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuTool, Me.menuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(328, 26)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menuTool
        '
        Me.menuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuSetting, Me.ToolStripSeparator1, Me.menuLog})
        Me.menuTool.Name = "menuTool"
        Me.menuTool.Size = New System.Drawing.Size(56, 22)
        Me.menuTool.Text = "Tool"
        '
        'menuSetting
        '
        Me.menuSetting.Name = "menuSetting"
        Me.menuSetting.Size = New System.Drawing.Size(148, 22)
        Me.menuSetting.Text = "Setting"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        'menuLog
        '
        Me.menuLog.CheckOnClick = True
        Me.menuLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menuLog.Name = "menuLog"
        Me.menuLog.Size = New System.Drawing.Size(148, 22)
        Me.menuLog.Text = "Communication logging"
        '
        'menuHelp
        '
        Me.menuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuHelpVersion})
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.Size = New System.Drawing.Size(56, 22)
        Me.menuHelp.Text = "Help"
        '
        'menuHelpVersion
        '
        Me.menuHelpVersion.Name = "menuHelpVersion"
        Me.menuHelpVersion.Size = New System.Drawing.Size(160, 22)
        Me.menuHelpVersion.Text = "Version information"
        '
        'txtLogDisp
        '
        Me.txtLogDisp.Location = New System.Drawing.Point(12, 92)
        Me.txtLogDisp.Multiline = True
        Me.txtLogDisp.Name = "txtLogDisp"
        Me.txtLogDisp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLogDisp.Size = New System.Drawing.Size(296, 239)
        Me.txtLogDisp.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(216, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Number of obtained data"
        '
        'lblDataKensuu
        '
        Me.lblDataKensuu.BackColor = System.Drawing.Color.White
        Me.lblDataKensuu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDataKensuu.Location = New System.Drawing.Point(275, 61)
        Me.lblDataKensuu.Name = "lblDataKensuu"
        Me.lblDataKensuu.Size = New System.Drawing.Size(33, 18)
        Me.lblDataKensuu.TabIndex = 13
        Me.lblDataKensuu.Text = "100"
        Me.lblDataKensuu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.NotifiMenu.Size = New System.Drawing.Size(101, 26)
        '
        'menuEnd
        '
        Me.menuEnd.Name = "menuEnd"
        Me.menuEnd.Size = New System.Drawing.Size(100, 22)
        Me.menuEnd.Text = "Quit"
        '
        'frmMainTakaya
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(328, 362)
        Me.Controls.Add(Me.staStrip)
        Me.Controls.Add(Me.lblDataKensuu)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLogDisp)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.prgStep)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMainTakaya"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rfid connection(for Takaya)"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.staStrip.ResumeLayout(False)
        Me.staStrip.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.NotifiMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComPort As System.IO.Ports.SerialPort
    Friend WithEvents staStrip As StatusStrip
    Friend WithEvents toolComPort As ToolStripStatusLabel
    Friend WithEvents prgStep As ProgressBar
    Friend WithEvents lblStatus As Label
    Friend WithEvents timCheckPort As Timer
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents txtLogDisp As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lblDataKensuu As Label
    Friend WithEvents menuHelp As ToolStripMenuItem
    Friend WithEvents menuHelpVersion As ToolStripMenuItem
    Friend WithEvents menuTool As ToolStripMenuItem
    Friend WithEvents menuSetting As ToolStripMenuItem
    Friend WithEvents Notify As NotifyIcon
    Friend WithEvents NotifiMenu As ContextMenuStrip
    Friend WithEvents menuEnd As ToolStripMenuItem
    Friend WithEvents menuLog As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
End Class
