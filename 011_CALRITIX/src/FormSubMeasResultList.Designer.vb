<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubMeasResultList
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
        Dim dataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle
        Dim dataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle
        Dim dataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle
        Dim dataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        dataGridViewCellStyle10 = New System.Windows.Forms.DataGridViewCellStyle()
        dataGridViewCellStyle11 = New System.Windows.Forms.DataGridViewCellStyle()
        dataGridViewCellStyle12 = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubMeasResultList))
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.txtOrderNo = New System.Windows.Forms.TextBox()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.cmbByoto = New System.Windows.Forms.ComboBox()
        Me.lblcmbByoto = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpMeasTimeTo = New System.Windows.Forms.DateTimePicker()
        Me.btnClear = New System.Windows.Forms.Label()
        Me.dtpMeasDateTo = New System.Windows.Forms.DateTimePicker()
        Me.btnSearch = New System.Windows.Forms.Label()
        Me.dtpMeasTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpMeasDate = New System.Windows.Forms.DateTimePicker()
        Me.lblMeasDayTime = New System.Windows.Forms.Label()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.txtPatientId = New System.Windows.Forms.TextBox()
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.lblPatientId = New System.Windows.Forms.Label()
        Me.lblDataCount2 = New System.Windows.Forms.Label()
        Me.lblDataCount = New System.Windows.Forms.Label()
        Me.chkDelete = New System.Windows.Forms.CheckBox()
        Me.dgMeasUserList = New System.Windows.Forms.DataGridView()
        Me.colByoto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientNm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimezone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGlucose = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSerialNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLotNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHlFlg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasUserId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEntryType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHostSendFlg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDeleteFlg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGlucoseValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCsv = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.chbTimezone = New System.Windows.Forms.CheckBox()
        Me.btnPrint = New System.Windows.Forms.Label()
        Me.grpSearch.SuspendLayout()
        CType(Me.dgMeasUserList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.txtOrderNo)
        Me.grpSearch.Controls.Add(Me.txtUserId)
        Me.grpSearch.Controls.Add(Me.cmbByoto)
        Me.grpSearch.Controls.Add(Me.lblcmbByoto)
        Me.grpSearch.Controls.Add(Me.Label3)
        Me.grpSearch.Controls.Add(Me.Label1)
        Me.grpSearch.Controls.Add(Me.dtpMeasTimeTo)
        Me.grpSearch.Controls.Add(Me.btnClear)
        Me.grpSearch.Controls.Add(Me.dtpMeasDateTo)
        Me.grpSearch.Controls.Add(Me.btnSearch)
        Me.grpSearch.Controls.Add(Me.dtpMeasTime)
        Me.grpSearch.Controls.Add(Me.dtpMeasDate)
        Me.grpSearch.Controls.Add(Me.lblMeasDayTime)
        Me.grpSearch.Controls.Add(Me.txtSerialNo)
        Me.grpSearch.Controls.Add(Me.txtPatientId)
        Me.grpSearch.Controls.Add(Me.lblSerialNo)
        Me.grpSearch.Controls.Add(Me.lblPatientId)
        Me.grpSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpSearch.ForeColor = System.Drawing.Color.White
        Me.grpSearch.Location = New System.Drawing.Point(17, 13)
        Me.grpSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Size = New System.Drawing.Size(963, 150)
        Me.grpSearch.TabIndex = 0
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Blood glucose data search"
        '
        'txtOrderNo
        '
        Me.txtOrderNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrderNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtOrderNo.Location = New System.Drawing.Point(109, 31)
        Me.txtOrderNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOrderNo.MaxLength = 15
        Me.txtOrderNo.Name = "txtOrderNo"
        Me.txtOrderNo.Size = New System.Drawing.Size(250, 27)
        Me.txtOrderNo.TabIndex = 0
        '
        'txtUserId
        '
        Me.txtUserId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserId.Location = New System.Drawing.Point(523, 67)
        Me.txtUserId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUserId.MaxLength = 15
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(250, 27)
        Me.txtUserId.TabIndex = 3
        '
        'cmbByoto
        '
        Me.cmbByoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbByoto.FormattingEnabled = True
        Me.cmbByoto.Location = New System.Drawing.Point(109, 30)
        Me.cmbByoto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbByoto.Name = "cmbByoto"
        Me.cmbByoto.Size = New System.Drawing.Size(250, 28)
        Me.cmbByoto.TabIndex = 0
        '
        'lblcmbByoto
        '
        Me.lblcmbByoto.AutoSize = True
        Me.lblcmbByoto.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblcmbByoto.ForeColor = System.Drawing.Color.White
        Me.lblcmbByoto.Location = New System.Drawing.Point(20, 36)
        Me.lblcmbByoto.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblcmbByoto.Name = "lblcmbByoto"
        Me.lblcmbByoto.Size = New System.Drawing.Size(42, 20)
        Me.lblcmbByoto.TabIndex = 29
        Me.lblcmbByoto.Text = "Ward"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(402, 72)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "HCP ID"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(393, 112)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 20)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "～"
        '
        'dtpMeasTimeTo
        '
        Me.dtpMeasTimeTo.CustomFormat = "HH:mm"
        Me.dtpMeasTimeTo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasTimeTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeasTimeTo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasTimeTo.Location = New System.Drawing.Point(564, 106)
        Me.dtpMeasTimeTo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasTimeTo.Name = "dtpMeasTimeTo"
        Me.dtpMeasTimeTo.ShowUpDown = True
        Me.dtpMeasTimeTo.Size = New System.Drawing.Size(79, 27)
        Me.dtpMeasTimeTo.TabIndex = 7
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(810, 83)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 9
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpMeasDateTo
        '
        Me.dtpMeasDateTo.CustomFormat = "yyyy/MM/dd"
        Me.dtpMeasDateTo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeasDateTo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasDateTo.Location = New System.Drawing.Point(431, 106)
        Me.dtpMeasDateTo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasDateTo.Name = "dtpMeasDateTo"
        Me.dtpMeasDateTo.Size = New System.Drawing.Size(130, 27)
        Me.dtpMeasDateTo.TabIndex = 6
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
        Me.btnSearch.Location = New System.Drawing.Point(810, 31)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(123, 38)
        Me.btnSearch.TabIndex = 8
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpMeasTime
        '
        Me.dtpMeasTime.CustomFormat = "HH:mm"
        Me.dtpMeasTime.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeasTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasTime.Location = New System.Drawing.Point(302, 106)
        Me.dtpMeasTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasTime.Name = "dtpMeasTime"
        Me.dtpMeasTime.ShowUpDown = True
        Me.dtpMeasTime.Size = New System.Drawing.Size(79, 27)
        Me.dtpMeasTime.TabIndex = 5
        '
        'dtpMeasDate
        '
        Me.dtpMeasDate.CustomFormat = "yyyy/MM/dd"
        Me.dtpMeasDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeasDate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasDate.Location = New System.Drawing.Point(168, 106)
        Me.dtpMeasDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasDate.Name = "dtpMeasDate"
        Me.dtpMeasDate.Size = New System.Drawing.Size(130, 27)
        Me.dtpMeasDate.TabIndex = 4
        '
        'lblMeasDayTime
        '
        Me.lblMeasDayTime.AutoSize = True
        Me.lblMeasDayTime.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasDayTime.ForeColor = System.Drawing.Color.White
        Me.lblMeasDayTime.Location = New System.Drawing.Point(20, 112)
        Me.lblMeasDayTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMeasDayTime.Name = "lblMeasDayTime"
        Me.lblMeasDayTime.Size = New System.Drawing.Size(115, 20)
        Me.lblMeasDayTime.TabIndex = 27
        Me.lblMeasDayTime.Text = "Meas. date/time"
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSerialNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSerialNo.Location = New System.Drawing.Point(523, 28)
        Me.txtSerialNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSerialNo.MaxLength = 20
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.Size = New System.Drawing.Size(250, 27)
        Me.txtSerialNo.TabIndex = 1
        '
        'txtPatientId
        '
        Me.txtPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPatientId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPatientId.Location = New System.Drawing.Point(109, 68)
        Me.txtPatientId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPatientId.MaxLength = 15
        Me.txtPatientId.Name = "txtPatientId"
        Me.txtPatientId.Size = New System.Drawing.Size(250, 27)
        Me.txtPatientId.TabIndex = 2
        '
        'lblSerialNo
        '
        Me.lblSerialNo.AutoSize = True
        Me.lblSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNo.ForeColor = System.Drawing.Color.White
        Me.lblSerialNo.Location = New System.Drawing.Point(402, 35)
        Me.lblSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.Size = New System.Drawing.Size(97, 20)
        Me.lblSerialNo.TabIndex = 23
        Me.lblSerialNo.Text = "Serial number"
        '
        'lblPatientId
        '
        Me.lblPatientId.AutoSize = True
        Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientId.ForeColor = System.Drawing.Color.White
        Me.lblPatientId.Location = New System.Drawing.Point(20, 72)
        Me.lblPatientId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientId.Name = "lblPatientId"
        Me.lblPatientId.Size = New System.Drawing.Size(73, 20)
        Me.lblPatientId.TabIndex = 25
        Me.lblPatientId.Text = "Patient ID"
        '
        'lblDataCount2
        '
        Me.lblDataCount2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount2.ForeColor = System.Drawing.Color.White
        Me.lblDataCount2.Location = New System.Drawing.Point(173, 166)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(96, 33)
        Me.lblDataCount2.TabIndex = 25
        Me.lblDataCount2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDataCount
        '
        Me.lblDataCount.AutoSize = True
        Me.lblDataCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount.ForeColor = System.Drawing.Color.White
        Me.lblDataCount.Location = New System.Drawing.Point(14, 172)
        Me.lblDataCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.Size = New System.Drawing.Size(155, 20)
        Me.lblDataCount.TabIndex = 24
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'chkDelete
        '
        Me.chkDelete.AutoSize = True
        Me.chkDelete.Checked = True
        Me.chkDelete.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDelete.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.chkDelete.ForeColor = System.Drawing.Color.White
        Me.chkDelete.Location = New System.Drawing.Point(1087, 169)
        Me.chkDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Size = New System.Drawing.Size(160, 24)
        Me.chkDelete.TabIndex = 5
        Me.chkDelete.Text = "Include deleted data"
        Me.chkDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDelete.UseVisualStyleBackColor = True
        '
        'dgMeasUserList
        '
        Me.dgMeasUserList.AllowUserToAddRows = False
        Me.dgMeasUserList.AllowUserToDeleteRows = False
        Me.dgMeasUserList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgMeasUserList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgMeasUserList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMeasUserList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colByoto, Me.colPatientId, Me.colPatientNm, Me.colMeasDay, Me.colMeasTime, Me.colTimezone, Me.colGlucose, Me.colSerialNo, Me.colLotNo, Me.colHlFlg, Me.colMeasUserId, Me.colMeasUserName, Me.colEntryType, Me.colHostSendFlg, Me.colDeleteFlg, Me.colGlucoseValue})
        Me.dgMeasUserList.Location = New System.Drawing.Point(17, 199)
        Me.dgMeasUserList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgMeasUserList.MultiSelect = False
        Me.dgMeasUserList.Name = "dgMeasUserList"
        Me.dgMeasUserList.ReadOnly = True
        Me.dgMeasUserList.RowHeadersVisible = False
        Me.dgMeasUserList.RowHeadersWidth = 30
        dataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgMeasUserList.RowsDefaultCellStyle = dataGridViewCellStyle2
        Me.dgMeasUserList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgMeasUserList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgMeasUserList.RowTemplate.Height = 21
        Me.dgMeasUserList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgMeasUserList.Size = New System.Drawing.Size(1233, 469)
        Me.dgMeasUserList.TabIndex = 5
        '
        'colByoto
        '
        Me.colByoto.FillWeight = 8.0!
        Me.colByoto.HeaderText = "Ward"
        Me.colByoto.Name = "colByoto"
        Me.colByoto.ReadOnly = True
        Me.colByoto.Width = 90
        '
        'colPatientId
        '
        dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colPatientId.DefaultCellStyle = dataGridViewCellStyle3
        Me.colPatientId.FillWeight = 12.0!
        Me.colPatientId.HeaderText = "Patient ID"
        Me.colPatientId.Name = "colPatientId"
        Me.colPatientId.ReadOnly = True
        Me.colPatientId.Width = 120
        '
        'colPatientNm
        '
        Me.colPatientNm.HeaderText = "Patient name"
        Me.colPatientNm.Name = "colPatientNm"
        Me.colPatientNm.ReadOnly = True
        Me.colPatientNm.Width = 106
        '
        'colMeasDay
        '
        dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMeasDay.DefaultCellStyle = dataGridViewCellStyle4
        Me.colMeasDay.FillWeight = 7.0!
        Me.colMeasDay.HeaderText = "Meas. date"
        Me.colMeasDay.Name = "colMeasDay"
        Me.colMeasDay.ReadOnly = True
        Me.colMeasDay.Width = 101
        '
        'colMeasTime
        '
        dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMeasTime.DefaultCellStyle = dataGridViewCellStyle5
        Me.colMeasTime.FillWeight = 7.0!
        Me.colMeasTime.HeaderText = "Meas. time"
        Me.colMeasTime.Name = "colMeasTime"
        Me.colMeasTime.ReadOnly = True
        Me.colMeasTime.Width = 84
        '
        'colTimezone
        '
        dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colTimezone.DefaultCellStyle = dataGridViewCellStyle6
        Me.colTimezone.FillWeight = 10.0!
        Me.colTimezone.HeaderText = "Meas. Tzone"
        Me.colTimezone.Name = "colTimezone"
        Me.colTimezone.ReadOnly = True
        Me.colTimezone.Visible = False
        Me.colTimezone.Width = 75
        '
        'colGlucose
        '
        dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        dataGridViewCellStyle7.NullValue = Nothing
        Me.colGlucose.DefaultCellStyle = dataGridViewCellStyle7
        Me.colGlucose.FillWeight = 6.0!
        Me.colGlucose.HeaderText = "Meas. value"
        Me.colGlucose.Name = "colGlucose"
        Me.colGlucose.ReadOnly = True
        Me.colGlucose.Width = 71
        '
        'colSerialNo
        '
        dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colSerialNo.DefaultCellStyle = dataGridViewCellStyle8
        Me.colSerialNo.FillWeight = 10.0!
        Me.colSerialNo.HeaderText = "Serial number"
        Me.colSerialNo.Name = "colSerialNo"
        Me.colSerialNo.ReadOnly = True
        Me.colSerialNo.Width = 130
        '
        'colLotNo
        '
        Me.colLotNo.FillWeight = 8.0!
        Me.colLotNo.HeaderText = "Lot number"
        Me.colLotNo.Name = "colLotNo"
        Me.colLotNo.ReadOnly = True
        Me.colLotNo.Width = 98
        '
        'colHlFlg
        '
        dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colHlFlg.DefaultCellStyle = dataGridViewCellStyle9
        Me.colHlFlg.FillWeight = 5.0!
        Me.colHlFlg.HeaderText = "HL"
        Me.colHlFlg.Name = "colHlFlg"
        Me.colHlFlg.ReadOnly = True
        Me.colHlFlg.Visible = False
        Me.colHlFlg.Width = 50
        '
        'colMeasUserId
        '
        dataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colMeasUserId.DefaultCellStyle = dataGridViewCellStyle13
        Me.colMeasUserId.FillWeight = 12.0!
        Me.colMeasUserId.HeaderText = "HCP ID"
        Me.colMeasUserId.Name = "colMeasUserId"
        Me.colMeasUserId.ReadOnly = True
        Me.colMeasUserId.Width = 120
        '
        'colMeasUserName
        '
        dataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colMeasUserName.DefaultCellStyle = dataGridViewCellStyle10
        Me.colMeasUserName.FillWeight = 14.0!
        Me.colMeasUserName.HeaderText = "HCP name"
        Me.colMeasUserName.Name = "colMeasUserName"
        Me.colMeasUserName.ReadOnly = True
        Me.colMeasUserName.Width = 106
        '
        'colEntryType
        '
        dataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colEntryType.DefaultCellStyle = dataGridViewCellStyle11
        Me.colEntryType.FillWeight = 7.0!
        Me.colEntryType.HeaderText = "Type"
        Me.colEntryType.Name = "colEntryType"
        Me.colEntryType.ReadOnly = True
        Me.colEntryType.Width = 60
        '
        'colHostSendFlg
        '
        dataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colHostSendFlg.DefaultCellStyle = dataGridViewCellStyle12
        Me.colHostSendFlg.FillWeight = 7.0!
        Me.colHostSendFlg.HeaderText = "Send"
        Me.colHostSendFlg.Name = "colHostSendFlg"
        Me.colHostSendFlg.ReadOnly = True
        Me.colHostSendFlg.Width = 58
        '
        'colDeleteFlg
        '
        Me.colDeleteFlg.FillWeight = 1.0!
        Me.colDeleteFlg.HeaderText = "Delete"
        Me.colDeleteFlg.Name = "colDeleteFlg"
        Me.colDeleteFlg.ReadOnly = True
        Me.colDeleteFlg.Visible = False
        Me.colDeleteFlg.Width = 60
        '
        'colGlucoseValue
        '
        Me.colGlucoseValue.HeaderText = "Blood glucose(unable tohide)"
        Me.colGlucoseValue.Name = "colGlucoseValue"
        Me.colGlucoseValue.ReadOnly = True
        Me.colGlucoseValue.Visible = False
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
        Me.btnCloseDummy.TabIndex = 99
        Me.btnCloseDummy.TabStop = False
        Me.btnCloseDummy.Text = "Close"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.Black
        Me.btnOK.Location = New System.Drawing.Point(32, -102)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(111, 43)
        Me.btnOK.TabIndex = 32
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCsv
        '
        Me.btnCsv.BackColor = System.Drawing.Color.Transparent
        Me.btnCsv.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCsv.ForeColor = System.Drawing.Color.White
        Me.btnCsv.Image = My.Resources.Resources.btnNormal
        Me.btnCsv.Location = New System.Drawing.Point(988, 18)
        Me.btnCsv.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCsv.Name = "btnCsv"
        Me.btnCsv.Size = New System.Drawing.Size(123, 38)
        Me.btnCsv.TabIndex = 100
        Me.btnCsv.Text = "Output CSV"
        Me.btnCsv.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbTimezone
        '
        Me.chbTimezone.AutoSize = True
        Me.chbTimezone.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.chbTimezone.ForeColor = System.Drawing.Color.White
        Me.chbTimezone.Location = New System.Drawing.Point(931, 169)
        Me.chbTimezone.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chbTimezone.Name = "chbTimezone"
        Me.chbTimezone.Size = New System.Drawing.Size(140, 24)
        Me.chbTimezone.TabIndex = 4
        Me.chbTimezone.Text = "Display time zone"
        Me.chbTimezone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chbTimezone.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.Transparent
        Me.btnPrint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Image = My.Resources.Resources.btnNormal
        Me.btnPrint.Location = New System.Drawing.Point(988, 70)
        Me.btnPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(123, 38)
        Me.btnPrint.TabIndex = 101
        Me.btnPrint.Text = "Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormSubMeasResultList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.chbTimezone)
        Me.Controls.Add(Me.btnCsv)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.lblDataCount2)
        Me.Controls.Add(Me.lblDataCount)
        Me.Controls.Add(Me.chkDelete)
        Me.Controls.Add(Me.dgMeasUserList)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSubMeasResultList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Blood glucose data list"
        Me.TopMost = True
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        CType(Me.dgMeasUserList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpMeasTimeTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpMeasDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpMeasTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpMeasDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblMeasDayTime As System.Windows.Forms.Label
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtPatientId As System.Windows.Forms.TextBox
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents chkDelete As System.Windows.Forms.CheckBox
    Friend WithEvents dgMeasUserList As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Label
    Friend WithEvents btnCloseDummy As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCsv As System.Windows.Forms.Label
    Friend WithEvents lblcmbByoto As System.Windows.Forms.Label
    Friend WithEvents cmbByoto As System.Windows.Forms.ComboBox
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chbTimezone As System.Windows.Forms.CheckBox
    Friend WithEvents btnPrint As System.Windows.Forms.Label
    Friend WithEvents txtOrderNo As System.Windows.Forms.TextBox
    Friend WithEvents colByoto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientNm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimezone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGlucose As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSerialNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLotNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHlFlg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasUserId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEntryType As DataGridViewTextBoxColumn
    Friend WithEvents colHostSendFlg As DataGridViewTextBoxColumn
    Friend WithEvents colDeleteFlg As DataGridViewTextBoxColumn
    Friend WithEvents colGlucoseValue As DataGridViewTextBoxColumn
End Class
