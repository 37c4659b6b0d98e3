<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSubUnregistDetail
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubUnregistDetail))
		Me.grpSearch = New System.Windows.Forms.GroupBox()
		Me.lblErrorT = New System.Windows.Forms.Label()
		Me.lblRegistKbn = New System.Windows.Forms.Label()
		Me.lblRegistKbnT = New System.Windows.Forms.Label()
		Me.lblOrderDateValue = New System.Windows.Forms.Label()
		Me.lblTimeZoneValue = New System.Windows.Forms.Label()
		Me.btnOrderDelete = New System.Windows.Forms.Label()
		Me.lblCompleteStatus = New System.Windows.Forms.Label()
		Me.lblCompleteDate = New System.Windows.Forms.Label()
		Me.lblEntryDate = New System.Windows.Forms.Label()
		Me.lblOrderStatus = New System.Windows.Forms.Label()
		Me.lblTimeZone = New System.Windows.Forms.Label()
		Me.lblPatientName = New System.Windows.Forms.Label()
		Me.lblPatientId = New System.Windows.Forms.Label()
		Me.lblOrderDate = New System.Windows.Forms.Label()
		Me.lblOrderNo = New System.Windows.Forms.Label()
		Me.lblCompleteDateT = New System.Windows.Forms.Label()
		Me.lblCompleteStatusT = New System.Windows.Forms.Label()
		Me.lblTimeZoneT = New System.Windows.Forms.Label()
		Me.lblOrderNoT = New System.Windows.Forms.Label()
		Me.lblOrderDateT = New System.Windows.Forms.Label()
		Me.lblEntryDateT = New System.Windows.Forms.Label()
		Me.btnRegist = New System.Windows.Forms.Label()
		Me.lblPatientNameT = New System.Windows.Forms.Label()
		Me.lblOrderStatusT = New System.Windows.Forms.Label()
		Me.lblPatientIdT = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.lblError1 = New System.Windows.Forms.Label()
		Me.btnDelete = New System.Windows.Forms.Label()
		Me.btnClose = New System.Windows.Forms.Label()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.lblSendFlgRes = New System.Windows.Forms.Label()
		Me.lblLotNoRes = New System.Windows.Forms.Label()
		Me.lblSerialNoRes = New System.Windows.Forms.Label()
		Me.lblHlFlgRes = New System.Windows.Forms.Label()
		Me.lblMarkRes = New System.Windows.Forms.Label()
		Me.lblUserNameRes = New System.Windows.Forms.Label()
		Me.lblUserIdRes = New System.Windows.Forms.Label()
		Me.lblGlucoseRes = New System.Windows.Forms.Label()
		Me.lblTimezoneRes = New System.Windows.Forms.Label()
		Me.lblPatientNameRes = New System.Windows.Forms.Label()
		Me.lblPatientIdRes = New System.Windows.Forms.Label()
		Me.lblOrderTimeRes = New System.Windows.Forms.Label()
		Me.lblOrderDateRes = New System.Windows.Forms.Label()
		Me.lblOrderNoRes = New System.Windows.Forms.Label()
		Me.lblSerialNoResT = New System.Windows.Forms.Label()
		Me.lblUserIdResT = New System.Windows.Forms.Label()
		Me.lblUserNameResT = New System.Windows.Forms.Label()
		Me.lblSendFlgResT = New System.Windows.Forms.Label()
		Me.lblHlFlgResT = New System.Windows.Forms.Label()
		Me.lblLotNoResT = New System.Windows.Forms.Label()
		Me.lblMarkResT = New System.Windows.Forms.Label()
		Me.lblPatientNameResT = New System.Windows.Forms.Label()
		Me.lblOrderNoResT = New System.Windows.Forms.Label()
		Me.lblOrderDateResT = New System.Windows.Forms.Label()
		Me.lblGlucoseResT = New System.Windows.Forms.Label()
		Me.lblPatientIdResT = New System.Windows.Forms.Label()
		Me.lblTimezoneResT = New System.Windows.Forms.Label()
		Me.lblOrderTimeResT = New System.Windows.Forms.Label()
		Me.btnCloseDummy = New System.Windows.Forms.Button()
		Me.grpSearch.SuspendLayout
		Me.GroupBox2.SuspendLayout
		Me.GroupBox1.SuspendLayout
		Me.SuspendLayout
		'
		'grpSearch
		'
		Me.grpSearch.Controls.Add(Me.lblErrorT)
		Me.grpSearch.Controls.Add(Me.lblRegistKbn)
		Me.grpSearch.Controls.Add(Me.lblRegistKbnT)
		Me.grpSearch.Controls.Add(Me.lblOrderDateValue)
		Me.grpSearch.Controls.Add(Me.lblTimeZoneValue)
		Me.grpSearch.Controls.Add(Me.btnOrderDelete)
		Me.grpSearch.Controls.Add(Me.lblCompleteStatus)
		Me.grpSearch.Controls.Add(Me.lblCompleteDate)
		Me.grpSearch.Controls.Add(Me.lblEntryDate)
		Me.grpSearch.Controls.Add(Me.lblOrderStatus)
		Me.grpSearch.Controls.Add(Me.lblTimeZone)
		Me.grpSearch.Controls.Add(Me.lblPatientName)
		Me.grpSearch.Controls.Add(Me.lblPatientId)
		Me.grpSearch.Controls.Add(Me.lblOrderDate)
		Me.grpSearch.Controls.Add(Me.lblOrderNo)
		Me.grpSearch.Controls.Add(Me.lblCompleteDateT)
		Me.grpSearch.Controls.Add(Me.lblCompleteStatusT)
		Me.grpSearch.Controls.Add(Me.lblTimeZoneT)
		Me.grpSearch.Controls.Add(Me.lblOrderNoT)
		Me.grpSearch.Controls.Add(Me.lblOrderDateT)
		Me.grpSearch.Controls.Add(Me.lblEntryDateT)
		Me.grpSearch.Controls.Add(Me.btnRegist)
		Me.grpSearch.Controls.Add(Me.lblPatientNameT)
		Me.grpSearch.Controls.Add(Me.lblOrderStatusT)
		Me.grpSearch.Controls.Add(Me.lblPatientIdT)
		Me.grpSearch.Controls.Add(Me.GroupBox2)
		Me.grpSearch.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.grpSearch.ForeColor = System.Drawing.Color.White
		Me.grpSearch.Location = New System.Drawing.Point(16, 14)
		Me.grpSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.grpSearch.Name = "grpSearch"
		Me.grpSearch.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.grpSearch.Size = New System.Drawing.Size(586, 533)
		Me.grpSearch.TabIndex = 0
		Me.grpSearch.TabStop = false
		Me.grpSearch.Text = "Request data details"
		'
		'lblErrorT
		'
		Me.lblErrorT.AutoSize = true
		Me.lblErrorT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblErrorT.ForeColor = System.Drawing.Color.White
		Me.lblErrorT.Location = New System.Drawing.Point(23, 351)
		Me.lblErrorT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblErrorT.Name = "lblErrorT"
		Me.lblErrorT.Size = New System.Drawing.Size(107, 28)
		Me.lblErrorT.TabIndex = 41
		Me.lblErrorT.Text = "Error details"
		'
		'lblRegistKbn
		'
		Me.lblRegistKbn.AutoSize = true
		Me.lblRegistKbn.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblRegistKbn.ForeColor = System.Drawing.Color.White
		Me.lblRegistKbn.Location = New System.Drawing.Point(149, 214)
		Me.lblRegistKbn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblRegistKbn.Name = "lblRegistKbn"
		Me.lblRegistKbn.Size = New System.Drawing.Size(297, 28)
		Me.lblRegistKbn.TabIndex = 61
		Me.lblRegistKbn.Text = "WWWWWWWWWWWWWWW"
		'
		'lblRegistKbnT
		'
		Me.lblRegistKbnT.AutoSize = true
		Me.lblRegistKbnT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblRegistKbnT.ForeColor = System.Drawing.Color.White
		Me.lblRegistKbnT.Location = New System.Drawing.Point(23, 214)
		Me.lblRegistKbnT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblRegistKbnT.Name = "lblRegistKbnT"
		Me.lblRegistKbnT.Size = New System.Drawing.Size(88, 28)
		Me.lblRegistKbnT.TabIndex = 60
		Me.lblRegistKbnT.Text = "Registration category"
		'
		'lblOrderDateValue
		'
		Me.lblOrderDateValue.AutoSize = true
		Me.lblOrderDateValue.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderDateValue.ForeColor = System.Drawing.Color.White
		Me.lblOrderDateValue.Location = New System.Drawing.Point(532, 280)
		Me.lblOrderDateValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderDateValue.Name = "lblOrderDateValue"
		Me.lblOrderDateValue.Size = New System.Drawing.Size(0, 28)
		Me.lblOrderDateValue.TabIndex = 59
		Me.lblOrderDateValue.Visible = false
		'
		'lblTimeZoneValue
		'
		Me.lblTimeZoneValue.AutoSize = true
		Me.lblTimeZoneValue.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTimeZoneValue.ForeColor = System.Drawing.Color.White
		Me.lblTimeZoneValue.Location = New System.Drawing.Point(446, 178)
		Me.lblTimeZoneValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblTimeZoneValue.Name = "lblTimeZoneValue"
		Me.lblTimeZoneValue.Size = New System.Drawing.Size(24, 28)
		Me.lblTimeZoneValue.TabIndex = 58
		Me.lblTimeZoneValue.Text = "0"
		Me.lblTimeZoneValue.Visible = false
		'
		'btnOrderDelete
		'
		Me.btnOrderDelete.BackColor = System.Drawing.Color.Transparent
		Me.btnOrderDelete.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.btnOrderDelete.ForeColor = System.Drawing.Color.White
		Me.btnOrderDelete.Image = My.Resources.Resources.btnNormal
		Me.btnOrderDelete.Location = New System.Drawing.Point(452, 91)
		Me.btnOrderDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btnOrderDelete.Name = "btnOrderDelete"
		Me.btnOrderDelete.Size = New System.Drawing.Size(123, 38)
		Me.btnOrderDelete.TabIndex = 57
		Me.btnOrderDelete.Text = "Delete request"
		Me.btnOrderDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.btnOrderDelete.Visible = false
		'
		'lblCompleteStatus
		'
		Me.lblCompleteStatus.AutoSize = true
		Me.lblCompleteStatus.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblCompleteStatus.ForeColor = System.Drawing.Color.White
		Me.lblCompleteStatus.Location = New System.Drawing.Point(149, 307)
		Me.lblCompleteStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblCompleteStatus.Name = "lblCompleteStatus"
		Me.lblCompleteStatus.Size = New System.Drawing.Size(297, 28)
		Me.lblCompleteStatus.TabIndex = 53
		Me.lblCompleteStatus.Text = "WWWWWWWWWWWWWWW"
		'
		'lblCompleteDate
		'
		Me.lblCompleteDate.AutoSize = true
		Me.lblCompleteDate.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblCompleteDate.ForeColor = System.Drawing.Color.White
		Me.lblCompleteDate.Location = New System.Drawing.Point(149, 283)
		Me.lblCompleteDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblCompleteDate.Name = "lblCompleteDate"
		Me.lblCompleteDate.Size = New System.Drawing.Size(297, 28)
		Me.lblCompleteDate.TabIndex = 52
		Me.lblCompleteDate.Text = "WWWWWWWWWWWWWWW"
		'
		'lblEntryDate
		'
		Me.lblEntryDate.AutoSize = true
		Me.lblEntryDate.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblEntryDate.ForeColor = System.Drawing.Color.White
		Me.lblEntryDate.Location = New System.Drawing.Point(149, 239)
		Me.lblEntryDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblEntryDate.Name = "lblEntryDate"
		Me.lblEntryDate.Size = New System.Drawing.Size(297, 28)
		Me.lblEntryDate.TabIndex = 51
		Me.lblEntryDate.Text = "WWWWWWWWWWWWWWW"
		'
		'lblOrderStatus
		'
		Me.lblOrderStatus.AutoSize = true
		Me.lblOrderStatus.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderStatus.ForeColor = System.Drawing.Color.White
		Me.lblOrderStatus.Location = New System.Drawing.Point(149, 83)
		Me.lblOrderStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderStatus.Name = "lblOrderStatus"
		Me.lblOrderStatus.Size = New System.Drawing.Size(297, 28)
		Me.lblOrderStatus.TabIndex = 50
		Me.lblOrderStatus.Text = "WWWWWWWWWWWWWWW"
		'
		'lblTimeZone
		'
		Me.lblTimeZone.AutoSize = true
		Me.lblTimeZone.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTimeZone.ForeColor = System.Drawing.Color.White
		Me.lblTimeZone.Location = New System.Drawing.Point(149, 169)
		Me.lblTimeZone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblTimeZone.Name = "lblTimeZone"
		Me.lblTimeZone.Size = New System.Drawing.Size(297, 28)
		Me.lblTimeZone.TabIndex = 49
		Me.lblTimeZone.Text = "WWWWWWWWWWWWWWW"
		'
		'lblPatientName
		'
		Me.lblPatientName.AutoSize = true
		Me.lblPatientName.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientName.ForeColor = System.Drawing.Color.White
		Me.lblPatientName.Location = New System.Drawing.Point(149, 147)
		Me.lblPatientName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientName.Name = "lblPatientName"
		Me.lblPatientName.Size = New System.Drawing.Size(297, 28)
		Me.lblPatientName.TabIndex = 48
		Me.lblPatientName.Text = "WWWWWWWWWWWWWWW"
		'
		'lblPatientId
		'
		Me.lblPatientId.AutoSize = true
		Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientId.ForeColor = System.Drawing.Color.White
		Me.lblPatientId.Location = New System.Drawing.Point(149, 125)
		Me.lblPatientId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientId.Name = "lblPatientId"
		Me.lblPatientId.Size = New System.Drawing.Size(297, 28)
		Me.lblPatientId.TabIndex = 47
		Me.lblPatientId.Text = "WWWWWWWWWWWWWWW"
		'
		'lblOrderDate
		'
		Me.lblOrderDate.AutoSize = true
		Me.lblOrderDate.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderDate.ForeColor = System.Drawing.Color.White
		Me.lblOrderDate.Location = New System.Drawing.Point(149, 59)
		Me.lblOrderDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderDate.Name = "lblOrderDate"
		Me.lblOrderDate.Size = New System.Drawing.Size(297, 28)
		Me.lblOrderDate.TabIndex = 46
		Me.lblOrderDate.Text = "WWWWWWWWWWWWWWW"
		'
		'lblOrderNo
		'
		Me.lblOrderNo.AutoSize = true
		Me.lblOrderNo.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderNo.ForeColor = System.Drawing.Color.White
		Me.lblOrderNo.Location = New System.Drawing.Point(149, 36)
		Me.lblOrderNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderNo.Name = "lblOrderNo"
		Me.lblOrderNo.Size = New System.Drawing.Size(297, 28)
		Me.lblOrderNo.TabIndex = 45
		Me.lblOrderNo.Text = "WWWWWWWWWWWWWWW"
		'
		'lblCompleteDateT
		'
		Me.lblCompleteDateT.AutoSize = true
		Me.lblCompleteDateT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblCompleteDateT.ForeColor = System.Drawing.Color.White
		Me.lblCompleteDateT.Location = New System.Drawing.Point(23, 283)
		Me.lblCompleteDateT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblCompleteDateT.Name = "lblCompleteDateT"
		Me.lblCompleteDateT.Size = New System.Drawing.Size(88, 28)
		Me.lblCompleteDateT.TabIndex = 42
		Me.lblCompleteDateT.Tag = ""
		Me.lblCompleteDateT.Text = "Complete date/time"
		'
		'lblCompleteStatusT
		'
		Me.lblCompleteStatusT.AutoSize = true
		Me.lblCompleteStatusT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblCompleteStatusT.ForeColor = System.Drawing.Color.White
		Me.lblCompleteStatusT.Location = New System.Drawing.Point(23, 307)
		Me.lblCompleteStatusT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblCompleteStatusT.Name = "lblCompleteStatusT"
		Me.lblCompleteStatusT.Size = New System.Drawing.Size(88, 28)
		Me.lblCompleteStatusT.TabIndex = 40
		Me.lblCompleteStatusT.Text = "Complete classification"
		'
		'lblTimeZoneT
		'
		Me.lblTimeZoneT.AutoSize = true
		Me.lblTimeZoneT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTimeZoneT.ForeColor = System.Drawing.Color.White
		Me.lblTimeZoneT.Location = New System.Drawing.Point(23, 169)
		Me.lblTimeZoneT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblTimeZoneT.Name = "lblTimeZoneT"
		Me.lblTimeZoneT.Size = New System.Drawing.Size(107, 28)
		Me.lblTimeZoneT.TabIndex = 36
		Me.lblTimeZoneT.Text = "Measurement time zone"
		'
		'lblOrderNoT
		'
		Me.lblOrderNoT.AutoSize = true
		Me.lblOrderNoT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderNoT.ForeColor = System.Drawing.Color.White
		Me.lblOrderNoT.Location = New System.Drawing.Point(23, 36)
		Me.lblOrderNoT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderNoT.Name = "lblOrderNoT"
		Me.lblOrderNoT.Size = New System.Drawing.Size(88, 28)
		Me.lblOrderNoT.TabIndex = 34
		Me.lblOrderNoT.Text = "Request number"
		'
		'lblOrderDateT
		'
		Me.lblOrderDateT.AutoSize = true
		Me.lblOrderDateT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderDateT.ForeColor = System.Drawing.Color.White
		Me.lblOrderDateT.Location = New System.Drawing.Point(23, 59)
		Me.lblOrderDateT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderDateT.Name = "lblOrderDateT"
		Me.lblOrderDateT.Size = New System.Drawing.Size(107, 28)
		Me.lblOrderDateT.TabIndex = 29
		Me.lblOrderDateT.Text = "Request date"
		'
		'lblEntryDateT
		'
		Me.lblEntryDateT.AutoSize = true
		Me.lblEntryDateT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblEntryDateT.ForeColor = System.Drawing.Color.White
		Me.lblEntryDateT.Location = New System.Drawing.Point(23, 239)
		Me.lblEntryDateT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblEntryDateT.Name = "lblEntryDateT"
		Me.lblEntryDateT.Size = New System.Drawing.Size(88, 28)
		Me.lblEntryDateT.TabIndex = 32
		Me.lblEntryDateT.Text = "Created"
		'
		'btnRegist
		'
		Me.btnRegist.BackColor = System.Drawing.Color.Transparent
		Me.btnRegist.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.btnRegist.ForeColor = System.Drawing.Color.White
		Me.btnRegist.Image = My.Resources.Resources.btnNormal
		Me.btnRegist.Location = New System.Drawing.Point(452, 36)
		Me.btnRegist.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btnRegist.Name = "btnRegist"
		Me.btnRegist.Size = New System.Drawing.Size(123, 38)
		Me.btnRegist.TabIndex = 10
		Me.btnRegist.Text = "Create New"
		Me.btnRegist.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblPatientNameT
		'
		Me.lblPatientNameT.AutoSize = true
		Me.lblPatientNameT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientNameT.ForeColor = System.Drawing.Color.White
		Me.lblPatientNameT.Location = New System.Drawing.Point(23, 147)
		Me.lblPatientNameT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientNameT.Name = "lblPatientNameT"
		Me.lblPatientNameT.Size = New System.Drawing.Size(69, 28)
		Me.lblPatientNameT.TabIndex = 27
		Me.lblPatientNameT.Text = "Patient name"
		'
		'lblOrderStatusT
		'
		Me.lblOrderStatusT.AutoSize = true
		Me.lblOrderStatusT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderStatusT.ForeColor = System.Drawing.Color.White
		Me.lblOrderStatusT.Location = New System.Drawing.Point(23, 83)
		Me.lblOrderStatusT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderStatusT.Name = "lblOrderStatusT"
		Me.lblOrderStatusT.Size = New System.Drawing.Size(88, 28)
		Me.lblOrderStatusT.TabIndex = 23
		Me.lblOrderStatusT.Text = "Request category"
		'
		'lblPatientIdT
		'
		Me.lblPatientIdT.AutoSize = true
		Me.lblPatientIdT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientIdT.ForeColor = System.Drawing.Color.White
		Me.lblPatientIdT.Location = New System.Drawing.Point(23, 125)
		Me.lblPatientIdT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientIdT.Name = "lblPatientIdT"
		Me.lblPatientIdT.Size = New System.Drawing.Size(72, 28)
		Me.lblPatientIdT.TabIndex = 25
		Me.lblPatientIdT.Text = "Patient ID"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.lblError1)
		Me.GroupBox2.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.GroupBox2.Location = New System.Drawing.Point(28, 370)
		Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.GroupBox2.Size = New System.Drawing.Size(539, 145)
		Me.GroupBox2.TabIndex = 56
		Me.GroupBox2.TabStop = false
		'
		'lblError1
		'
		Me.lblError1.AutoSize = true
		Me.lblError1.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblError1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.lblError1.Location = New System.Drawing.Point(13, 38)
		Me.lblError1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblError1.Name = "lblError1"
		Me.lblError1.Size = New System.Drawing.Size(297, 28)
		Me.lblError1.TabIndex = 54
		Me.lblError1.Text = "WWWWWWWWWWWWWWW"
		'
		'btnDelete
		'
		Me.btnDelete.BackColor = System.Drawing.Color.Transparent
		Me.btnDelete.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.btnDelete.ForeColor = System.Drawing.Color.White
		Me.btnDelete.Image = My.Resources.Resources.btnNormal
		Me.btnDelete.Location = New System.Drawing.Point(1120, 94)
		Me.btnDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btnDelete.Name = "btnDelete"
		Me.btnDelete.Size = New System.Drawing.Size(123, 38)
		Me.btnDelete.TabIndex = 3
		Me.btnDelete.Text = "Delete"
		Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'btnClose
		'
		Me.btnClose.BackColor = System.Drawing.Color.Transparent
		Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.btnClose.ForeColor = System.Drawing.Color.White
		Me.btnClose.Image = My.Resources.Resources.btnNormal
		Me.btnClose.Location = New System.Drawing.Point(1120, 27)
		Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(123, 38)
		Me.btnClose.TabIndex = 2
		Me.btnClose.Text = "Close"
		Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.lblSendFlgRes)
		Me.GroupBox1.Controls.Add(Me.lblLotNoRes)
		Me.GroupBox1.Controls.Add(Me.lblSerialNoRes)
		Me.GroupBox1.Controls.Add(Me.lblHlFlgRes)
		Me.GroupBox1.Controls.Add(Me.lblMarkRes)
		Me.GroupBox1.Controls.Add(Me.lblUserNameRes)
		Me.GroupBox1.Controls.Add(Me.lblUserIdRes)
		Me.GroupBox1.Controls.Add(Me.lblGlucoseRes)
		Me.GroupBox1.Controls.Add(Me.lblTimezoneRes)
		Me.GroupBox1.Controls.Add(Me.lblPatientNameRes)
		Me.GroupBox1.Controls.Add(Me.lblPatientIdRes)
		Me.GroupBox1.Controls.Add(Me.lblOrderTimeRes)
		Me.GroupBox1.Controls.Add(Me.lblOrderDateRes)
		Me.GroupBox1.Controls.Add(Me.lblOrderNoRes)
		Me.GroupBox1.Controls.Add(Me.lblSerialNoResT)
		Me.GroupBox1.Controls.Add(Me.lblUserIdResT)
		Me.GroupBox1.Controls.Add(Me.lblUserNameResT)
		Me.GroupBox1.Controls.Add(Me.lblSendFlgResT)
		Me.GroupBox1.Controls.Add(Me.lblHlFlgResT)
		Me.GroupBox1.Controls.Add(Me.lblLotNoResT)
		Me.GroupBox1.Controls.Add(Me.lblMarkResT)
		Me.GroupBox1.Controls.Add(Me.lblPatientNameResT)
		Me.GroupBox1.Controls.Add(Me.lblOrderNoResT)
		Me.GroupBox1.Controls.Add(Me.lblOrderDateResT)
		Me.GroupBox1.Controls.Add(Me.lblGlucoseResT)
		Me.GroupBox1.Controls.Add(Me.lblPatientIdResT)
		Me.GroupBox1.Controls.Add(Me.lblTimezoneResT)
		Me.GroupBox1.Controls.Add(Me.lblOrderTimeResT)
		Me.GroupBox1.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.GroupBox1.ForeColor = System.Drawing.Color.White
		Me.GroupBox1.Location = New System.Drawing.Point(616, 15)
		Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.GroupBox1.Size = New System.Drawing.Size(491, 532)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = false
		Me.GroupBox1.Text = "Detailed measurement results"
		'
		'lblSendFlgRes
		'
		Me.lblSendFlgRes.AutoSize = true
		Me.lblSendFlgRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblSendFlgRes.ForeColor = System.Drawing.Color.White
		Me.lblSendFlgRes.Location = New System.Drawing.Point(163, 426)
		Me.lblSendFlgRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblSendFlgRes.Name = "lblSendFlgRes"
		Me.lblSendFlgRes.Size = New System.Drawing.Size(297, 28)
		Me.lblSendFlgRes.TabIndex = 57
		Me.lblSendFlgRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblLotNoRes
		'
		Me.lblLotNoRes.AutoSize = true
		Me.lblLotNoRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblLotNoRes.ForeColor = System.Drawing.Color.White
		Me.lblLotNoRes.Location = New System.Drawing.Point(163, 389)
		Me.lblLotNoRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLotNoRes.Name = "lblLotNoRes"
		Me.lblLotNoRes.Size = New System.Drawing.Size(297, 28)
		Me.lblLotNoRes.TabIndex = 56
		Me.lblLotNoRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblSerialNoRes
		'
		Me.lblSerialNoRes.AutoSize = true
		Me.lblSerialNoRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblSerialNoRes.ForeColor = System.Drawing.Color.White
		Me.lblSerialNoRes.Location = New System.Drawing.Point(163, 366)
		Me.lblSerialNoRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblSerialNoRes.Name = "lblSerialNoRes"
		Me.lblSerialNoRes.Size = New System.Drawing.Size(297, 28)
		Me.lblSerialNoRes.TabIndex = 55
		Me.lblSerialNoRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblHlFlgRes
		'
		Me.lblHlFlgRes.AutoSize = true
		Me.lblHlFlgRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblHlFlgRes.ForeColor = System.Drawing.Color.White
		Me.lblHlFlgRes.Location = New System.Drawing.Point(163, 244)
		Me.lblHlFlgRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblHlFlgRes.Name = "lblHlFlgRes"
		Me.lblHlFlgRes.Size = New System.Drawing.Size(297, 28)
		Me.lblHlFlgRes.TabIndex = 54
		Me.lblHlFlgRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblMarkRes
		'
		Me.lblMarkRes.AutoSize = true
		Me.lblMarkRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblMarkRes.ForeColor = System.Drawing.Color.White
		Me.lblMarkRes.Location = New System.Drawing.Point(163, 221)
		Me.lblMarkRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblMarkRes.Name = "lblMarkRes"
		Me.lblMarkRes.Size = New System.Drawing.Size(297, 28)
		Me.lblMarkRes.TabIndex = 53
		Me.lblMarkRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblUserNameRes
		'
		Me.lblUserNameRes.AutoSize = true
		Me.lblUserNameRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblUserNameRes.ForeColor = System.Drawing.Color.White
		Me.lblUserNameRes.Location = New System.Drawing.Point(163, 320)
		Me.lblUserNameRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblUserNameRes.Name = "lblUserNameRes"
		Me.lblUserNameRes.Size = New System.Drawing.Size(297, 28)
		Me.lblUserNameRes.TabIndex = 52
		Me.lblUserNameRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblUserIdRes
		'
		Me.lblUserIdRes.AutoSize = true
		Me.lblUserIdRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblUserIdRes.ForeColor = System.Drawing.Color.White
		Me.lblUserIdRes.Location = New System.Drawing.Point(163, 297)
		Me.lblUserIdRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblUserIdRes.Name = "lblUserIdRes"
		Me.lblUserIdRes.Size = New System.Drawing.Size(297, 28)
		Me.lblUserIdRes.TabIndex = 51
		Me.lblUserIdRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblGlucoseRes
		'
		Me.lblGlucoseRes.AutoSize = true
		Me.lblGlucoseRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblGlucoseRes.ForeColor = System.Drawing.Color.White
		Me.lblGlucoseRes.Location = New System.Drawing.Point(163, 175)
		Me.lblGlucoseRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblGlucoseRes.Name = "lblGlucoseRes"
		Me.lblGlucoseRes.Size = New System.Drawing.Size(297, 28)
		Me.lblGlucoseRes.TabIndex = 50
		Me.lblGlucoseRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblTimezoneRes
		'
		Me.lblTimezoneRes.AutoSize = true
		Me.lblTimezoneRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTimezoneRes.ForeColor = System.Drawing.Color.White
		Me.lblTimezoneRes.Location = New System.Drawing.Point(163, 198)
		Me.lblTimezoneRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblTimezoneRes.Name = "lblTimezoneRes"
		Me.lblTimezoneRes.Size = New System.Drawing.Size(297, 28)
		Me.lblTimezoneRes.TabIndex = 49
		Me.lblTimezoneRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblPatientNameRes
		'
		Me.lblPatientNameRes.AutoSize = true
		Me.lblPatientNameRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientNameRes.ForeColor = System.Drawing.Color.White
		Me.lblPatientNameRes.Location = New System.Drawing.Point(163, 84)
		Me.lblPatientNameRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientNameRes.Name = "lblPatientNameRes"
		Me.lblPatientNameRes.Size = New System.Drawing.Size(297, 28)
		Me.lblPatientNameRes.TabIndex = 48
		Me.lblPatientNameRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblPatientIdRes
		'
		Me.lblPatientIdRes.AutoSize = true
		Me.lblPatientIdRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientIdRes.ForeColor = System.Drawing.Color.White
		Me.lblPatientIdRes.Location = New System.Drawing.Point(163, 62)
		Me.lblPatientIdRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientIdRes.Name = "lblPatientIdRes"
		Me.lblPatientIdRes.Size = New System.Drawing.Size(297, 28)
		Me.lblPatientIdRes.TabIndex = 47
		Me.lblPatientIdRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblOrderTimeRes
		'
		Me.lblOrderTimeRes.AutoSize = true
		Me.lblOrderTimeRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderTimeRes.ForeColor = System.Drawing.Color.White
		Me.lblOrderTimeRes.Location = New System.Drawing.Point(163, 152)
		Me.lblOrderTimeRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderTimeRes.Name = "lblOrderTimeRes"
		Me.lblOrderTimeRes.Size = New System.Drawing.Size(297, 28)
		Me.lblOrderTimeRes.TabIndex = 46
		Me.lblOrderTimeRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblOrderDateRes
		'
		Me.lblOrderDateRes.AutoSize = true
		Me.lblOrderDateRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderDateRes.ForeColor = System.Drawing.Color.White
		Me.lblOrderDateRes.Location = New System.Drawing.Point(163, 129)
		Me.lblOrderDateRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderDateRes.Name = "lblOrderDateRes"
		Me.lblOrderDateRes.Size = New System.Drawing.Size(297, 28)
		Me.lblOrderDateRes.TabIndex = 45
		Me.lblOrderDateRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblOrderNoRes
		'
		Me.lblOrderNoRes.AutoSize = true
		Me.lblOrderNoRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderNoRes.ForeColor = System.Drawing.Color.White
		Me.lblOrderNoRes.Location = New System.Drawing.Point(163, 37)
		Me.lblOrderNoRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderNoRes.Name = "lblOrderNoRes"
		Me.lblOrderNoRes.Size = New System.Drawing.Size(297, 28)
		Me.lblOrderNoRes.TabIndex = 44
		Me.lblOrderNoRes.Text = "WWWWWWWWWWWWWWW"
		'
		'lblSerialNoResT
		'
		Me.lblSerialNoResT.AutoSize = true
		Me.lblSerialNoResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblSerialNoResT.ForeColor = System.Drawing.Color.White
		Me.lblSerialNoResT.Location = New System.Drawing.Point(27, 366)
		Me.lblSerialNoResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblSerialNoResT.Name = "lblSerialNoResT"
		Me.lblSerialNoResT.Size = New System.Drawing.Size(126, 28)
		Me.lblSerialNoResT.TabIndex = 43
		Me.lblSerialNoResT.Text = "Serial number"
		'
		'lblUserIdResT
		'
		Me.lblUserIdResT.AutoSize = true
		Me.lblUserIdResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblUserIdResT.ForeColor = System.Drawing.Color.White
		Me.lblUserIdResT.Location = New System.Drawing.Point(27, 297)
		Me.lblUserIdResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblUserIdResT.Name = "lblUserIdResT"
		Me.lblUserIdResT.Size = New System.Drawing.Size(91, 28)
		Me.lblUserIdResT.TabIndex = 42
		Me.lblUserIdResT.Text = "HCP ID"
		'
		'lblUserNameResT
		'
		Me.lblUserNameResT.AutoSize = true
		Me.lblUserNameResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblUserNameResT.ForeColor = System.Drawing.Color.White
		Me.lblUserNameResT.Location = New System.Drawing.Point(27, 320)
		Me.lblUserNameResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblUserNameResT.Name = "lblUserNameResT"
		Me.lblUserNameResT.Size = New System.Drawing.Size(88, 28)
		Me.lblUserNameResT.TabIndex = 40
		Me.lblUserNameResT.Text = "HCP name"
		'
		'lblSendFlgResT
		'
		Me.lblSendFlgResT.AutoSize = true
		Me.lblSendFlgResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblSendFlgResT.ForeColor = System.Drawing.Color.White
		Me.lblSendFlgResT.Location = New System.Drawing.Point(27, 426)
		Me.lblSendFlgResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblSendFlgResT.Name = "lblSendFlgResT"
		Me.lblSendFlgResT.Size = New System.Drawing.Size(50, 28)
		Me.lblSendFlgResT.TabIndex = 41
		Me.lblSendFlgResT.Text = "Send"
		'
		'lblHlFlgResT
		'
		Me.lblHlFlgResT.AutoSize = true
		Me.lblHlFlgResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblHlFlgResT.ForeColor = System.Drawing.Color.White
		Me.lblHlFlgResT.Location = New System.Drawing.Point(27, 244)
		Me.lblHlFlgResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblHlFlgResT.Name = "lblHlFlgResT"
		Me.lblHlFlgResT.Size = New System.Drawing.Size(120, 28)
		Me.lblHlFlgResT.TabIndex = 39
		Me.lblHlFlgResT.Text = "Hi/Lo flag"
		'
		'lblLotNoResT
		'
		Me.lblLotNoResT.AutoSize = true
		Me.lblLotNoResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblLotNoResT.ForeColor = System.Drawing.Color.White
		Me.lblLotNoResT.Location = New System.Drawing.Point(27, 389)
		Me.lblLotNoResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLotNoResT.Name = "lblLotNoResT"
		Me.lblLotNoResT.Size = New System.Drawing.Size(107, 28)
		Me.lblLotNoResT.TabIndex = 37
		Me.lblLotNoResT.Text = "Lot number"
		'
		'lblMarkResT
		'
		Me.lblMarkResT.AutoSize = true
		Me.lblMarkResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblMarkResT.ForeColor = System.Drawing.Color.White
		Me.lblMarkResT.Location = New System.Drawing.Point(27, 221)
		Me.lblMarkResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblMarkResT.Name = "lblMarkResT"
		Me.lblMarkResT.Size = New System.Drawing.Size(69, 28)
		Me.lblMarkResT.TabIndex = 38
		Me.lblMarkResT.Text = "Mark"
		'
		'lblPatientNameResT
		'
		Me.lblPatientNameResT.AutoSize = true
		Me.lblPatientNameResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientNameResT.ForeColor = System.Drawing.Color.White
		Me.lblPatientNameResT.Location = New System.Drawing.Point(27, 84)
		Me.lblPatientNameResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientNameResT.Name = "lblPatientNameResT"
		Me.lblPatientNameResT.Size = New System.Drawing.Size(69, 28)
		Me.lblPatientNameResT.TabIndex = 36
		Me.lblPatientNameResT.Tag = ""
		Me.lblPatientNameResT.Text = "Patient name"
		'
		'lblOrderNoResT
		'
		Me.lblOrderNoResT.AutoSize = true
		Me.lblOrderNoResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderNoResT.ForeColor = System.Drawing.Color.White
		Me.lblOrderNoResT.Location = New System.Drawing.Point(27, 37)
		Me.lblOrderNoResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderNoResT.Name = "lblOrderNoResT"
		Me.lblOrderNoResT.Size = New System.Drawing.Size(88, 28)
		Me.lblOrderNoResT.TabIndex = 34
		Me.lblOrderNoResT.Text = "Request number"
		'
		'lblOrderDateResT
		'
		Me.lblOrderDateResT.AutoSize = true
		Me.lblOrderDateResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderDateResT.ForeColor = System.Drawing.Color.White
		Me.lblOrderDateResT.Location = New System.Drawing.Point(27, 129)
		Me.lblOrderDateResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderDateResT.Name = "lblOrderDateResT"
		Me.lblOrderDateResT.Size = New System.Drawing.Size(69, 28)
		Me.lblOrderDateResT.TabIndex = 29
		Me.lblOrderDateResT.Text = "Measurement date"
		'
		'lblGlucoseResT
		'
		Me.lblGlucoseResT.AutoSize = true
		Me.lblGlucoseResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblGlucoseResT.ForeColor = System.Drawing.Color.White
		Me.lblGlucoseResT.Location = New System.Drawing.Point(27, 175)
		Me.lblGlucoseResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblGlucoseResT.Name = "lblGlucoseResT"
		Me.lblGlucoseResT.Size = New System.Drawing.Size(69, 28)
		Me.lblGlucoseResT.TabIndex = 32
		Me.lblGlucoseResT.Text = "Measurement value"
		'
		'lblPatientIdResT
		'
		Me.lblPatientIdResT.AutoSize = true
		Me.lblPatientIdResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblPatientIdResT.ForeColor = System.Drawing.Color.White
		Me.lblPatientIdResT.Location = New System.Drawing.Point(27, 61)
		Me.lblPatientIdResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPatientIdResT.Name = "lblPatientIdResT"
		Me.lblPatientIdResT.Size = New System.Drawing.Size(72, 28)
		Me.lblPatientIdResT.TabIndex = 27
		Me.lblPatientIdResT.Text = "Patient ID"
		'
		'lblTimezoneResT
		'
		Me.lblTimezoneResT.AutoSize = true
		Me.lblTimezoneResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblTimezoneResT.ForeColor = System.Drawing.Color.White
		Me.lblTimezoneResT.Location = New System.Drawing.Point(27, 198)
		Me.lblTimezoneResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblTimezoneResT.Name = "lblTimezoneResT"
		Me.lblTimezoneResT.Size = New System.Drawing.Size(107, 28)
		Me.lblTimezoneResT.TabIndex = 23
		Me.lblTimezoneResT.Text = "Measurement time zone"
		'
		'lblOrderTimeResT
		'
		Me.lblOrderTimeResT.AutoSize = true
		Me.lblOrderTimeResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.lblOrderTimeResT.ForeColor = System.Drawing.Color.White
		Me.lblOrderTimeResT.Location = New System.Drawing.Point(27, 152)
		Me.lblOrderTimeResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOrderTimeResT.Name = "lblOrderTimeResT"
		Me.lblOrderTimeResT.Size = New System.Drawing.Size(88, 28)
		Me.lblOrderTimeResT.TabIndex = 25
		Me.lblOrderTimeResT.Text = "Measurement time"
		'
		'btnCloseDummy
		'
		Me.btnCloseDummy.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCloseDummy.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
		Me.btnCloseDummy.ForeColor = System.Drawing.Color.Black
		Me.btnCloseDummy.Location = New System.Drawing.Point(0, -100)
		Me.btnCloseDummy.Margin = New System.Windows.Forms.Padding(5)
		Me.btnCloseDummy.Name = "btnCloseDummy"
		Me.btnCloseDummy.Size = New System.Drawing.Size(111, 43)
		Me.btnCloseDummy.TabIndex = 115
		Me.btnCloseDummy.TabStop = false
		Me.btnCloseDummy.Text = "Close"
		Me.btnCloseDummy.UseVisualStyleBackColor = true
		'
		'FormSubUnregistDetail
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(10!, 24!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.DimGray
		Me.CancelButton = Me.btnCloseDummy
		Me.ClientSize = New System.Drawing.Size(1262, 561)
		Me.Controls.Add(Me.btnCloseDummy)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.grpSearch)
		Me.Controls.Add(Me.btnDelete)
		Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "FormSubUnregistDetail"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Request details"
		Me.grpSearch.ResumeLayout(false)
		Me.grpSearch.PerformLayout
		Me.GroupBox2.ResumeLayout(false)
		Me.GroupBox2.PerformLayout
		Me.GroupBox1.ResumeLayout(false)
		Me.GroupBox1.PerformLayout
		Me.ResumeLayout(false)

	End Sub

	Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
	Friend WithEvents lblTimeZoneT As System.Windows.Forms.Label
	Friend WithEvents lblOrderNoT As System.Windows.Forms.Label
	Friend WithEvents lblOrderDateT As System.Windows.Forms.Label
	Friend WithEvents lblEntryDateT As System.Windows.Forms.Label
	Friend WithEvents btnDelete As System.Windows.Forms.Label
	Friend WithEvents btnRegist As System.Windows.Forms.Label
	Friend WithEvents lblPatientNameT As System.Windows.Forms.Label
	Friend WithEvents lblOrderStatusT As System.Windows.Forms.Label
	Friend WithEvents lblPatientIdT As System.Windows.Forms.Label

	Friend WithEvents lblCompleteDateT As System.Windows.Forms.Label
	Friend WithEvents lblCompleteStatusT As System.Windows.Forms.Label
	Friend WithEvents lblErrorT As System.Windows.Forms.Label
	Friend WithEvents btnClose As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents lblSerialNoResT As System.Windows.Forms.Label
	Friend WithEvents lblUserIdResT As System.Windows.Forms.Label
	Friend WithEvents lblUserNameResT As System.Windows.Forms.Label
	Friend WithEvents lblSendFlgResT As System.Windows.Forms.Label
	Friend WithEvents lblHlFlgResT As System.Windows.Forms.Label
	Friend WithEvents lblLotNoResT As System.Windows.Forms.Label
	Friend WithEvents lblMarkResT As System.Windows.Forms.Label
	Friend WithEvents lblPatientNameResT As System.Windows.Forms.Label
	Friend WithEvents lblOrderNoResT As System.Windows.Forms.Label
	Friend WithEvents lblOrderDateResT As System.Windows.Forms.Label
	Friend WithEvents lblGlucoseResT As System.Windows.Forms.Label
	Friend WithEvents lblPatientIdResT As System.Windows.Forms.Label
	Friend WithEvents lblTimezoneResT As System.Windows.Forms.Label
	Friend WithEvents lblOrderTimeResT As System.Windows.Forms.Label
	Friend WithEvents lblOrderNoRes As System.Windows.Forms.Label
	Friend WithEvents lblCompleteDate As System.Windows.Forms.Label
	Friend WithEvents lblEntryDate As System.Windows.Forms.Label
	Friend WithEvents lblOrderStatus As System.Windows.Forms.Label
	Friend WithEvents lblTimeZone As System.Windows.Forms.Label
	Friend WithEvents lblPatientName As System.Windows.Forms.Label
	Friend WithEvents lblPatientId As System.Windows.Forms.Label
	Friend WithEvents lblOrderDate As System.Windows.Forms.Label
	Friend WithEvents lblOrderNo As System.Windows.Forms.Label
	Friend WithEvents lblSendFlgRes As System.Windows.Forms.Label
	Friend WithEvents lblLotNoRes As System.Windows.Forms.Label
	Friend WithEvents lblSerialNoRes As System.Windows.Forms.Label
	Friend WithEvents lblHlFlgRes As System.Windows.Forms.Label
	Friend WithEvents lblMarkRes As System.Windows.Forms.Label
	Friend WithEvents lblUserNameRes As System.Windows.Forms.Label
	Friend WithEvents lblUserIdRes As System.Windows.Forms.Label
	Friend WithEvents lblGlucoseRes As System.Windows.Forms.Label
	Friend WithEvents lblTimezoneRes As System.Windows.Forms.Label
	Friend WithEvents lblPatientNameRes As System.Windows.Forms.Label
	Friend WithEvents lblPatientIdRes As System.Windows.Forms.Label
	Friend WithEvents lblOrderTimeRes As System.Windows.Forms.Label
	Friend WithEvents lblOrderDateRes As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents lblError1 As System.Windows.Forms.Label
	Friend WithEvents lblCompleteStatus As System.Windows.Forms.Label
	Friend WithEvents btnOrderDelete As System.Windows.Forms.Label
	Friend WithEvents lblTimeZoneValue As System.Windows.Forms.Label
	Friend WithEvents lblOrderDateValue As System.Windows.Forms.Label
	Friend WithEvents lblRegistKbn As System.Windows.Forms.Label
	Friend WithEvents lblRegistKbnT As System.Windows.Forms.Label
	Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
End Class
