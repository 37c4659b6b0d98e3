<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainGL2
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainGL2))
        Me.menuHelpVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.timInventory = New System.Windows.Forms.Timer(Me.components)
        Me.lblDataKensuu = New System.Windows.Forms.Label()
        Me.menuEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.prgStep = New System.Windows.Forms.ProgressBar()
        Me.NotifiMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Notify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.toolComPort = New System.Windows.Forms.ToolStripStatusLabel()
        Me.staStrip = New System.Windows.Forms.StatusStrip()
        Me.ComPort = New System.IO.Ports.SerialPort(Me.components)
        Me.txtLogDisp = New System.Windows.Forms.TextBox()
        Me.timCheckPort = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.NotifiMenu.SuspendLayout()
        Me.staStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuHelpVersion
        '
        Me.menuHelpVersion.Name = "menuHelpVersion"
        Me.menuHelpVersion.Size = New System.Drawing.Size(143, 22)
        Me.menuHelpVersion.Text = "Version information"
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(137, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'menuSetting
        '
        Me.menuSetting.Name = "menuSetting"
        Me.menuSetting.Size = New System.Drawing.Size(140, 22)
        Me.menuSetting.Text = "Setting"
        '
        'menuTool
        '
        Me.menuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuSetting, Me.ToolStripSeparator1, Me.menuLog})
        Me.menuTool.Name = "menuTool"
        Me.menuTool.Size = New System.Drawing.Size(48, 20)
        Me.menuTool.Text = "Tool"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuTool, Me.menuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(328, 24)
        Me.MenuStrip1.TabIndex = 25
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menuHelp
        '
        Me.menuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuHelpVersion})
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.Size = New System.Drawing.Size(48, 20)
        Me.menuHelp.Text = "Help"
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
        Me.lblDataKensuu.TabIndex = 24
        Me.lblDataKensuu.Text = "100"
        Me.lblDataKensuu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'menuEnd
        '
        Me.menuEnd.Name = "menuEnd"
        Me.menuEnd.Size = New System.Drawing.Size(98, 22)
        Me.menuEnd.Text = "Quit"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(216, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Number of obtained data"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.White
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(12, 64)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(158, 18)
        Me.lblStatus.TabIndex = 22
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
        Me.prgStep.TabIndex = 21
        Me.prgStep.Value = 1
        '
        'NotifiMenu
        '
        Me.NotifiMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuEnd})
        Me.NotifiMenu.Name = "NotifiMenu"
        Me.NotifiMenu.Size = New System.Drawing.Size(99, 26)
        '
        'Notify
        '
        Me.Notify.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.Notify.ContextMenuStrip = Me.NotifiMenu
        Me.Notify.Icon = CType(resources.GetObject("Notify.Icon"), System.Drawing.Icon)
        Me.Notify.Text = "Rfid connection"
        Me.Notify.Visible = True
        '
        'toolComPort
        '
        Me.toolComPort.AutoSize = False
        Me.toolComPort.Name = "toolComPort"
        Me.toolComPort.Size = New System.Drawing.Size(150, 18)
        Me.toolComPort.Text = "Reader:"
        Me.toolComPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'staStrip
        '
        Me.staStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolComPort})
        Me.staStrip.Location = New System.Drawing.Point(0, 339)
        Me.staStrip.Name = "staStrip"
        Me.staStrip.Size = New System.Drawing.Size(328, 23)
        Me.staStrip.SizingGrip = False
        Me.staStrip.TabIndex = 19
        Me.staStrip.Text = "staStrip"
        '
        'ComPort
        '
        Me.ComPort.BaudRate = 115200
        '
        'txtLogDisp
        '
        Me.txtLogDisp.Location = New System.Drawing.Point(12, 92)
        Me.txtLogDisp.Multiline = True
        Me.txtLogDisp.Name = "txtLogDisp"
        Me.txtLogDisp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLogDisp.Size = New System.Drawing.Size(296, 239)
        Me.txtLogDisp.TabIndex = 20
        '
        'timCheckPort
        '
        Me.timCheckPort.Interval = 3000
        '
        'frmMainGL2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(328, 362)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lblDataKensuu)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.prgStep)
        Me.Controls.Add(Me.staStrip)
        Me.Controls.Add(Me.txtLogDisp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMainGL2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rfid connection(XR05-U-TI-2)"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.NotifiMenu.ResumeLayout(False)
        Me.staStrip.ResumeLayout(False)
        Me.staStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents menuHelpVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents menuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timInventory As System.Windows.Forms.Timer
    Friend WithEvents lblDataKensuu As System.Windows.Forms.Label
    Friend WithEvents menuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents prgStep As System.Windows.Forms.ProgressBar
    Friend WithEvents NotifiMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Notify As System.Windows.Forms.NotifyIcon
    Friend WithEvents toolComPort As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents staStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ComPort As System.IO.Ports.SerialPort
    Friend WithEvents txtLogDisp As TextBox
    Friend WithEvents timCheckPort As Timer
End Class
