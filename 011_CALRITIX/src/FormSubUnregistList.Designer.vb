<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubUnregistList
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubUnregistList))
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.lblOrderStatus = New System.Windows.Forms.Label()
        Me.cmbOrderStatus = New System.Windows.Forms.ComboBox()
        Me.txtOrderNo = New System.Windows.Forms.TextBox()
        Me.lblOrderNo = New System.Windows.Forms.Label()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.cmbByoto = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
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
        Me.dgUnregistList = New System.Windows.Forms.DataGridView()
        Me.btnPrint = New System.Windows.Forms.Label()
        Me.btnRegist = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.chbSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnDelete = New System.Windows.Forms.Label()
        Me.checkDiff = New System.Windows.Forms.CheckBox()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        Me.colSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colOrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientNm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimezone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGlucose = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colByoto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSerialNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasUserId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEntryType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHostSendFlg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGlucoseValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasSeq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHostSendFlgValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderDateHinkai = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grpSearch.SuspendLayout()
        CType(Me.dgUnregistList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.lblOrderStatus)
        Me.grpSearch.Controls.Add(Me.cmbOrderStatus)
        Me.grpSearch.Controls.Add(Me.txtOrderNo)
        Me.grpSearch.Controls.Add(Me.lblOrderNo)
        Me.grpSearch.Controls.Add(Me.txtUserId)
        Me.grpSearch.Controls.Add(Me.cmbByoto)
        Me.grpSearch.Controls.Add(Me.Label2)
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
        Me.grpSearch.Location = New System.Drawing.Point(19, 13)
        Me.grpSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Size = New System.Drawing.Size(932, 186)
        Me.grpSearch.TabIndex = 0
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Blood glucose data search"
        '
        'lblOrderStatus
        '
        Me.lblOrderStatus.AutoSize = True
        Me.lblOrderStatus.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderStatus.ForeColor = System.Drawing.Color.White
        Me.lblOrderStatus.Location = New System.Drawing.Point(384, 40)
        Me.lblOrderStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderStatus.Name = "lblOrderStatus"
        Me.lblOrderStatus.Size = New System.Drawing.Size(103, 20)
        Me.lblOrderStatus.TabIndex = 36
        Me.lblOrderStatus.Text = "Request status"
        '
        'cmbOrderStatus
        '
        Me.cmbOrderStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderStatus.FormattingEnabled = True
        Me.cmbOrderStatus.Location = New System.Drawing.Point(500, 34)
        Me.cmbOrderStatus.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbOrderStatus.Name = "cmbOrderStatus"
        Me.cmbOrderStatus.Size = New System.Drawing.Size(250, 28)
        Me.cmbOrderStatus.TabIndex = 1
        '
        'txtOrderNo
        '
        Me.txtOrderNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrderNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtOrderNo.Location = New System.Drawing.Point(110, 35)
        Me.txtOrderNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOrderNo.MaxLength = 15
        Me.txtOrderNo.Name = "txtOrderNo"
        Me.txtOrderNo.Size = New System.Drawing.Size(250, 27)
        Me.txtOrderNo.TabIndex = 0
        '
        'lblOrderNo
        '
        Me.lblOrderNo.AutoSize = True
        Me.lblOrderNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderNo.ForeColor = System.Drawing.Color.White
        Me.lblOrderNo.Location = New System.Drawing.Point(20, 39)
        Me.lblOrderNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderNo.Name = "lblOrderNo"
        Me.lblOrderNo.Size = New System.Drawing.Size(114, 20)
        Me.lblOrderNo.TabIndex = 34
        Me.lblOrderNo.Text = "Request number"
        '
        'txtUserId
        '
        Me.txtUserId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserId.Location = New System.Drawing.Point(500, 109)
        Me.txtUserId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUserId.MaxLength = 15
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(250, 27)
        Me.txtUserId.TabIndex = 5
        '
        'cmbByoto
        '
        Me.cmbByoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbByoto.FormattingEnabled = True
        Me.cmbByoto.Location = New System.Drawing.Point(110, 72)
        Me.cmbByoto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbByoto.Name = "cmbByoto"
        Me.cmbByoto.Size = New System.Drawing.Size(250, 28)
        Me.cmbByoto.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(20, 76)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 20)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Ward"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(386, 113)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "HCP ID"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(464, 151)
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
        Me.dtpMeasTimeTo.Location = New System.Drawing.Point(667, 146)
        Me.dtpMeasTimeTo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasTimeTo.Name = "dtpMeasTimeTo"
        Me.dtpMeasTimeTo.ShowUpDown = True
        Me.dtpMeasTimeTo.Size = New System.Drawing.Size(82, 27)
        Me.dtpMeasTimeTo.TabIndex = 9
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(776, 84)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpMeasDateTo
        '
        Me.dtpMeasDateTo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasDateTo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasDateTo.Location = New System.Drawing.Point(500, 146)
        Me.dtpMeasDateTo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasDateTo.Name = "dtpMeasDateTo"
        Me.dtpMeasDateTo.Size = New System.Drawing.Size(159, 27)
        Me.dtpMeasDateTo.TabIndex = 8
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
        Me.btnSearch.Location = New System.Drawing.Point(776, 35)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(123, 38)
        Me.btnSearch.TabIndex = 10
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpMeasTime
        '
        Me.dtpMeasTime.CustomFormat = "HH:mm"
        Me.dtpMeasTime.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeasTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasTime.Location = New System.Drawing.Point(367, 147)
        Me.dtpMeasTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasTime.Name = "dtpMeasTime"
        Me.dtpMeasTime.ShowUpDown = True
        Me.dtpMeasTime.Size = New System.Drawing.Size(83, 27)
        Me.dtpMeasTime.TabIndex = 7
        '
        'dtpMeasDate
        '
        Me.dtpMeasDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpMeasDate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpMeasDate.Location = New System.Drawing.Point(210, 147)
        Me.dtpMeasDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpMeasDate.Name = "dtpMeasDate"
        Me.dtpMeasDate.Size = New System.Drawing.Size(150, 27)
        Me.dtpMeasDate.TabIndex = 6
        '
        'lblMeasDayTime
        '
        Me.lblMeasDayTime.AutoSize = True
        Me.lblMeasDayTime.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasDayTime.ForeColor = System.Drawing.Color.White
        Me.lblMeasDayTime.Location = New System.Drawing.Point(20, 152)
        Me.lblMeasDayTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMeasDayTime.Name = "lblMeasDayTime"
        Me.lblMeasDayTime.Size = New System.Drawing.Size(189, 20)
        Me.lblMeasDayTime.TabIndex = 27
        Me.lblMeasDayTime.Text = "Measurement date and time"
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSerialNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSerialNo.Location = New System.Drawing.Point(500, 72)
        Me.txtSerialNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSerialNo.MaxLength = 15
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.Size = New System.Drawing.Size(250, 27)
        Me.txtSerialNo.TabIndex = 3
        '
        'txtPatientId
        '
        Me.txtPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPatientId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPatientId.Location = New System.Drawing.Point(110, 109)
        Me.txtPatientId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPatientId.MaxLength = 15
        Me.txtPatientId.Name = "txtPatientId"
        Me.txtPatientId.Size = New System.Drawing.Size(250, 27)
        Me.txtPatientId.TabIndex = 4
        '
        'lblSerialNo
        '
        Me.lblSerialNo.AutoSize = True
        Me.lblSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNo.ForeColor = System.Drawing.Color.White
        Me.lblSerialNo.Location = New System.Drawing.Point(383, 74)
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
        Me.lblPatientId.Location = New System.Drawing.Point(20, 113)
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
        Me.lblDataCount2.Location = New System.Drawing.Point(108, 204)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(96, 33)
        Me.lblDataCount2.TabIndex = 108
        Me.lblDataCount2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDataCount
        '
        Me.lblDataCount.AutoSize = True
        Me.lblDataCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount.ForeColor = System.Drawing.Color.White
        Me.lblDataCount.Location = New System.Drawing.Point(15, 209)
        Me.lblDataCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.Size = New System.Drawing.Size(155, 20)
        Me.lblDataCount.TabIndex = 107
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'dgUnregistList
        '
        Me.dgUnregistList.AllowUserToAddRows = False
        Me.dgUnregistList.AllowUserToDeleteRows = False
        Me.dgUnregistList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgUnregistList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgUnregistList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgUnregistList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelect, Me.colOrderNo, Me.colPatientId, Me.colPatientNm, Me.colMeasDay, Me.colMeasTime, Me.colTimezone, Me.colGlucose, Me.colByoto, Me.colSerialNo, Me.colMeasUserId, Me.colMeasUserName, Me.colEntryType, Me.colHostSendFlg, Me.colGlucoseValue, Me.colMeasSeq, Me.colHostSendFlgValue, Me.colOrderDate, Me.colOrderDateHinkai})
        Me.dgUnregistList.Location = New System.Drawing.Point(17, 267)
        Me.dgUnregistList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgUnregistList.MultiSelect = False
        Me.dgUnregistList.Name = "dgUnregistList"
        Me.dgUnregistList.RowHeadersVisible = False
        Me.dgUnregistList.RowHeadersWidth = 30
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgUnregistList.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgUnregistList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgUnregistList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgUnregistList.RowTemplate.Height = 21
        Me.dgUnregistList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgUnregistList.Size = New System.Drawing.Size(1232, 397)
        Me.dgUnregistList.TabIndex = 106
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.Transparent
        Me.btnPrint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Image = My.Resources.Resources.btnNormal
        Me.btnPrint.Location = New System.Drawing.Point(979, 116)
        Me.btnPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(123, 38)
        Me.btnPrint.TabIndex = 110
        Me.btnPrint.Text = "Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRegist
        '
        Me.btnRegist.BackColor = System.Drawing.Color.Transparent
        Me.btnRegist.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRegist.ForeColor = System.Drawing.Color.White
        Me.btnRegist.Image = My.Resources.Resources.btnNormal
        Me.btnRegist.Location = New System.Drawing.Point(979, 18)
        Me.btnRegist.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.Size = New System.Drawing.Size(123, 38)
        Me.btnRegist.TabIndex = 109
        Me.btnRegist.Text = "Register"
        Me.btnRegist.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.btnClose.TabIndex = 103
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbSelectAll
        '
        Me.chbSelectAll.AutoSize = True
        Me.chbSelectAll.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.chbSelectAll.ForeColor = System.Drawing.Color.White
        Me.chbSelectAll.Location = New System.Drawing.Point(19, 238)
        Me.chbSelectAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chbSelectAll.Name = "chbSelectAll"
        Me.chbSelectAll.Size = New System.Drawing.Size(85, 24)
        Me.chbSelectAll.TabIndex = 111
        Me.chbSelectAll.Text = "Select all"
        Me.chbSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chbSelectAll.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.Transparent
        Me.btnDelete.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.Image = My.Resources.Resources.btnNormal
        Me.btnDelete.Location = New System.Drawing.Point(979, 67)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(123, 38)
        Me.btnDelete.TabIndex = 112
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'checkDiff
        '
        Me.checkDiff.AutoSize = True
        Me.checkDiff.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.checkDiff.ForeColor = System.Drawing.Color.White
        Me.checkDiff.Location = New System.Drawing.Point(854, 235)
        Me.checkDiff.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.checkDiff.Name = "checkDiff"
        Me.checkDiff.Size = New System.Drawing.Size(402, 24)
        Me.checkDiff.TabIndex = 113
        Me.checkDiff.Text = "The request number data has different request and result. "
        Me.checkDiff.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkDiff.UseVisualStyleBackColor = True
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
        Me.btnCloseDummy.TabIndex = 114
        Me.btnCloseDummy.TabStop = False
        Me.btnCloseDummy.Text = "Close"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'colSelect
        '
        Me.colSelect.HeaderText = "Select"
        Me.colSelect.Name = "colSelect"
        Me.colSelect.Width = 45
        '
        'colOrderNo
        '
        Me.colOrderNo.FillWeight = 8.0!
        Me.colOrderNo.HeaderText = "Request number"
        Me.colOrderNo.Name = "colOrderNo"
        Me.colOrderNo.ReadOnly = True
        Me.colOrderNo.Width = 120
        '
        'colPatientId
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colPatientId.DefaultCellStyle = DataGridViewCellStyle3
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
        Me.colPatientNm.Width = 90
        '
        'colMeasDay
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMeasDay.DefaultCellStyle = DataGridViewCellStyle4
        Me.colMeasDay.FillWeight = 7.0!
        Me.colMeasDay.HeaderText = "Measurement date"
        Me.colMeasDay.Name = "colMeasDay"
        Me.colMeasDay.ReadOnly = True
        Me.colMeasDay.Width = 90
        '
        'colMeasTime
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMeasTime.DefaultCellStyle = DataGridViewCellStyle5
        Me.colMeasTime.FillWeight = 7.0!
        Me.colMeasTime.HeaderText = "Time"
        Me.colMeasTime.Name = "colMeasTime"
        Me.colMeasTime.ReadOnly = True
        Me.colMeasTime.Width = 58
        '
        'colTimezone
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colTimezone.DefaultCellStyle = DataGridViewCellStyle6
        Me.colTimezone.FillWeight = 10.0!
        Me.colTimezone.HeaderText = "Time zone"
        Me.colTimezone.Name = "colTimezone"
        Me.colTimezone.ReadOnly = True
        Me.colTimezone.Visible = False
        Me.colTimezone.Width = 75
        '
        'colGlucose
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.NullValue = Nothing
        Me.colGlucose.DefaultCellStyle = DataGridViewCellStyle7
        Me.colGlucose.FillWeight = 6.0!
        Me.colGlucose.HeaderText = "Value"
        Me.colGlucose.Name = "colGlucose"
        Me.colGlucose.ReadOnly = True
        Me.colGlucose.Width = 48
        '
        'colByoto
        '
        Me.colByoto.FillWeight = 8.0!
        Me.colByoto.HeaderText = "Ward"
        Me.colByoto.Name = "colByoto"
        Me.colByoto.ReadOnly = True
        Me.colByoto.Width = 90
        '
        'colSerialNo
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colSerialNo.DefaultCellStyle = DataGridViewCellStyle8
        Me.colSerialNo.FillWeight = 10.0!
        Me.colSerialNo.HeaderText = "Serial number"
        Me.colSerialNo.Name = "colSerialNo"
        Me.colSerialNo.ReadOnly = True
        Me.colSerialNo.Width = 110
        '
        'colMeasUserId
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colMeasUserId.DefaultCellStyle = DataGridViewCellStyle9
        Me.colMeasUserId.FillWeight = 12.0!
        Me.colMeasUserId.HeaderText = "HCP ID"
        Me.colMeasUserId.Name = "colMeasUserId"
        Me.colMeasUserId.ReadOnly = True
        Me.colMeasUserId.Width = 120
        '
        'colMeasUserName
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colMeasUserName.DefaultCellStyle = DataGridViewCellStyle10
        Me.colMeasUserName.FillWeight = 14.0!
        Me.colMeasUserName.HeaderText = "HCP name"
        Me.colMeasUserName.Name = "colMeasUserName"
        Me.colMeasUserName.ReadOnly = True
        Me.colMeasUserName.Width = 90
        '
        'colEntryType
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colEntryType.DefaultCellStyle = DataGridViewCellStyle11
        Me.colEntryType.FillWeight = 7.0!
        Me.colEntryType.HeaderText = "Status"
        Me.colEntryType.Name = "colEntryType"
        Me.colEntryType.ReadOnly = True
        Me.colEntryType.Width = 58
        '
        'colHostSendFlg
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colHostSendFlg.DefaultCellStyle = DataGridViewCellStyle12
        Me.colHostSendFlg.FillWeight = 7.0!
        Me.colHostSendFlg.HeaderText = "Send"
        Me.colHostSendFlg.Name = "colHostSendFlg"
        Me.colHostSendFlg.ReadOnly = True
        Me.colHostSendFlg.Width = 58
        '
        'colGlucoseValue
        '
        Me.colGlucoseValue.HeaderText = "Blood glucose(hide)"
        Me.colGlucoseValue.Name = "colGlucoseValue"
        Me.colGlucoseValue.ReadOnly = True
        Me.colGlucoseValue.Visible = False
        '
        'colMeasSeq
        '
        Me.colMeasSeq.HeaderText = "MEAS_SEQ"
        Me.colMeasSeq.Name = "colMeasSeq"
        Me.colMeasSeq.Visible = False
        '
        'colHostSendFlgValue
        '
        Me.colHostSendFlgValue.HeaderText = "HOST_SEND_FLG"
        Me.colHostSendFlgValue.Name = "colHostSendFlgValue"
        Me.colHostSendFlgValue.Visible = False
        '
        'colOrderDate
        '
        Me.colOrderDate.HeaderText = "ORDER_DATE"
        Me.colOrderDate.Name = "colOrderDate"
        Me.colOrderDate.Visible = False
        '
        'colOrderDateHinkai
        '
        Me.colOrderDateHinkai.HeaderText = "DATA_HINKAI用ORDER_DATE"
        Me.colOrderDateHinkai.Name = "colOrderDateHinkai"
        Me.colOrderDateHinkai.Visible = False
        '
        'FormSubUnregistList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.dgUnregistList)
        Me.Controls.Add(Me.checkDiff)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.chbSelectAll)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnRegist)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.lblDataCount2)
        Me.Controls.Add(Me.lblDataCount)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSubUnregistList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Unregistered data list"
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        CType(Me.dgUnregistList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPrint As System.Windows.Forms.Label
    Friend WithEvents btnRegist As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents cmbByoto As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpMeasTimeTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents dtpMeasDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSearch As System.Windows.Forms.Label
    Friend WithEvents dtpMeasTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpMeasDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblMeasDayTime As System.Windows.Forms.Label
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtPatientId As System.Windows.Forms.TextBox
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents dgUnregistList As System.Windows.Forms.DataGridView
    Friend WithEvents chbSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelete As System.Windows.Forms.Label
    Friend WithEvents txtOrderNo As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderNo As System.Windows.Forms.Label
    Friend WithEvents lblOrderStatus As System.Windows.Forms.Label
    Friend WithEvents cmbOrderStatus As System.Windows.Forms.ComboBox
    Friend WithEvents checkDiff As System.Windows.Forms.CheckBox
    Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
    Friend WithEvents colSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colOrderNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientNm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimezone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGlucose As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colByoto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSerialNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasUserId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEntryType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHostSendFlg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGlucoseValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasSeq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHostSendFlgValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderDateHinkai As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
