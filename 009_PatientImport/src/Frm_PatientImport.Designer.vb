Partial Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_PatientImport))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Cmd_TimerStop = New System.Windows.Forms.Button()
        Me.Cmd_TimerSet = New System.Windows.Forms.Button()
        Me.Txt_TimerInterval = New System.Windows.Forms.TextBox()
        Me.Lbl_Version = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Txt_Path = New System.Windows.Forms.TextBox()
        Me.Cmd_SelectFolder = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Cmd_Save = New System.Windows.Forms.Button()
        Me.Cmd_Execute = New System.Windows.Forms.Button()
        Me.Cmd_Close = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.EndToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EndToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Lst_Log = New System.Windows.Forms.ListBox()
        Me.Chk_TimerEventDisp = New System.Windows.Forms.CheckBox()
        Me.Lst_Err = New System.Windows.Forms.ListBox()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.btnDelPatient = New System.Windows.Forms.Button()
        Me.btnDelUser = New System.Windows.Forms.Button()
        Me.btnOptimization = New System.Windows.Forms.Button()
        Me.TimerOptimization = New System.Windows.Forms.Timer(Me.components)
        Me.chkRegistMode = New System.Windows.Forms.CheckBox()
        Me.chkNonDataPatientDelete = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLinkMode = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblKnjDbType = New System.Windows.Forms.Label()
        Me.lblDbType = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnReloadDBInfo = New System.Windows.Forms.Button()
        Me.txtErrorLog = New System.Windows.Forms.TextBox()
        Me.chkTempCheckOutput = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Cmd_TimerStop)
        Me.GroupBox1.Controls.Add(Me.Cmd_TimerSet)
        Me.GroupBox1.Controls.Add(Me.Txt_TimerInterval)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(444, 56)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Timer Interval"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(134, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Seconds"
        '
        'Cmd_TimerStop
        '
        Me.Cmd_TimerStop.Location = New System.Drawing.Point(374, 15)
        Me.Cmd_TimerStop.Name = "Cmd_TimerStop"
        Me.Cmd_TimerStop.Size = New System.Drawing.Size(60, 35)
        Me.Cmd_TimerStop.TabIndex = 2
        Me.Cmd_TimerStop.Text = "Stop"
        Me.Cmd_TimerStop.UseVisualStyleBackColor = True
        '
        'Cmd_TimerSet
        '
        Me.Cmd_TimerSet.Location = New System.Drawing.Point(308, 15)
        Me.Cmd_TimerSet.Name = "Cmd_TimerSet"
        Me.Cmd_TimerSet.Size = New System.Drawing.Size(60, 35)
        Me.Cmd_TimerSet.TabIndex = 1
        Me.Cmd_TimerSet.Text = "Start"
        Me.Cmd_TimerSet.UseVisualStyleBackColor = True
        '
        'Txt_TimerInterval
        '
        Me.Txt_TimerInterval.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Txt_TimerInterval.Location = New System.Drawing.Point(101, 19)
        Me.Txt_TimerInterval.MaxLength = 2
        Me.Txt_TimerInterval.Name = "Txt_TimerInterval"
        Me.Txt_TimerInterval.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Txt_TimerInterval.Size = New System.Drawing.Size(27, 23)
        Me.Txt_TimerInterval.TabIndex = 0
        '
        'Lbl_Version
        '
        Me.Lbl_Version.AutoSize = True
        Me.Lbl_Version.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Lbl_Version.Location = New System.Drawing.Point(407, 31)
        Me.Lbl_Version.Name = "Lbl_Version"
        Me.Lbl_Version.Size = New System.Drawing.Size(43, 12)
        Me.Lbl_Version.TabIndex = 1
        Me.Lbl_Version.Text = "Ver2.00"
        Me.Lbl_Version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Txt_Path)
        Me.GroupBox2.Controls.Add(Me.Cmd_SelectFolder)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 108)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(444, 48)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "To set the CSV"
        '
        'Txt_Path
        '
        Me.Txt_Path.Location = New System.Drawing.Point(64, 18)
        Me.Txt_Path.Name = "Txt_Path"
        Me.Txt_Path.Size = New System.Drawing.Size(345, 19)
        Me.Txt_Path.TabIndex = 3
        '
        'Cmd_SelectFolder
        '
        Me.Cmd_SelectFolder.Location = New System.Drawing.Point(413, 16)
        Me.Cmd_SelectFolder.Name = "Cmd_SelectFolder"
        Me.Cmd_SelectFolder.Size = New System.Drawing.Size(21, 21)
        Me.Cmd_SelectFolder.TabIndex = 4
        Me.Cmd_SelectFolder.Text = "..."
        Me.Cmd_SelectFolder.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Place:"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Cmd_Save
        '
        Me.Cmd_Save.Location = New System.Drawing.Point(12, 223)
        Me.Cmd_Save.Name = "Cmd_Save"
        Me.Cmd_Save.Size = New System.Drawing.Size(100, 35)
        Me.Cmd_Save.TabIndex = 4
        Me.Cmd_Save.Text = "Save"
        Me.Cmd_Save.UseVisualStyleBackColor = True
        '
        'Cmd_Execute
        '
        Me.Cmd_Execute.Location = New System.Drawing.Point(254, 223)
        Me.Cmd_Execute.Name = "Cmd_Execute"
        Me.Cmd_Execute.Size = New System.Drawing.Size(100, 35)
        Me.Cmd_Execute.TabIndex = 5
        Me.Cmd_Execute.Text = "Run"
        Me.Cmd_Execute.UseVisualStyleBackColor = True
        '
        'Cmd_Close
        '
        Me.Cmd_Close.Location = New System.Drawing.Point(355, 223)
        Me.Cmd_Close.Name = "Cmd_Close"
        Me.Cmd_Close.Size = New System.Drawing.Size(100, 35)
        Me.Cmd_Close.TabIndex = 6
        Me.Cmd_Close.Text = "Close"
        Me.Cmd_Close.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EndToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(467, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'EndToolStripMenuItem
        '
        Me.EndToolStripMenuItem.Name = "EndToolStripMenuItem"
        Me.EndToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.EndToolStripMenuItem.Text = "Quit"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Patients with CSV import"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EndToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(96, 26)
        '
        'EndToolStripMenuItem1
        '
        Me.EndToolStripMenuItem1.Name = "EndToolStripMenuItem1"
        Me.EndToolStripMenuItem1.Size = New System.Drawing.Size(95, 22)
        Me.EndToolStripMenuItem1.Text = "Quit"
        '
        'Lst_Log
        '
        Me.Lst_Log.FormattingEnabled = True
        Me.Lst_Log.ItemHeight = 12
        Me.Lst_Log.Location = New System.Drawing.Point(14, 478)
        Me.Lst_Log.Name = "Lst_Log"
        Me.Lst_Log.Size = New System.Drawing.Size(442, 232)
        Me.Lst_Log.TabIndex = 9
        '
        'Chk_TimerEventDisp
        '
        Me.Chk_TimerEventDisp.AutoSize = True
        Me.Chk_TimerEventDisp.Checked = True
        Me.Chk_TimerEventDisp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_TimerEventDisp.Location = New System.Drawing.Point(16, 716)
        Me.Chk_TimerEventDisp.Name = "Chk_TimerEventDisp"
        Me.Chk_TimerEventDisp.Size = New System.Drawing.Size(144, 16)
        Me.Chk_TimerEventDisp.TabIndex = 10
        Me.Chk_TimerEventDisp.Text = "タイマーログ表示/非表示"
        Me.Chk_TimerEventDisp.UseVisualStyleBackColor = True
        '
        'Lst_Err
        '
        Me.Lst_Err.FormattingEnabled = True
        Me.Lst_Err.ItemHeight = 12
        Me.Lst_Err.Location = New System.Drawing.Point(14, 546)
        Me.Lst_Err.Name = "Lst_Err"
        Me.Lst_Err.Size = New System.Drawing.Size(442, 112)
        Me.Lst_Err.TabIndex = 11
        '
        'Worker
        '
        Me.Worker.WorkerReportsProgress = True
        Me.Worker.WorkerSupportsCancellation = True
        '
        'btnDelPatient
        '
        Me.btnDelPatient.Location = New System.Drawing.Point(254, 265)
        Me.btnDelPatient.Name = "btnDelPatient"
        Me.btnDelPatient.Size = New System.Drawing.Size(100, 35)
        Me.btnDelPatient.TabIndex = 8
        Me.btnDelPatient.Text = "Delete patient information"
        Me.btnDelPatient.UseVisualStyleBackColor = True
        '
        'btnDelUser
        '
        Me.btnDelUser.Location = New System.Drawing.Point(355, 265)
        Me.btnDelUser.Name = "btnDelUser"
        Me.btnDelUser.Size = New System.Drawing.Size(100, 35)
        Me.btnDelUser.TabIndex = 9
        Me.btnDelUser.Text = "Delete HCP information"
        Me.btnDelUser.UseVisualStyleBackColor = True
        '
        'btnOptimization
        '
        Me.btnOptimization.Location = New System.Drawing.Point(12, 264)
        Me.btnOptimization.Name = "btnOptimization"
        Me.btnOptimization.Size = New System.Drawing.Size(100, 35)
        Me.btnOptimization.TabIndex = 7
        Me.btnOptimization.Text = "Optimize"
        Me.btnOptimization.UseVisualStyleBackColor = True
        '
        'TimerOptimization
        '
        Me.TimerOptimization.Interval = 60000
        '
        'chkRegistMode
        '
        Me.chkRegistMode.AutoSize = True
        Me.chkRegistMode.Checked = True
        Me.chkRegistMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRegistMode.Location = New System.Drawing.Point(13, 166)
        Me.chkRegistMode.Name = "chkRegistMode"
        Me.chkRegistMode.Size = New System.Drawing.Size(318, 16)
        Me.chkRegistMode.TabIndex = 3
        Me.chkRegistMode.Text = "If you do not reside in the main INF_PATIENT to add new"
        Me.chkRegistMode.UseVisualStyleBackColor = True
        '
        'chkNonDataPatientDelete
        '
        Me.chkNonDataPatientDelete.AutoSize = True
        Me.chkNonDataPatientDelete.Location = New System.Drawing.Point(13, 192)
        Me.chkNonDataPatientDelete.Name = "chkNonDataPatientDelete"
        Me.chkNonDataPatientDelete.Size = New System.Drawing.Size(387, 16)
        Me.chkNonDataPatientDelete.TabIndex = 12
        Me.chkNonDataPatientDelete.Text = "To remove information acquisition, unmeasured for discharged patients"
        Me.chkNonDataPatientDelete.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label1.Location = New System.Drawing.Point(200, 436)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "OmronLinkType:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLinkMode
        '
        Me.lblLinkMode.AutoSize = True
        Me.lblLinkMode.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblLinkMode.Location = New System.Drawing.Point(296, 436)
        Me.lblLinkMode.Name = "lblLinkMode"
        Me.lblLinkMode.Size = New System.Drawing.Size(23, 12)
        Me.lblLinkMode.TabIndex = 14
        Me.lblLinkMode.Text = "---"
        Me.lblLinkMode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label4.Location = New System.Drawing.Point(12, 459)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 12)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "患者属性連携DBType:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblKnjDbType
        '
        Me.lblKnjDbType.AutoSize = True
        Me.lblKnjDbType.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblKnjDbType.Location = New System.Drawing.Point(136, 459)
        Me.lblKnjDbType.Name = "lblKnjDbType"
        Me.lblKnjDbType.Size = New System.Drawing.Size(41, 12)
        Me.lblKnjDbType.TabIndex = 16
        Me.lblKnjDbType.Text = "------"
        Me.lblKnjDbType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDbType
        '
        Me.lblDbType.AutoSize = True
        Me.lblDbType.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblDbType.Location = New System.Drawing.Point(136, 436)
        Me.lblDbType.Name = "lblDbType"
        Me.lblDbType.Size = New System.Drawing.Size(41, 12)
        Me.lblDbType.TabIndex = 18
        Me.lblDbType.Text = "------"
        Me.lblDbType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label6.Location = New System.Drawing.Point(12, 436)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(115, 12)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "SMBGViewerDBType:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnReloadDBInfo
        '
        Me.btnReloadDBInfo.Location = New System.Drawing.Point(355, 436)
        Me.btnReloadDBInfo.Name = "btnReloadDBInfo"
        Me.btnReloadDBInfo.Size = New System.Drawing.Size(100, 35)
        Me.btnReloadDBInfo.TabIndex = 19
        Me.btnReloadDBInfo.Text = "ReloadDBInfo"
        Me.btnReloadDBInfo.UseVisualStyleBackColor = True
        '
        'txtErrorLog
        '
        Me.txtErrorLog.Location = New System.Drawing.Point(13, 340)
        Me.txtErrorLog.Multiline = True
        Me.txtErrorLog.Name = "txtErrorLog"
        Me.txtErrorLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtErrorLog.Size = New System.Drawing.Size(442, 90)
        Me.txtErrorLog.TabIndex = 20
        '
        'chkTempCheckOutput
        '
        Me.chkTempCheckOutput.AutoSize = True
        Me.chkTempCheckOutput.Location = New System.Drawing.Point(14, 315)
        Me.chkTempCheckOutput.Name = "chkTempCheckOutput"
        Me.chkTempCheckOutput.Size = New System.Drawing.Size(130, 16)
        Me.chkTempCheckOutput.TabIndex = 21
        Me.chkTempCheckOutput.Text = "調査用ログを出力する"
        Me.chkTempCheckOutput.UseVisualStyleBackColor = True
        '
        'Frm_PatientImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 307)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkTempCheckOutput)
        Me.Controls.Add(Me.txtErrorLog)
        Me.Controls.Add(Me.btnReloadDBInfo)
        Me.Controls.Add(Me.lblDbType)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblKnjDbType)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblLinkMode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkNonDataPatientDelete)
        Me.Controls.Add(Me.chkRegistMode)
        Me.Controls.Add(Me.btnOptimization)
        Me.Controls.Add(Me.btnDelPatient)
        Me.Controls.Add(Me.btnDelUser)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Lbl_Version)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Cmd_Save)
        Me.Controls.Add(Me.Lst_Err)
        Me.Controls.Add(Me.Cmd_Execute)
        Me.Controls.Add(Me.Chk_TimerEventDisp)
        Me.Controls.Add(Me.Cmd_Close)
        Me.Controls.Add(Me.Lst_Log)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_PatientImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bulk import by CSV patients attribute data"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Cmd_TimerStop As System.Windows.Forms.Button
    Friend WithEvents Cmd_TimerSet As System.Windows.Forms.Button
    Friend WithEvents Txt_TimerInterval As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Version As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_Path As System.Windows.Forms.TextBox
    Friend WithEvents Cmd_SelectFolder As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Cmd_Save As System.Windows.Forms.Button
    Friend WithEvents Cmd_Execute As System.Windows.Forms.Button
    Friend WithEvents Cmd_Close As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
