<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubOrderList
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubOrderList))
        Me.dgOrderList = New System.Windows.Forms.DataGridView()
        Me.colOrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientNm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimezone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEntryType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastAccessDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompleteStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompleteDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderStatusValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.checkDiff = New System.Windows.Forms.CheckBox()
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.dtpOrderDate = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbCompleteStatus = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbRegistKbn = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbOrderTz = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbOrderStatus = New System.Windows.Forms.ComboBox()
        Me.lblOrderStatus = New System.Windows.Forms.Label()
        Me.txtOrderNo = New System.Windows.Forms.TextBox()
        Me.lblOrderNo = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Label()
        Me.txtPatientId = New System.Windows.Forms.TextBox()
        Me.lblPatientId = New System.Windows.Forms.Label()
        Me.lblDataCount2 = New System.Windows.Forms.Label()
        Me.lblDataCount = New System.Windows.Forms.Label()
        Me.btnPrint = New System.Windows.Forms.Label()
        Me.btnRegist = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        CType(Me.dgOrderList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgOrderList
        '
        Me.dgOrderList.AllowUserToAddRows = False
        Me.dgOrderList.AllowUserToDeleteRows = False
        Me.dgOrderList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgOrderList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgOrderList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgOrderList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOrderNo, Me.colOrderDate, Me.colPatientId, Me.colPatientNm, Me.colTimezone, Me.colOrderStatus, Me.colEntryType, Me.colLastAccessDateTime, Me.colCompleteStatus, Me.colCompleteDateTime, Me.colOrderStatusValue})
        Me.dgOrderList.Location = New System.Drawing.Point(19, 223)
        Me.dgOrderList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgOrderList.MultiSelect = False
        Me.dgOrderList.Name = "dgOrderList"
        Me.dgOrderList.RowHeadersVisible = False
        Me.dgOrderList.RowHeadersWidth = 30
        DataGridViewCellStyle5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgOrderList.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgOrderList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgOrderList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgOrderList.RowTemplate.Height = 21
        Me.dgOrderList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgOrderList.Size = New System.Drawing.Size(1230, 450)
        Me.dgOrderList.TabIndex = 1
        '
        'colOrderNo
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colOrderNo.DefaultCellStyle = DataGridViewCellStyle7
        Me.colOrderNo.FillWeight = 8.0!
        Me.colOrderNo.HeaderText = "Request number"
        Me.colOrderNo.Name = "colOrderNo"
        Me.colOrderNo.ReadOnly = True
        Me.colOrderNo.Width = 135
        '
        'colOrderDate
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colOrderDate.DefaultCellStyle = DataGridViewCellStyle8
        Me.colOrderDate.FillWeight = 7.0!
        Me.colOrderDate.HeaderText = "Request date"
        Me.colOrderDate.Name = "colOrderDate"
        Me.colOrderDate.ReadOnly = True
        '
        'colPatientId
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colPatientId.DefaultCellStyle = DataGridViewCellStyle10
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
        Me.colPatientNm.Width = 112
        '
        'colTimezone
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colTimezone.DefaultCellStyle = DataGridViewCellStyle12
        Me.colTimezone.FillWeight = 10.0!
        Me.colTimezone.HeaderText = "Time zone"
        Me.colTimezone.Name = "colTimezone"
        Me.colTimezone.ReadOnly = True
        Me.colTimezone.Width = 75
        '
        'colOrderStatus
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colOrderStatus.DefaultCellStyle = DataGridViewCellStyle14
        Me.colOrderStatus.HeaderText = "Request category"
        Me.colOrderStatus.Name = "colOrderStatus"
        Me.colOrderStatus.ReadOnly = True
        Me.colOrderStatus.Width = 84
        '
        'colEntryType
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colEntryType.DefaultCellStyle = DataGridViewCellStyle15
        Me.colEntryType.FillWeight = 7.0!
        Me.colEntryType.HeaderText = "Registration category"
        Me.colEntryType.Name = "colEntryType"
        Me.colEntryType.ReadOnly = True
        Me.colEntryType.Width = 84
        '
        'colLastAccessDateTime
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colLastAccessDateTime.DefaultCellStyle = DataGridViewCellStyle17
        Me.colLastAccessDateTime.HeaderText = "Created"
        Me.colLastAccessDateTime.Name = "colLastAccessDateTime"
        Me.colLastAccessDateTime.ReadOnly = True
        Me.colLastAccessDateTime.Width = 152
        '
        'colCompleteStatus
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCompleteStatus.DefaultCellStyle = DataGridViewCellStyle19
        Me.colCompleteStatus.HeaderText = "Complete classification"
        Me.colCompleteStatus.Name = "colCompleteStatus"
        Me.colCompleteStatus.ReadOnly = True
        Me.colCompleteStatus.Width = 84
        '
        'colCompleteDateTime
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCompleteDateTime.DefaultCellStyle = DataGridViewCellStyle18
        Me.colCompleteDateTime.HeaderText = "Complete date/time"
        Me.colCompleteDateTime.Name = "colCompleteDateTime"
        Me.colCompleteDateTime.ReadOnly = True
        Me.colCompleteDateTime.Width = 152
        '
        'colOrderStatusValue
        '
        Me.colOrderStatusValue.HeaderText = "ORDER_STATUS"
        Me.colOrderStatusValue.Name = "colOrderStatusValue"
        Me.colOrderStatusValue.Visible = False
        '
        'checkDiff
        '
        Me.checkDiff.AutoSize = True
        Me.checkDiff.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.checkDiff.ForeColor = System.Drawing.Color.White
        Me.checkDiff.Location = New System.Drawing.Point(1084, 190)
        Me.checkDiff.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.checkDiff.Name = "checkDiff"
        Me.checkDiff.Size = New System.Drawing.Size(132, 24)
        Me.checkDiff.TabIndex = 5
        Me.checkDiff.Text = "無効データを抽出"
        Me.checkDiff.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.checkDiff.UseVisualStyleBackColor = True
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.dtpOrderDate)
        Me.grpSearch.Controls.Add(Me.Label5)
        Me.grpSearch.Controls.Add(Me.cmbCompleteStatus)
        Me.grpSearch.Controls.Add(Me.Label4)
        Me.grpSearch.Controls.Add(Me.cmbRegistKbn)
        Me.grpSearch.Controls.Add(Me.Label3)
        Me.grpSearch.Controls.Add(Me.cmbOrderTz)
        Me.grpSearch.Controls.Add(Me.Label1)
        Me.grpSearch.Controls.Add(Me.cmbOrderStatus)
        Me.grpSearch.Controls.Add(Me.lblOrderStatus)
        Me.grpSearch.Controls.Add(Me.txtOrderNo)
        Me.grpSearch.Controls.Add(Me.lblOrderNo)
        Me.grpSearch.Controls.Add(Me.btnClear)
        Me.grpSearch.Controls.Add(Me.btnSearch)
        Me.grpSearch.Controls.Add(Me.txtPatientId)
        Me.grpSearch.Controls.Add(Me.lblPatientId)
        Me.grpSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpSearch.ForeColor = System.Drawing.Color.White
        Me.grpSearch.Location = New System.Drawing.Point(19, 12)
        Me.grpSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Size = New System.Drawing.Size(922, 174)
        Me.grpSearch.TabIndex = 0
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "依頼検索"
        '
        'dtpOrderDate
        '
        Me.dtpOrderDate.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpOrderDate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dtpOrderDate.Location = New System.Drawing.Point(129, 95)
        Me.dtpOrderDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpOrderDate.Name = "dtpOrderDate"
        Me.dtpOrderDate.Size = New System.Drawing.Size(159, 27)
        Me.dtpOrderDate.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(414, 104)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(154, 20)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "Complete classification"
        '
        'cmbCompleteStatus
        '
        Me.cmbCompleteStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCompleteStatus.FormattingEnabled = True
        Me.cmbCompleteStatus.Location = New System.Drawing.Point(497, 101)
        Me.cmbCompleteStatus.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbCompleteStatus.Name = "cmbCompleteStatus"
        Me.cmbCompleteStatus.Size = New System.Drawing.Size(250, 28)
        Me.cmbCompleteStatus.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(414, 65)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 20)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Registration category"
        '
        'cmbRegistKbn
        '
        Me.cmbRegistKbn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegistKbn.FormattingEnabled = True
        Me.cmbRegistKbn.Location = New System.Drawing.Point(497, 62)
        Me.cmbRegistKbn.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbRegistKbn.Name = "cmbRegistKbn"
        Me.cmbRegistKbn.Size = New System.Drawing.Size(250, 28)
        Me.cmbRegistKbn.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(20, 136)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(163, 20)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Measurement time zone"
        '
        'cmbOrderTz
        '
        Me.cmbOrderTz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderTz.FormattingEnabled = True
        Me.cmbOrderTz.Location = New System.Drawing.Point(129, 131)
        Me.cmbOrderTz.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbOrderTz.Name = "cmbOrderTz"
        Me.cmbOrderTz.Size = New System.Drawing.Size(250, 28)
        Me.cmbOrderTz.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(414, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 20)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Request category"
        '
        'cmbOrderStatus
        '
        Me.cmbOrderStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderStatus.FormattingEnabled = True
        Me.cmbOrderStatus.Location = New System.Drawing.Point(497, 24)
        Me.cmbOrderStatus.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbOrderStatus.Name = "cmbOrderStatus"
        Me.cmbOrderStatus.Size = New System.Drawing.Size(250, 28)
        Me.cmbOrderStatus.TabIndex = 1
        '
        'lblOrderStatus
        '
        Me.lblOrderStatus.AutoSize = True
        Me.lblOrderStatus.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderStatus.ForeColor = System.Drawing.Color.White
        Me.lblOrderStatus.Location = New System.Drawing.Point(20, 101)
        Me.lblOrderStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderStatus.Name = "lblOrderStatus"
        Me.lblOrderStatus.Size = New System.Drawing.Size(94, 20)
        Me.lblOrderStatus.TabIndex = 36
        Me.lblOrderStatus.Text = "Request date"
        '
        'txtOrderNo
        '
        Me.txtOrderNo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOrderNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtOrderNo.Location = New System.Drawing.Point(129, 24)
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
        Me.lblOrderNo.Location = New System.Drawing.Point(20, 30)
        Me.lblOrderNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderNo.Name = "lblOrderNo"
        Me.lblOrderNo.Size = New System.Drawing.Size(114, 20)
        Me.lblOrderNo.TabIndex = 34
        Me.lblOrderNo.Text = "Request number"
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(773, 75)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
        Me.btnSearch.Location = New System.Drawing.Point(774, 22)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(123, 38)
        Me.btnSearch.TabIndex = 10
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPatientId
        '
        Me.txtPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPatientId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPatientId.Location = New System.Drawing.Point(129, 59)
        Me.txtPatientId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPatientId.MaxLength = 15
        Me.txtPatientId.Name = "txtPatientId"
        Me.txtPatientId.Size = New System.Drawing.Size(250, 27)
        Me.txtPatientId.TabIndex = 2
        '
        'lblPatientId
        '
        Me.lblPatientId.AutoSize = True
        Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientId.ForeColor = System.Drawing.Color.White
        Me.lblPatientId.Location = New System.Drawing.Point(20, 64)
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
        Me.lblDataCount2.Location = New System.Drawing.Point(132, 185)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(96, 33)
        Me.lblDataCount2.TabIndex = 118
        Me.lblDataCount2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDataCount
        '
        Me.lblDataCount.AutoSize = True
        Me.lblDataCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount.ForeColor = System.Drawing.Color.White
        Me.lblDataCount.Location = New System.Drawing.Point(15, 191)
        Me.lblDataCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.Size = New System.Drawing.Size(155, 20)
        Me.lblDataCount.TabIndex = 117
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.Transparent
        Me.btnPrint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Image = My.Resources.Resources.btnNormal
        Me.btnPrint.Location = New System.Drawing.Point(975, 71)
        Me.btnPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(123, 38)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRegist
        '
        Me.btnRegist.BackColor = System.Drawing.Color.Transparent
        Me.btnRegist.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRegist.ForeColor = System.Drawing.Color.White
        Me.btnRegist.Image = My.Resources.Resources.btnNormal
        Me.btnRegist.Location = New System.Drawing.Point(975, 18)
        Me.btnRegist.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.Size = New System.Drawing.Size(123, 38)
        Me.btnRegist.TabIndex = 2
        Me.btnRegist.Text = "New registry"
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
        Me.btnCloseDummy.TabIndex = 119
        Me.btnCloseDummy.TabStop = False
        Me.btnCloseDummy.Text = "Close"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'FormSubOrderList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.dgOrderList)
        Me.Controls.Add(Me.checkDiff)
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
        Me.Name = "FormSubOrderList"
        Me.Text = "依頼データ一覧"
        CType(Me.dgOrderList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgOrderList As System.Windows.Forms.DataGridView
    Friend WithEvents checkDiff As System.Windows.Forms.CheckBox
    Friend WithEvents btnPrint As System.Windows.Forms.Label
    Friend WithEvents btnRegist As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrderStatus As System.Windows.Forms.Label
    Friend WithEvents txtOrderNo As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderNo As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Label
    Friend WithEvents txtPatientId As System.Windows.Forms.TextBox
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbRegistKbn As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbOrderTz As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbOrderStatus As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbCompleteStatus As System.Windows.Forms.ComboBox
    Friend WithEvents dtpOrderDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents colOrderNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientNm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimezone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEntryType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLastAccessDateTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompleteStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompleteDateTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderStatusValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
End Class
