<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubMeterList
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubMeterList))
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.cmbByoto = New System.Windows.Forms.ComboBox()
        Me.btnClear = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Label()
        Me.txtMachineName = New System.Windows.Forms.TextBox()
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.lblPatientId = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.lblDataCount2 = New System.Windows.Forms.Label()
        Me.lblDataCount = New System.Windows.Forms.Label()
        Me.dgMeterList = New System.Windows.Forms.DataGridView()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblMasterUserUpDate = New System.Windows.Forms.Label()
        Me.LblMasterPatientUpDate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnPrint = New System.Windows.Forms.Label()
        Me.colMTByotoID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTByotoName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTMachineName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTSerialNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTEntryDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTUserUpDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTPatientUpDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMTUpdStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMonthCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grpSearch.SuspendLayout()
        CType(Me.dgMeterList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.cmbByoto)
        Me.grpSearch.Controls.Add(Me.btnClear)
        Me.grpSearch.Controls.Add(Me.btnSearch)
        Me.grpSearch.Controls.Add(Me.txtMachineName)
        Me.grpSearch.Controls.Add(Me.lblSerialNo)
        Me.grpSearch.Controls.Add(Me.lblPatientId)
        Me.grpSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpSearch.ForeColor = System.Drawing.Color.White
        Me.grpSearch.Location = New System.Drawing.Point(17, 13)
        Me.grpSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Size = New System.Drawing.Size(762, 107)
        Me.grpSearch.TabIndex = 1
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Meter search"
        '
        'cmbByoto
        '
        Me.cmbByoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbByoto.FormattingEnabled = True
        Me.cmbByoto.Location = New System.Drawing.Point(108, 25)
        Me.cmbByoto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbByoto.Name = "cmbByoto"
        Me.cmbByoto.Size = New System.Drawing.Size(287, 28)
        Me.cmbByoto.TabIndex = 26
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(597, 35)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
        Me.btnSearch.Location = New System.Drawing.Point(455, 35)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(123, 38)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMachineName
        '
        Me.txtMachineName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMachineName.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMachineName.Location = New System.Drawing.Point(108, 62)
        Me.txtMachineName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtMachineName.MaxLength = 13
        Me.txtMachineName.Name = "txtMachineName"
        Me.txtMachineName.Size = New System.Drawing.Size(287, 27)
        Me.txtMachineName.TabIndex = 1
        '
        'lblSerialNo
        '
        Me.lblSerialNo.AutoSize = True
        Me.lblSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNo.ForeColor = System.Drawing.Color.White
        Me.lblSerialNo.Location = New System.Drawing.Point(19, 65)
        Me.lblSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.Size = New System.Drawing.Size(46, 20)
        Me.lblSerialNo.TabIndex = 23
        Me.lblSerialNo.Text = "Meter"
        '
        'lblPatientId
        '
        Me.lblPatientId.AutoSize = True
        Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientId.ForeColor = System.Drawing.Color.White
        Me.lblPatientId.Location = New System.Drawing.Point(20, 30)
        Me.lblPatientId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientId.Name = "lblPatientId"
        Me.lblPatientId.Size = New System.Drawing.Size(42, 20)
        Me.lblPatientId.TabIndex = 25
        Me.lblPatientId.Text = "Ward"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(1120, 18)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 38)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDataCount2
        '
        Me.lblDataCount2.AutoSize = True
        Me.lblDataCount2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount2.ForeColor = System.Drawing.Color.White
        Me.lblDataCount2.Location = New System.Drawing.Point(171, 127)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(27, 20)
        Me.lblDataCount2.TabIndex = 28
        Me.lblDataCount2.Text = "---"
        '
        'lblDataCount
        '
        Me.lblDataCount.AutoSize = True
        Me.lblDataCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount.ForeColor = System.Drawing.Color.White
        Me.lblDataCount.Location = New System.Drawing.Point(15, 127)
        Me.lblDataCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.Size = New System.Drawing.Size(155, 20)
        Me.lblDataCount.TabIndex = 27
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'dgMeterList
        '
        Me.dgMeterList.AllowUserToAddRows = False
        Me.dgMeterList.AllowUserToDeleteRows = False
        Me.dgMeterList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgMeterList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgMeterList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMeterList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colMTByotoID, Me.colMTByotoName, Me.colMTMachineName, Me.colMTSerialNo, Me.colMTEntryDate, Me.colMTUserUpDate, Me.colMTPatientUpDate, Me.colMTUpdStatus, Me.colMonthCount})
        Me.dgMeterList.Location = New System.Drawing.Point(17, 155)
        Me.dgMeterList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgMeterList.MultiSelect = False
        Me.dgMeterList.Name = "dgMeterList"
        Me.dgMeterList.ReadOnly = True
        Me.dgMeterList.RowHeadersVisible = False
        Me.dgMeterList.RowHeadersWidth = 30
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgMeterList.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgMeterList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgMeterList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgMeterList.RowTemplate.Height = 21
        Me.dgMeterList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgMeterList.Size = New System.Drawing.Size(1230, 509)
        Me.dgMeterList.TabIndex = 26
        '
        'btnCloseDummy
        '
        Me.btnCloseDummy.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCloseDummy.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCloseDummy.ForeColor = System.Drawing.Color.Black
        Me.btnCloseDummy.Location = New System.Drawing.Point(0, -100)
        Me.btnCloseDummy.Margin = New System.Windows.Forms.Padding(5)
        Me.btnCloseDummy.Name = "btnCloseDummy"
        Me.btnCloseDummy.Size = New System.Drawing.Size(111, 43)
        Me.btnCloseDummy.TabIndex = 100
        Me.btnCloseDummy.TabStop = False
        Me.btnCloseDummy.Text = "Close"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(817, 80)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 20)
        Me.Label1.TabIndex = 101
        Me.Label1.Text = "HCP master update date/time:"
        '
        'LblMasterUserUpDate
        '
        Me.LblMasterUserUpDate.AutoSize = True
        Me.LblMasterUserUpDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMasterUserUpDate.ForeColor = System.Drawing.Color.White
        Me.LblMasterUserUpDate.Location = New System.Drawing.Point(1040, 78)
        Me.LblMasterUserUpDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMasterUserUpDate.Name = "LblMasterUserUpDate"
        Me.LblMasterUserUpDate.Size = New System.Drawing.Size(158, 20)
        Me.LblMasterUserUpDate.TabIndex = 102
        Me.LblMasterUserUpDate.Text = "yyyy/mm/dd hh:mm:ss"
        '
        'LblMasterPatientUpDate
        '
        Me.LblMasterPatientUpDate.AutoSize = True
        Me.LblMasterPatientUpDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMasterPatientUpDate.ForeColor = System.Drawing.Color.White
        Me.LblMasterPatientUpDate.Location = New System.Drawing.Point(1040, 107)
        Me.LblMasterPatientUpDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMasterPatientUpDate.Name = "LblMasterPatientUpDate"
        Me.LblMasterPatientUpDate.Size = New System.Drawing.Size(158, 20)
        Me.LblMasterPatientUpDate.TabIndex = 104
        Me.LblMasterPatientUpDate.Text = "yyyy/mm/dd hh:mm:ss"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(817, 109)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(225, 20)
        Me.Label3.TabIndex = 103
        Me.Label3.Text = "Patient master update date/time:"
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.Transparent
        Me.btnPrint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Image = My.Resources.Resources.btnNormal
        Me.btnPrint.Location = New System.Drawing.Point(980, 18)
        Me.btnPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(123, 38)
        Me.btnPrint.TabIndex = 105
        Me.btnPrint.Text = "Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'colMTByotoID
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTByotoID.DefaultCellStyle = DataGridViewCellStyle3
        Me.colMTByotoID.HeaderText = "Ward ID"
        Me.colMTByotoID.Name = "colMTByotoID"
        Me.colMTByotoID.ReadOnly = True
        Me.colMTByotoID.Visible = False
        '
        'colMTByotoName
        '
        Me.colMTByotoName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTByotoName.DefaultCellStyle = DataGridViewCellStyle4
        Me.colMTByotoName.FillWeight = 10.0!
        Me.colMTByotoName.HeaderText = "Ward"
        Me.colMTByotoName.Name = "colMTByotoName"
        Me.colMTByotoName.ReadOnly = True
        '
        'colMTMachineName
        '
        Me.colMTMachineName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTMachineName.DefaultCellStyle = DataGridViewCellStyle5
        Me.colMTMachineName.FillWeight = 10.0!
        Me.colMTMachineName.HeaderText = "Meter"
        Me.colMTMachineName.Name = "colMTMachineName"
        Me.colMTMachineName.ReadOnly = True
        '
        'colMTSerialNo
        '
        Me.colMTSerialNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTSerialNo.DefaultCellStyle = DataGridViewCellStyle6
        Me.colMTSerialNo.FillWeight = 9.0!
        Me.colMTSerialNo.HeaderText = "Serial number"
        Me.colMTSerialNo.Name = "colMTSerialNo"
        Me.colMTSerialNo.ReadOnly = True
        '
        'colMTEntryDate
        '
        Me.colMTEntryDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTEntryDate.DefaultCellStyle = DataGridViewCellStyle7
        Me.colMTEntryDate.FillWeight = 9.0!
        Me.colMTEntryDate.HeaderText = "Ward information registry  date/time"
        Me.colMTEntryDate.Name = "colMTEntryDate"
        Me.colMTEntryDate.ReadOnly = True
        '
        'colMTUserUpDate
        '
        Me.colMTUserUpDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTUserUpDate.DefaultCellStyle = DataGridViewCellStyle8
        Me.colMTUserUpDate.FillWeight = 9.0!
        Me.colMTUserUpDate.HeaderText = "HCP update date/time"
        Me.colMTUserUpDate.Name = "colMTUserUpDate"
        Me.colMTUserUpDate.ReadOnly = True
        '
        'colMTPatientUpDate
        '
        Me.colMTPatientUpDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTPatientUpDate.DefaultCellStyle = DataGridViewCellStyle9
        Me.colMTPatientUpDate.FillWeight = 9.0!
        Me.colMTPatientUpDate.HeaderText = "Patient update date/time"
        Me.colMTPatientUpDate.Name = "colMTPatientUpDate"
        Me.colMTPatientUpDate.ReadOnly = True
        '
        'colMTUpdStatus
        '
        Me.colMTUpdStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMTUpdStatus.DefaultCellStyle = DataGridViewCellStyle10
        Me.colMTUpdStatus.FillWeight = 6.0!
        Me.colMTUpdStatus.HeaderText = "Meter update"
        Me.colMTUpdStatus.Name = "colMTUpdStatus"
        Me.colMTUpdStatus.ReadOnly = True
        '
        'colMonthCount
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.colMonthCount.DefaultCellStyle = DataGridViewCellStyle11
        Me.colMonthCount.HeaderText = "No. of data (a month)"
        Me.colMonthCount.Name = "colMonthCount"
        Me.colMonthCount.ReadOnly = True
        Me.colMonthCount.ToolTipText = "No. of meas. during the past one month"
        '
        'FormSubMeterList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.LblMasterPatientUpDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LblMasterUserUpDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.lblDataCount2)
        Me.Controls.Add(Me.dgMeterList)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.lblDataCount)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSubMeterList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meter list"
        Me.TopMost = True
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        CType(Me.dgMeterList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Label
    Friend WithEvents txtMachineName As System.Windows.Forms.TextBox
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents dgMeterList As System.Windows.Forms.DataGridView
    Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblMasterUserUpDate As System.Windows.Forms.Label
    Friend WithEvents LblMasterPatientUpDate As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbByoto As System.Windows.Forms.ComboBox
    Friend WithEvents btnPrint As System.Windows.Forms.Label
    Friend WithEvents colMTByotoID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTByotoName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTMachineName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTSerialNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTEntryDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTUserUpDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTPatientUpDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMTUpdStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMonthCount As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
