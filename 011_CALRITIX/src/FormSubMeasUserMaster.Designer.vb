<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubMeasUserMaster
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
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubMeasUserMaster))
        Me.grpMaster = New System.Windows.Forms.GroupBox()
        Me.LblMsgKarteDB = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Label()
        Me.dtpLastAccessTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpLastAccessDate = New System.Windows.Forms.DateTimePicker()
        Me.cmbUserType = New System.Windows.Forms.ComboBox()
        Me.btnClear = New System.Windows.Forms.Label()
        Me.txtMeasUserName = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Label()
        Me.lblLastAccessDate = New System.Windows.Forms.Label()
        Me.lblUserType = New System.Windows.Forms.Label()
        Me.lblMeasUserName = New System.Windows.Forms.Label()
        Me.txtMeasUserId = New System.Windows.Forms.TextBox()
        Me.lblMeasUserKanaName = New System.Windows.Forms.Label()
        Me.lblMeasUserId = New System.Windows.Forms.Label()
        Me.dgMeasUserList = New System.Windows.Forms.DataGridView()
        Me.colUserId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUserType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastAccessDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUpdateDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        Me.lblDataCount2 = New System.Windows.Forms.Label()
        Me.lblDataCount = New System.Windows.Forms.Label()
        Me.btnImport = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Label()
        Me.DataGridViewButtonColumn1 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.grpMaster.SuspendLayout()
        CType(Me.dgMeasUserList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMaster
        '
        Me.grpMaster.Controls.Add(Me.LblMsgKarteDB)
        Me.grpMaster.Controls.Add(Me.btnDelete)
        Me.grpMaster.Controls.Add(Me.dtpLastAccessTime)
        Me.grpMaster.Controls.Add(Me.dtpLastAccessDate)
        Me.grpMaster.Controls.Add(Me.cmbUserType)
        Me.grpMaster.Controls.Add(Me.btnClear)
        Me.grpMaster.Controls.Add(Me.txtMeasUserName)
        Me.grpMaster.Controls.Add(Me.btnSave)
        Me.grpMaster.Controls.Add(Me.lblLastAccessDate)
        Me.grpMaster.Controls.Add(Me.lblUserType)
        Me.grpMaster.Controls.Add(Me.lblMeasUserName)
        Me.grpMaster.Controls.Add(Me.txtMeasUserId)
        Me.grpMaster.Controls.Add(Me.lblMeasUserKanaName)
        Me.grpMaster.Controls.Add(Me.lblMeasUserId)
        Me.grpMaster.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpMaster.ForeColor = System.Drawing.Color.White
        Me.grpMaster.Location = New System.Drawing.Point(17, 11)
        Me.grpMaster.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpMaster.Name = "grpMaster"
        Me.grpMaster.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpMaster.Size = New System.Drawing.Size(1090, 146)
        Me.grpMaster.TabIndex = 0
        Me.grpMaster.TabStop = False
        Me.grpMaster.Text = "Edit HCP information"
        '
        'LblMsgKarteDB
        '
        Me.LblMsgKarteDB.AutoSize = True
        Me.LblMsgKarteDB.ForeColor = System.Drawing.Color.Aqua
        Me.LblMsgKarteDB.Location = New System.Drawing.Point(355, 33)
        Me.LblMsgKarteDB.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMsgKarteDB.Name = "LblMsgKarteDB"
        Me.LblMsgKarteDB.Size = New System.Drawing.Size(305, 20)
        Me.LblMsgKarteDB.TabIndex = 27
        Me.LblMsgKarteDB.Text = "*Select user information from EHR-linked DB.  "
        Me.LblMsgKarteDB.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.Transparent
        Me.btnDelete.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.Image = My.Resources.Resources.btnNormal
        Me.btnDelete.Location = New System.Drawing.Point(932, 28)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(123, 38)
        Me.btnDelete.TabIndex = 12
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpLastAccessTime
        '
        Me.dtpLastAccessTime.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpLastAccessTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpLastAccessTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpLastAccessTime.Location = New System.Drawing.Point(617, 101)
        Me.dtpLastAccessTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpLastAccessTime.Name = "dtpLastAccessTime"
        Me.dtpLastAccessTime.ShowUpDown = True
        Me.dtpLastAccessTime.Size = New System.Drawing.Size(107, 27)
        Me.dtpLastAccessTime.TabIndex = 5
        '
        'dtpLastAccessDate
        '
        Me.dtpLastAccessDate.CustomFormat = "yyyy/MM/dd"
        Me.dtpLastAccessDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpLastAccessDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLastAccessDate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpLastAccessDate.Location = New System.Drawing.Point(484, 101)
        Me.dtpLastAccessDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpLastAccessDate.Name = "dtpLastAccessDate"
        Me.dtpLastAccessDate.Size = New System.Drawing.Size(130, 27)
        Me.dtpLastAccessDate.TabIndex = 4
        '
        'cmbUserType
        '
        Me.cmbUserType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbUserType.FormattingEnabled = True
        Me.cmbUserType.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbUserType.Location = New System.Drawing.Point(118, 101)
        Me.cmbUserType.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbUserType.Name = "cmbUserType"
        Me.cmbUserType.Size = New System.Drawing.Size(185, 28)
        Me.cmbUserType.TabIndex = 3
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(932, 77)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMeasUserName
        '
        Me.txtMeasUserName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMeasUserName.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMeasUserName.Location = New System.Drawing.Point(118, 62)
        Me.txtMeasUserName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtMeasUserName.MaxLength = 50
        Me.txtMeasUserName.Name = "txtMeasUserName"
        Me.txtMeasUserName.Size = New System.Drawing.Size(366, 27)
        Me.txtMeasUserName.TabIndex = 2
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.Transparent
        Me.btnSave.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Image = My.Resources.Resources.btnNormal
        Me.btnSave.Location = New System.Drawing.Point(784, 28)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(123, 38)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLastAccessDate
        '
        Me.lblLastAccessDate.AutoSize = True
        Me.lblLastAccessDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLastAccessDate.ForeColor = System.Drawing.Color.White
        Me.lblLastAccessDate.Location = New System.Drawing.Point(392, 105)
        Me.lblLastAccessDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastAccessDate.Name = "lblLastAccessDate"
        Me.lblLastAccessDate.Size = New System.Drawing.Size(84, 20)
        Me.lblLastAccessDate.TabIndex = 26
        Me.lblLastAccessDate.Text = "Last update"
        '
        'lblUserType
        '
        Me.lblUserType.AutoSize = True
        Me.lblUserType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserType.ForeColor = System.Drawing.Color.White
        Me.lblUserType.Location = New System.Drawing.Point(20, 105)
        Me.lblUserType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserType.Name = "lblUserType"
        Me.lblUserType.Size = New System.Drawing.Size(99, 20)
        Me.lblUserType.TabIndex = 25
        Me.lblUserType.Text = "Staff category"
        '
        'lblMeasUserName
        '
        Me.lblMeasUserName.AutoSize = True
        Me.lblMeasUserName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasUserName.ForeColor = System.Drawing.Color.White
        Me.lblMeasUserName.Location = New System.Drawing.Point(20, 67)
        Me.lblMeasUserName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMeasUserName.Name = "lblMeasUserName"
        Me.lblMeasUserName.Size = New System.Drawing.Size(76, 20)
        Me.lblMeasUserName.TabIndex = 24
        Me.lblMeasUserName.Text = "HCP name"
        '
        'txtMeasUserId
        '
        Me.txtMeasUserId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMeasUserId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMeasUserId.Location = New System.Drawing.Point(118, 28)
        Me.txtMeasUserId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtMeasUserId.MaxLength = 15
        Me.txtMeasUserId.Name = "txtMeasUserId"
        Me.txtMeasUserId.Size = New System.Drawing.Size(230, 27)
        Me.txtMeasUserId.TabIndex = 0
        '
        'lblMeasUserKanaName
        '
        Me.lblMeasUserKanaName.AutoSize = True
        Me.lblMeasUserKanaName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasUserKanaName.ForeColor = System.Drawing.Color.White
        Me.lblMeasUserKanaName.Location = New System.Drawing.Point(20, 67)
        Me.lblMeasUserKanaName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMeasUserKanaName.Name = "lblMeasUserKanaName"
        Me.lblMeasUserKanaName.Size = New System.Drawing.Size(0, 20)
        Me.lblMeasUserKanaName.TabIndex = 20
        '
        'lblMeasUserId
        '
        Me.lblMeasUserId.AutoSize = True
        Me.lblMeasUserId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasUserId.ForeColor = System.Drawing.Color.White
        Me.lblMeasUserId.Location = New System.Drawing.Point(20, 33)
        Me.lblMeasUserId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMeasUserId.Name = "lblMeasUserId"
        Me.lblMeasUserId.Size = New System.Drawing.Size(55, 20)
        Me.lblMeasUserId.TabIndex = 22
        Me.lblMeasUserId.Text = "HCP ID"
        '
        'dgMeasUserList
        '
        Me.dgMeasUserList.AllowUserToAddRows = False
        Me.dgMeasUserList.AllowUserToResizeRows = False
        Me.dgMeasUserList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgMeasUserList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.dgMeasUserList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMeasUserList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUserId, Me.colUserName, Me.colUserType, Me.colLastAccessDateTime, Me.colUpdateDate, Me.colDelete})
        Me.dgMeasUserList.Location = New System.Drawing.Point(17, 190)
        Me.dgMeasUserList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgMeasUserList.MultiSelect = False
        Me.dgMeasUserList.Name = "dgMeasUserList"
        Me.dgMeasUserList.RowHeadersVisible = False
        DataGridViewCellStyle5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgMeasUserList.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgMeasUserList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgMeasUserList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgMeasUserList.RowTemplate.Height = 21
        Me.dgMeasUserList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgMeasUserList.Size = New System.Drawing.Size(1232, 435)
        Me.dgMeasUserList.TabIndex = 3
        '
        'colUserId
        '
        Me.colUserId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        Me.colUserId.DefaultCellStyle = DataGridViewCellStyle6
        Me.colUserId.FillWeight = 35.66667!
        Me.colUserId.HeaderText = "HCP ID"
        Me.colUserId.Name = "colUserId"
        Me.colUserId.ReadOnly = True
        '
        'colUserName
        '
        Me.colUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        Me.colUserName.DefaultCellStyle = DataGridViewCellStyle7
        Me.colUserName.FillWeight = 37.50781!
        Me.colUserName.HeaderText = "HCP name"
        Me.colUserName.Name = "colUserName"
        Me.colUserName.ReadOnly = True
        '
        'colUserType
        '
        Me.colUserType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        Me.colUserType.DefaultCellStyle = DataGridViewCellStyle8
        Me.colUserType.FillWeight = 18.00326!
        Me.colUserType.HeaderText = "Staff category"
        Me.colUserType.Name = "colUserType"
        Me.colUserType.ReadOnly = True
        '
        'colLastAccessDateTime
        '
        Me.colLastAccessDateTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.Black
        Me.colLastAccessDateTime.DefaultCellStyle = DataGridViewCellStyle9
        Me.colLastAccessDateTime.FillWeight = 39.14618!
        Me.colLastAccessDateTime.HeaderText = "Last update"
        Me.colLastAccessDateTime.Name = "colLastAccessDateTime"
        Me.colLastAccessDateTime.ReadOnly = True
        '
        'colUpdateDate
        '
        Me.colUpdateDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.ForeColor = System.Drawing.Color.Black
        Me.colUpdateDate.DefaultCellStyle = DataGridViewCellStyle10
        Me.colUpdateDate.FillWeight = 21.50356!
        Me.colUpdateDate.HeaderText = "Update date"
        Me.colUpdateDate.Name = "colUpdateDate"
        Me.colUpdateDate.ReadOnly = True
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
        'btnCloseDummy
        '
        Me.btnCloseDummy.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCloseDummy.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCloseDummy.ForeColor = System.Drawing.Color.Black
        Me.btnCloseDummy.Location = New System.Drawing.Point(0, -100)
        Me.btnCloseDummy.Margin = New System.Windows.Forms.Padding(5)
        Me.btnCloseDummy.Name = "btnCloseDummy"
        Me.btnCloseDummy.Size = New System.Drawing.Size(111, 43)
        Me.btnCloseDummy.TabIndex = 31
        Me.btnCloseDummy.Text = "Close"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'lblDataCount2
        '
        Me.lblDataCount2.AutoSize = True
        Me.lblDataCount2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount2.ForeColor = System.Drawing.Color.White
        Me.lblDataCount2.Location = New System.Drawing.Point(172, 164)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(27, 20)
        Me.lblDataCount2.TabIndex = 33
        Me.lblDataCount2.Text = "---"
        '
        'lblDataCount
        '
        Me.lblDataCount.AutoSize = True
        Me.lblDataCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount.ForeColor = System.Drawing.Color.White
        Me.lblDataCount.Location = New System.Drawing.Point(16, 164)
        Me.lblDataCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.Size = New System.Drawing.Size(155, 20)
        Me.lblDataCount.TabIndex = 32
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.Transparent
        Me.btnImport.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnImport.ForeColor = System.Drawing.Color.White
        Me.btnImport.Image = My.Resources.Resources.btnNormal
        Me.btnImport.Location = New System.Drawing.Point(17, 633)
        Me.btnImport.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(123, 38)
        Me.btnImport.TabIndex = 28
        Me.btnImport.Text = "Import"
        Me.btnImport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnExport
        '
        Me.btnExport.BackColor = System.Drawing.Color.Transparent
        Me.btnExport.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExport.ForeColor = System.Drawing.Color.White
        Me.btnExport.Image = My.Resources.Resources.btnNormal
        Me.btnExport.Location = New System.Drawing.Point(159, 633)
        Me.btnExport.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(123, 38)
        Me.btnExport.TabIndex = 34
        Me.btnExport.Text = "Export"
        Me.btnExport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridViewButtonColumn1
        '
        Me.DataGridViewButtonColumn1.FillWeight = 16.66346!
        Me.DataGridViewButtonColumn1.HeaderText = "Delete"
        Me.DataGridViewButtonColumn1.Name = "DataGridViewButtonColumn1"
        '
        'colDelete
        '
        Me.colDelete.FillWeight = 16.66346!
        Me.colDelete.HeaderText = "Delete"
        Me.colDelete.Name = "colDelete"
        '
        'FormSubMeasUserMaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lblDataCount2)
        Me.Controls.Add(Me.lblDataCount)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpMaster)
        Me.Controls.Add(Me.dgMeasUserList)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSubMeasUserMaster"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HCP list"
        Me.TopMost = True
        Me.grpMaster.ResumeLayout(False)
        Me.grpMaster.PerformLayout()
        CType(Me.dgMeasUserList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpMaster As System.Windows.Forms.GroupBox
    Friend WithEvents dtpLastAccessTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpLastAccessDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbUserType As System.Windows.Forms.ComboBox
    Friend WithEvents txtMeasUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblLastAccessDate As System.Windows.Forms.Label
    Friend WithEvents lblUserType As System.Windows.Forms.Label
    Friend WithEvents lblMeasUserName As System.Windows.Forms.Label
    Friend WithEvents txtMeasUserId As System.Windows.Forms.TextBox
    Friend WithEvents lblMeasUserKanaName As System.Windows.Forms.Label
    Friend WithEvents lblMeasUserId As System.Windows.Forms.Label
    Friend WithEvents dgMeasUserList As System.Windows.Forms.DataGridView
    Friend WithEvents btnSave As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Label
    Friend WithEvents LblMsgKarteDB As System.Windows.Forms.Label
    Friend WithEvents btnImport As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Label
    Friend WithEvents DataGridViewButtonColumn1 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colUserId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLastAccessDateTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUpdateDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDelete As System.Windows.Forms.DataGridViewButtonColumn
End Class
