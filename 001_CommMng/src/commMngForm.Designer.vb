<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class commMngForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(commMngForm))
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.CommMngMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EndToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlDebug = New System.Windows.Forms.Panel()
        Me.btnSetInterval = New System.Windows.Forms.Button()
        Me.CommInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnCommLogClear = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstCommOpenLog = New System.Windows.Forms.ListBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSystemEnd = New System.Windows.Forms.Button()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnwriteLogClear = New System.Windows.Forms.Button()
        Me.lstWriteLog = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblStatusCd = New System.Windows.Forms.Label()
        Me.btnLogClear = New System.Windows.Forms.Button()
        Me.lstReciveLog = New System.Windows.Forms.ListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblServerStatus = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblCommMode = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSmbg = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstClient = New System.Windows.Forms.ListBox()
        Me.CommMngMenu.SuspendLayout()
        Me.pnlDebug.SuspendLayout()
        CType(Me.CommInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.CommMngMenu
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "commMng"
        Me.NotifyIcon.Visible = True
        '
        'CommMngMenu
        '
        Me.CommMngMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EndToolStripMenuItem})
        Me.CommMngMenu.Name = "CommMngMenu"
        Me.CommMngMenu.Size = New System.Drawing.Size(96, 26)
        '
        'EndToolStripMenuItem
        '
        Me.EndToolStripMenuItem.Name = "EndToolStripMenuItem"
        Me.EndToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EndToolStripMenuItem.Text = "Quit"
        '
        'pnlDebug
        '
        Me.pnlDebug.BackColor = System.Drawing.Color.Gray
        Me.pnlDebug.Controls.Add(Me.btnSetInterval)
        Me.pnlDebug.Controls.Add(Me.CommInterval)
        Me.pnlDebug.Controls.Add(Me.Label10)
        Me.pnlDebug.Controls.Add(Me.btnCommLogClear)
        Me.pnlDebug.Controls.Add(Me.Label2)
        Me.pnlDebug.Controls.Add(Me.lstCommOpenLog)
        Me.pnlDebug.Controls.Add(Me.lblPort)
        Me.pnlDebug.Controls.Add(Me.Label1)
        Me.pnlDebug.Controls.Add(Me.Button9)
        Me.pnlDebug.Controls.Add(Me.Button8)
        Me.pnlDebug.Controls.Add(Me.Button7)
        Me.pnlDebug.Controls.Add(Me.Button3)
        Me.pnlDebug.Controls.Add(Me.btnSystemEnd)
        Me.pnlDebug.Controls.Add(Me.lblSerial)
        Me.pnlDebug.Controls.Add(Me.Label9)
        Me.pnlDebug.Controls.Add(Me.lblTarget)
        Me.pnlDebug.Controls.Add(Me.Label8)
        Me.pnlDebug.Controls.Add(Me.btnwriteLogClear)
        Me.pnlDebug.Controls.Add(Me.lstWriteLog)
        Me.pnlDebug.Controls.Add(Me.Label5)
        Me.pnlDebug.Controls.Add(Me.lblStatusCd)
        Me.pnlDebug.Controls.Add(Me.btnLogClear)
        Me.pnlDebug.Controls.Add(Me.lstReciveLog)
        Me.pnlDebug.Controls.Add(Me.Label7)
        Me.pnlDebug.Controls.Add(Me.lblServerStatus)
        Me.pnlDebug.Controls.Add(Me.Label6)
        Me.pnlDebug.Controls.Add(Me.lblCommMode)
        Me.pnlDebug.Controls.Add(Me.Label4)
        Me.pnlDebug.Controls.Add(Me.lblSmbg)
        Me.pnlDebug.Controls.Add(Me.Label3)
        Me.pnlDebug.Controls.Add(Me.lstClient)
        Me.pnlDebug.Controls.Add(Me.Button5)
        Me.pnlDebug.Controls.Add(Me.Button6)
        Me.pnlDebug.Controls.Add(Me.Button2)
        Me.pnlDebug.Controls.Add(Me.Button1)
        Me.pnlDebug.Controls.Add(Me.Button4)
        Me.pnlDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDebug.Location = New System.Drawing.Point(0, 0)
        Me.pnlDebug.Name = "pnlDebug"
        Me.pnlDebug.Size = New System.Drawing.Size(656, 562)
        Me.pnlDebug.TabIndex = 6
        '
        'btnSetInterval
        '
        Me.btnSetInterval.Location = New System.Drawing.Point(230, 134)
        Me.btnSetInterval.Name = "btnSetInterval"
        Me.btnSetInterval.Size = New System.Drawing.Size(181, 24)
        Me.btnSetInterval.TabIndex = 53
        Me.btnSetInterval.Text = "Save the monitoring interval"
        Me.btnSetInterval.UseVisualStyleBackColor = True
        '
        'CommInterval
        '
        Me.CommInterval.Location = New System.Drawing.Point(138, 138)
        Me.CommInterval.Maximum = New Decimal(New Integer() {600000, 0, 0, 0})
        Me.CommInterval.Minimum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.CommInterval.Name = "CommInterval"
        Me.CommInterval.Size = New System.Drawing.Size(78, 19)
        Me.CommInterval.TabIndex = 52
        Me.CommInterval.Value = New Decimal(New Integer() {10000, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(36, 140)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 37)
        Me.Label10.TabIndex = 51
        Me.Label10.Text = "Communication PG monitoring interval"
        '
        'btnCommLogClear
        '
        Me.btnCommLogClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnCommLogClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCommLogClear.ForeColor = System.Drawing.Color.White
        Me.btnCommLogClear.Location = New System.Drawing.Point(491, 162)
        Me.btnCommLogClear.Name = "btnCommLogClear"
        Me.btnCommLogClear.Size = New System.Drawing.Size(153, 29)
        Me.btnCommLogClear.TabIndex = 50
        Me.btnCommLogClear.Text = "Clear PG boot logging"
        Me.btnCommLogClear.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(36, 177)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 12)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "PG boot logging"
        '
        'lstCommOpenLog
        '
        Me.lstCommOpenLog.FormattingEnabled = True
        Me.lstCommOpenLog.ItemHeight = 12
        Me.lstCommOpenLog.Location = New System.Drawing.Point(38, 192)
        Me.lstCommOpenLog.Name = "lstCommOpenLog"
        Me.lstCommOpenLog.Size = New System.Drawing.Size(606, 76)
        Me.lstCommOpenLog.TabIndex = 48
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.ForeColor = System.Drawing.Color.White
        Me.lblPort.Location = New System.Drawing.Point(119, 19)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(38, 12)
        Me.lblPort.TabIndex = 47
        Me.lblPort.Text = "lblPort"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(19, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 12)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "My port:"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(485, 32)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(159, 27)
        Me.Button9.TabIndex = 45
        Me.Button9.Text = "Comm auto start and stop"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(485, 4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(159, 27)
        Me.Button8.TabIndex = 44
        Me.Button8.Text = "Comm auto start"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(3, 523)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 27)
        Me.Button7.TabIndex = 43
        Me.Button7.Text = "Write image (1830)"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(230, 12)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(113, 27)
        Me.Button6.TabIndex = 42
        Me.Button6.Text = "Delete all (1830)"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(230, 12)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(148, 27)
        Me.Button5.TabIndex = 41
        Me.Button5.Text = "Delete settings(1830)"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(230, 12)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(128, 27)
        Me.Button4.TabIndex = 40
        Me.Button4.Text = "Image deletion (1830)"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(231, 12)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(127, 27)
        Me.Button3.TabIndex = 39
        Me.Button3.Text = "Delete name(1830)"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(231, 12)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(147, 27)
        Me.Button2.TabIndex = 38
        Me.Button2.Text = "Clear (all meter common)"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(230, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(148, 27)
        Me.Button1.TabIndex = 37
        Me.Button1.Text = "Settings changed (TEST)"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnSystemEnd
        '
        Me.btnSystemEnd.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnSystemEnd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSystemEnd.ForeColor = System.Drawing.Color.White
        Me.btnSystemEnd.Location = New System.Drawing.Point(441, 511)
        Me.btnSystemEnd.Name = "btnSystemEnd"
        Me.btnSystemEnd.Size = New System.Drawing.Size(203, 39)
        Me.btnSystemEnd.TabIndex = 36
        Me.btnSystemEnd.Text = "Close Program"
        Me.btnSystemEnd.UseVisualStyleBackColor = False
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.ForeColor = System.Drawing.Color.White
        Me.lblSerial.Location = New System.Drawing.Point(542, 105)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(61, 12)
        Me.lblSerial.TabIndex = 35
        Me.lblSerial.Text = "XXXXXXXX"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(465, 105)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Serial number:"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.ForeColor = System.Drawing.Color.White
        Me.lblTarget.Location = New System.Drawing.Point(381, 105)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(50, 12)
        Me.lblTarget.TabIndex = 33
        Me.lblTarget.Text = "lblTarget"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(234, 105)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(145, 12)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Target communications PG:"
        '
        'btnwriteLogClear
        '
        Me.btnwriteLogClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnwriteLogClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnwriteLogClear.ForeColor = System.Drawing.Color.White
        Me.btnwriteLogClear.Location = New System.Drawing.Point(491, 274)
        Me.btnwriteLogClear.Name = "btnwriteLogClear"
        Me.btnwriteLogClear.Size = New System.Drawing.Size(153, 29)
        Me.btnwriteLogClear.TabIndex = 31
        Me.btnwriteLogClear.Text = "Clear send log"
        Me.btnwriteLogClear.UseVisualStyleBackColor = False
        '
        'lstWriteLog
        '
        Me.lstWriteLog.FormattingEnabled = True
        Me.lstWriteLog.ItemHeight = 12
        Me.lstWriteLog.Location = New System.Drawing.Point(38, 304)
        Me.lstWriteLog.Name = "lstWriteLog"
        Me.lstWriteLog.Size = New System.Drawing.Size(606, 76)
        Me.lstWriteLog.TabIndex = 30
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(35, 287)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 12)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Send data"
        '
        'lblStatusCd
        '
        Me.lblStatusCd.AutoSize = True
        Me.lblStatusCd.ForeColor = System.Drawing.Color.White
        Me.lblStatusCd.Location = New System.Drawing.Point(118, 59)
        Me.lblStatusCd.Name = "lblStatusCd"
        Me.lblStatusCd.Size = New System.Drawing.Size(38, 12)
        Me.lblStatusCd.TabIndex = 28
        Me.lblStatusCd.Text = "Label5"
        '
        'btnLogClear
        '
        Me.btnLogClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnLogClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogClear.ForeColor = System.Drawing.Color.White
        Me.btnLogClear.Location = New System.Drawing.Point(491, 386)
        Me.btnLogClear.Name = "btnLogClear"
        Me.btnLogClear.Size = New System.Drawing.Size(153, 29)
        Me.btnLogClear.TabIndex = 27
        Me.btnLogClear.Text = "Clear received log"
        Me.btnLogClear.UseVisualStyleBackColor = False
        '
        'lstReciveLog
        '
        Me.lstReciveLog.FormattingEnabled = True
        Me.lstReciveLog.ItemHeight = 12
        Me.lstReciveLog.Location = New System.Drawing.Point(38, 417)
        Me.lstReciveLog.Name = "lstReciveLog"
        Me.lstReciveLog.Size = New System.Drawing.Size(606, 76)
        Me.lstReciveLog.TabIndex = 26
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(36, 399)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 12)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Received data"
        '
        'lblServerStatus
        '
        Me.lblServerStatus.AutoSize = True
        Me.lblServerStatus.ForeColor = System.Drawing.Color.White
        Me.lblServerStatus.Location = New System.Drawing.Point(117, 47)
        Me.lblServerStatus.Name = "lblServerStatus"
        Me.lblServerStatus.Size = New System.Drawing.Size(83, 12)
        Me.lblServerStatus.TabIndex = 24
        Me.lblServerStatus.Text = "lblServerStatus"
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(19, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 43)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "The State of the communication management:"
        '
        'lblCommMode
        '
        Me.lblCommMode.AutoSize = True
        Me.lblCommMode.ForeColor = System.Drawing.Color.White
        Me.lblCommMode.Location = New System.Drawing.Point(118, 105)
        Me.lblCommMode.Name = "lblCommMode"
        Me.lblCommMode.Size = New System.Drawing.Size(114, 12)
        Me.lblCommMode.TabIndex = 22
        Me.lblCommMode.Text = "Serial communication"
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(36, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 47)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Meter communication method:"
        '
        'lblSmbg
        '
        Me.lblSmbg.AutoSize = True
        Me.lblSmbg.ForeColor = System.Drawing.Color.White
        Me.lblSmbg.Location = New System.Drawing.Point(19, 90)
        Me.lblSmbg.Name = "lblSmbg"
        Me.lblSmbg.Size = New System.Drawing.Size(126, 12)
        Me.lblSmbg.TabIndex = 20
        Me.lblSmbg.Text = "SMBG is not connected"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(228, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 12)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Connecting Comm"
        '
        'lstClient
        '
        Me.lstClient.FormattingEnabled = True
        Me.lstClient.ItemHeight = 12
        Me.lstClient.Location = New System.Drawing.Point(230, 62)
        Me.lstClient.Name = "lstClient"
        Me.lstClient.Size = New System.Drawing.Size(234, 40)
        Me.lstClient.TabIndex = 18
        '
        'commMngForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(656, 562)
        Me.Controls.Add(Me.pnlDebug)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "commMngForm"
        Me.ShowInTaskbar = False
        Me.Text = "Communication control"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.CommMngMenu.ResumeLayout(False)
        Me.pnlDebug.ResumeLayout(False)
        Me.pnlDebug.PerformLayout()
        CType(Me.CommInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents CommMngMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EndToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlDebug As System.Windows.Forms.Panel
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnwriteLogClear As System.Windows.Forms.Button
    Friend WithEvents lstWriteLog As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblStatusCd As System.Windows.Forms.Label
    Friend WithEvents btnLogClear As System.Windows.Forms.Button
    Friend WithEvents lstReciveLog As System.Windows.Forms.ListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblServerStatus As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblCommMode As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSmbg As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstClient As System.Windows.Forms.ListBox
    Friend WithEvents btnSystemEnd As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCommLogClear As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstCommOpenLog As System.Windows.Forms.ListBox
    Friend WithEvents btnSetInterval As System.Windows.Forms.Button
    Friend WithEvents CommInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label

End Class
