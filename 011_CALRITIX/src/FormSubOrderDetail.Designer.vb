<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubOrderDetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubOrderDetail))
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
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.lblRegistKbn = New System.Windows.Forms.Label()
        Me.lblRegistKbnT = New System.Windows.Forms.Label()
        Me.lblOrderDateValue = New System.Windows.Forms.Label()
        Me.lblTimeZoneValue = New System.Windows.Forms.Label()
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
        Me.btnClose = New System.Windows.Forms.Label()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        Me.btnDataOrderRireki = New System.Windows.Forms.Label()
        Me.btnDataHinkaiLog = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.grpSearch.SuspendLayout()
        Me.SuspendLayout()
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
        Me.GroupBox1.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(585, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(455, 523)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Detailed measurement results"
        '
        'lblSendFlgRes
        '
        Me.lblSendFlgRes.AutoSize = True
        Me.lblSendFlgRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSendFlgRes.ForeColor = System.Drawing.Color.White
        Me.lblSendFlgRes.Location = New System.Drawing.Point(144, 464)
        Me.lblSendFlgRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSendFlgRes.Name = "lblSendFlgRes"
        Me.lblSendFlgRes.Size = New System.Drawing.Size(235, 23)
        Me.lblSendFlgRes.TabIndex = 57
        Me.lblSendFlgRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblLotNoRes
        '
        Me.lblLotNoRes.AutoSize = True
        Me.lblLotNoRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLotNoRes.ForeColor = System.Drawing.Color.White
        Me.lblLotNoRes.Location = New System.Drawing.Point(144, 422)
        Me.lblLotNoRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLotNoRes.Name = "lblLotNoRes"
        Me.lblLotNoRes.Size = New System.Drawing.Size(235, 23)
        Me.lblLotNoRes.TabIndex = 56
        Me.lblLotNoRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblSerialNoRes
        '
        Me.lblSerialNoRes.AutoSize = True
        Me.lblSerialNoRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoRes.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoRes.Location = New System.Drawing.Point(144, 400)
        Me.lblSerialNoRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoRes.Name = "lblSerialNoRes"
        Me.lblSerialNoRes.Size = New System.Drawing.Size(235, 23)
        Me.lblSerialNoRes.TabIndex = 55
        Me.lblSerialNoRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblHlFlgRes
        '
        Me.lblHlFlgRes.AutoSize = True
        Me.lblHlFlgRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHlFlgRes.ForeColor = System.Drawing.Color.White
        Me.lblHlFlgRes.Location = New System.Drawing.Point(144, 283)
        Me.lblHlFlgRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHlFlgRes.Name = "lblHlFlgRes"
        Me.lblHlFlgRes.Size = New System.Drawing.Size(235, 23)
        Me.lblHlFlgRes.TabIndex = 54
        Me.lblHlFlgRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblMarkRes
        '
        Me.lblMarkRes.AutoSize = True
        Me.lblMarkRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMarkRes.ForeColor = System.Drawing.Color.White
        Me.lblMarkRes.Location = New System.Drawing.Point(144, 259)
        Me.lblMarkRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMarkRes.Name = "lblMarkRes"
        Me.lblMarkRes.Size = New System.Drawing.Size(235, 23)
        Me.lblMarkRes.TabIndex = 53
        Me.lblMarkRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblUserNameRes
        '
        Me.lblUserNameRes.AutoSize = True
        Me.lblUserNameRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserNameRes.ForeColor = System.Drawing.Color.White
        Me.lblUserNameRes.Location = New System.Drawing.Point(144, 355)
        Me.lblUserNameRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserNameRes.Name = "lblUserNameRes"
        Me.lblUserNameRes.Size = New System.Drawing.Size(235, 23)
        Me.lblUserNameRes.TabIndex = 52
        Me.lblUserNameRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblUserIdRes
        '
        Me.lblUserIdRes.AutoSize = True
        Me.lblUserIdRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserIdRes.ForeColor = System.Drawing.Color.White
        Me.lblUserIdRes.Location = New System.Drawing.Point(144, 333)
        Me.lblUserIdRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserIdRes.Name = "lblUserIdRes"
        Me.lblUserIdRes.Size = New System.Drawing.Size(235, 23)
        Me.lblUserIdRes.TabIndex = 51
        Me.lblUserIdRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblGlucoseRes
        '
        Me.lblGlucoseRes.AutoSize = True
        Me.lblGlucoseRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGlucoseRes.ForeColor = System.Drawing.Color.White
        Me.lblGlucoseRes.Location = New System.Drawing.Point(144, 205)
        Me.lblGlucoseRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGlucoseRes.Name = "lblGlucoseRes"
        Me.lblGlucoseRes.Size = New System.Drawing.Size(235, 23)
        Me.lblGlucoseRes.TabIndex = 50
        Me.lblGlucoseRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblTimezoneRes
        '
        Me.lblTimezoneRes.AutoSize = True
        Me.lblTimezoneRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTimezoneRes.ForeColor = System.Drawing.Color.White
        Me.lblTimezoneRes.Location = New System.Drawing.Point(144, 233)
        Me.lblTimezoneRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimezoneRes.Name = "lblTimezoneRes"
        Me.lblTimezoneRes.Size = New System.Drawing.Size(235, 23)
        Me.lblTimezoneRes.TabIndex = 49
        Me.lblTimezoneRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblPatientNameRes
        '
        Me.lblPatientNameRes.AutoSize = True
        Me.lblPatientNameRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientNameRes.ForeColor = System.Drawing.Color.White
        Me.lblPatientNameRes.Location = New System.Drawing.Point(144, 99)
        Me.lblPatientNameRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientNameRes.Name = "lblPatientNameRes"
        Me.lblPatientNameRes.Size = New System.Drawing.Size(235, 23)
        Me.lblPatientNameRes.TabIndex = 48
        Me.lblPatientNameRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblPatientIdRes
        '
        Me.lblPatientIdRes.AutoSize = True
        Me.lblPatientIdRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientIdRes.ForeColor = System.Drawing.Color.White
        Me.lblPatientIdRes.Location = New System.Drawing.Point(144, 70)
        Me.lblPatientIdRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientIdRes.Name = "lblPatientIdRes"
        Me.lblPatientIdRes.Size = New System.Drawing.Size(235, 23)
        Me.lblPatientIdRes.TabIndex = 47
        Me.lblPatientIdRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblOrderTimeRes
        '
        Me.lblOrderTimeRes.AutoSize = True
        Me.lblOrderTimeRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderTimeRes.ForeColor = System.Drawing.Color.White
        Me.lblOrderTimeRes.Location = New System.Drawing.Point(144, 179)
        Me.lblOrderTimeRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderTimeRes.Name = "lblOrderTimeRes"
        Me.lblOrderTimeRes.Size = New System.Drawing.Size(235, 23)
        Me.lblOrderTimeRes.TabIndex = 46
        Me.lblOrderTimeRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblOrderDateRes
        '
        Me.lblOrderDateRes.AutoSize = True
        Me.lblOrderDateRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderDateRes.ForeColor = System.Drawing.Color.White
        Me.lblOrderDateRes.Location = New System.Drawing.Point(144, 148)
        Me.lblOrderDateRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderDateRes.Name = "lblOrderDateRes"
        Me.lblOrderDateRes.Size = New System.Drawing.Size(235, 23)
        Me.lblOrderDateRes.TabIndex = 45
        Me.lblOrderDateRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblOrderNoRes
        '
        Me.lblOrderNoRes.AutoSize = True
        Me.lblOrderNoRes.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderNoRes.ForeColor = System.Drawing.Color.White
        Me.lblOrderNoRes.Location = New System.Drawing.Point(144, 45)
        Me.lblOrderNoRes.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderNoRes.Name = "lblOrderNoRes"
        Me.lblOrderNoRes.Size = New System.Drawing.Size(235, 23)
        Me.lblOrderNoRes.TabIndex = 44
        Me.lblOrderNoRes.Text = "WWWWWWWWWWWWWWW"
        '
        'lblSerialNoResT
        '
        Me.lblSerialNoResT.AutoSize = True
        Me.lblSerialNoResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoResT.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoResT.Location = New System.Drawing.Point(18, 400)
        Me.lblSerialNoResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoResT.Name = "lblSerialNoResT"
        Me.lblSerialNoResT.Size = New System.Drawing.Size(113, 23)
        Me.lblSerialNoResT.TabIndex = 43
        Me.lblSerialNoResT.Text = "Serial number"
        '
        'lblUserIdResT
        '
        Me.lblUserIdResT.AutoSize = True
        Me.lblUserIdResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserIdResT.ForeColor = System.Drawing.Color.White
        Me.lblUserIdResT.Location = New System.Drawing.Point(18, 333)
        Me.lblUserIdResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserIdResT.Name = "lblUserIdResT"
        Me.lblUserIdResT.Size = New System.Drawing.Size(65, 23)
        Me.lblUserIdResT.TabIndex = 42
        Me.lblUserIdResT.Text = "HCP ID"
        '
        'lblUserNameResT
        '
        Me.lblUserNameResT.AutoSize = True
        Me.lblUserNameResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserNameResT.ForeColor = System.Drawing.Color.White
        Me.lblUserNameResT.Location = New System.Drawing.Point(18, 355)
        Me.lblUserNameResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserNameResT.Name = "lblUserNameResT"
        Me.lblUserNameResT.Size = New System.Drawing.Size(89, 23)
        Me.lblUserNameResT.TabIndex = 40
        Me.lblUserNameResT.Text = "HCP name"
        '
        'lblSendFlgResT
        '
        Me.lblSendFlgResT.AutoSize = True
        Me.lblSendFlgResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSendFlgResT.ForeColor = System.Drawing.Color.White
        Me.lblSendFlgResT.Location = New System.Drawing.Point(18, 464)
        Me.lblSendFlgResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSendFlgResT.Name = "lblSendFlgResT"
        Me.lblSendFlgResT.Size = New System.Drawing.Size(47, 23)
        Me.lblSendFlgResT.TabIndex = 41
        Me.lblSendFlgResT.Text = "Send"
        '
        'lblHlFlgResT
        '
        Me.lblHlFlgResT.AutoSize = True
        Me.lblHlFlgResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHlFlgResT.ForeColor = System.Drawing.Color.White
        Me.lblHlFlgResT.Location = New System.Drawing.Point(18, 283)
        Me.lblHlFlgResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHlFlgResT.Name = "lblHlFlgResT"
        Me.lblHlFlgResT.Size = New System.Drawing.Size(82, 23)
        Me.lblHlFlgResT.TabIndex = 39
        Me.lblHlFlgResT.Text = "Hi/Lo flag"
        '
        'lblLotNoResT
        '
        Me.lblLotNoResT.AutoSize = True
        Me.lblLotNoResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLotNoResT.ForeColor = System.Drawing.Color.White
        Me.lblLotNoResT.Location = New System.Drawing.Point(18, 422)
        Me.lblLotNoResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLotNoResT.Name = "lblLotNoResT"
        Me.lblLotNoResT.Size = New System.Drawing.Size(94, 23)
        Me.lblLotNoResT.TabIndex = 37
        Me.lblLotNoResT.Text = "Lot number"
        '
        'lblMarkResT
        '
        Me.lblMarkResT.AutoSize = True
        Me.lblMarkResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMarkResT.ForeColor = System.Drawing.Color.White
        Me.lblMarkResT.Location = New System.Drawing.Point(18, 259)
        Me.lblMarkResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMarkResT.Name = "lblMarkResT"
        Me.lblMarkResT.Size = New System.Drawing.Size(45, 23)
        Me.lblMarkResT.TabIndex = 38
        Me.lblMarkResT.Text = "Mark"
        '
        'lblPatientNameResT
        '
        Me.lblPatientNameResT.AutoSize = True
        Me.lblPatientNameResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientNameResT.ForeColor = System.Drawing.Color.White
        Me.lblPatientNameResT.Location = New System.Drawing.Point(18, 99)
        Me.lblPatientNameResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientNameResT.Name = "lblPatientNameResT"
        Me.lblPatientNameResT.Size = New System.Drawing.Size(108, 23)
        Me.lblPatientNameResT.TabIndex = 36
        Me.lblPatientNameResT.Tag = ""
        Me.lblPatientNameResT.Text = "Patient name"
        '
        'lblOrderNoResT
        '
        Me.lblOrderNoResT.AutoSize = True
        Me.lblOrderNoResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderNoResT.ForeColor = System.Drawing.Color.White
        Me.lblOrderNoResT.Location = New System.Drawing.Point(18, 45)
        Me.lblOrderNoResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderNoResT.Name = "lblOrderNoResT"
        Me.lblOrderNoResT.Size = New System.Drawing.Size(130, 23)
        Me.lblOrderNoResT.TabIndex = 34
        Me.lblOrderNoResT.Text = "Request number"
        '
        'lblOrderDateResT
        '
        Me.lblOrderDateResT.AutoSize = True
        Me.lblOrderDateResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderDateResT.ForeColor = System.Drawing.Color.White
        Me.lblOrderDateResT.Location = New System.Drawing.Point(18, 148)
        Me.lblOrderDateResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderDateResT.Name = "lblOrderDateResT"
        Me.lblOrderDateResT.Size = New System.Drawing.Size(147, 23)
        Me.lblOrderDateResT.TabIndex = 29
        Me.lblOrderDateResT.Text = "Measurement date"
        '
        'lblGlucoseResT
        '
        Me.lblGlucoseResT.AutoSize = True
        Me.lblGlucoseResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGlucoseResT.ForeColor = System.Drawing.Color.White
        Me.lblGlucoseResT.Location = New System.Drawing.Point(18, 205)
        Me.lblGlucoseResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGlucoseResT.Name = "lblGlucoseResT"
        Me.lblGlucoseResT.Size = New System.Drawing.Size(153, 23)
        Me.lblGlucoseResT.TabIndex = 32
        Me.lblGlucoseResT.Text = "Measurement value"
        '
        'lblPatientIdResT
        '
        Me.lblPatientIdResT.AutoSize = True
        Me.lblPatientIdResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientIdResT.ForeColor = System.Drawing.Color.White
        Me.lblPatientIdResT.Location = New System.Drawing.Point(18, 70)
        Me.lblPatientIdResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientIdResT.Name = "lblPatientIdResT"
        Me.lblPatientIdResT.Size = New System.Drawing.Size(84, 23)
        Me.lblPatientIdResT.TabIndex = 27
        Me.lblPatientIdResT.Text = "Patient ID"
        '
        'lblTimezoneResT
        '
        Me.lblTimezoneResT.AutoSize = True
        Me.lblTimezoneResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTimezoneResT.ForeColor = System.Drawing.Color.White
        Me.lblTimezoneResT.Location = New System.Drawing.Point(18, 233)
        Me.lblTimezoneResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimezoneResT.Name = "lblTimezoneResT"
        Me.lblTimezoneResT.Size = New System.Drawing.Size(187, 23)
        Me.lblTimezoneResT.TabIndex = 23
        Me.lblTimezoneResT.Text = "Measurement time zone"
        '
        'lblOrderTimeResT
        '
        Me.lblOrderTimeResT.AutoSize = True
        Me.lblOrderTimeResT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderTimeResT.ForeColor = System.Drawing.Color.White
        Me.lblOrderTimeResT.Location = New System.Drawing.Point(18, 179)
        Me.lblOrderTimeResT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderTimeResT.Name = "lblOrderTimeResT"
        Me.lblOrderTimeResT.Size = New System.Drawing.Size(147, 23)
        Me.lblOrderTimeResT.TabIndex = 25
        Me.lblOrderTimeResT.Text = "Measurement time"
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.lblRegistKbn)
        Me.grpSearch.Controls.Add(Me.lblRegistKbnT)
        Me.grpSearch.Controls.Add(Me.lblOrderDateValue)
        Me.grpSearch.Controls.Add(Me.lblTimeZoneValue)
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
        Me.grpSearch.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpSearch.ForeColor = System.Drawing.Color.White
        Me.grpSearch.Location = New System.Drawing.Point(16, 11)
        Me.grpSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpSearch.Size = New System.Drawing.Size(561, 523)
        Me.grpSearch.TabIndex = 4
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Request data details"
        '
        'lblRegistKbn
        '
        Me.lblRegistKbn.AutoSize = True
        Me.lblRegistKbn.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRegistKbn.ForeColor = System.Drawing.Color.White
        Me.lblRegistKbn.Location = New System.Drawing.Point(133, 290)
        Me.lblRegistKbn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistKbn.Name = "lblRegistKbn"
        Me.lblRegistKbn.Size = New System.Drawing.Size(235, 23)
        Me.lblRegistKbn.TabIndex = 61
        Me.lblRegistKbn.Text = "WWWWWWWWWWWWWWW"
        '
        'lblRegistKbnT
        '
        Me.lblRegistKbnT.AutoSize = True
        Me.lblRegistKbnT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRegistKbnT.ForeColor = System.Drawing.Color.White
        Me.lblRegistKbnT.Location = New System.Drawing.Point(16, 290)
        Me.lblRegistKbnT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistKbnT.Name = "lblRegistKbnT"
        Me.lblRegistKbnT.Size = New System.Drawing.Size(167, 23)
        Me.lblRegistKbnT.TabIndex = 60
        Me.lblRegistKbnT.Text = "Registration category"
        '
        'lblOrderDateValue
        '
        Me.lblOrderDateValue.AutoSize = True
        Me.lblOrderDateValue.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderDateValue.ForeColor = System.Drawing.Color.White
        Me.lblOrderDateValue.Location = New System.Drawing.Point(532, 212)
        Me.lblOrderDateValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderDateValue.Name = "lblOrderDateValue"
        Me.lblOrderDateValue.Size = New System.Drawing.Size(0, 20)
        Me.lblOrderDateValue.TabIndex = 59
        Me.lblOrderDateValue.Visible = False
        '
        'lblTimeZoneValue
        '
        Me.lblTimeZoneValue.AutoSize = True
        Me.lblTimeZoneValue.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTimeZoneValue.ForeColor = System.Drawing.Color.White
        Me.lblTimeZoneValue.Location = New System.Drawing.Point(438, 231)
        Me.lblTimeZoneValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimeZoneValue.Name = "lblTimeZoneValue"
        Me.lblTimeZoneValue.Size = New System.Drawing.Size(19, 23)
        Me.lblTimeZoneValue.TabIndex = 58
        Me.lblTimeZoneValue.Text = "0"
        Me.lblTimeZoneValue.Visible = False
        '
        'lblCompleteStatus
        '
        Me.lblCompleteStatus.AutoSize = True
        Me.lblCompleteStatus.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCompleteStatus.ForeColor = System.Drawing.Color.White
        Me.lblCompleteStatus.Location = New System.Drawing.Point(133, 390)
        Me.lblCompleteStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompleteStatus.Name = "lblCompleteStatus"
        Me.lblCompleteStatus.Size = New System.Drawing.Size(235, 23)
        Me.lblCompleteStatus.TabIndex = 53
        Me.lblCompleteStatus.Text = "WWWWWWWWWWWWWWW"
        '
        'lblCompleteDate
        '
        Me.lblCompleteDate.AutoSize = True
        Me.lblCompleteDate.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCompleteDate.ForeColor = System.Drawing.Color.White
        Me.lblCompleteDate.Location = New System.Drawing.Point(133, 365)
        Me.lblCompleteDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompleteDate.Name = "lblCompleteDate"
        Me.lblCompleteDate.Size = New System.Drawing.Size(235, 23)
        Me.lblCompleteDate.TabIndex = 52
        Me.lblCompleteDate.Text = "WWWWWWWWWWWWWWW"
        '
        'lblEntryDate
        '
        Me.lblEntryDate.AutoSize = True
        Me.lblEntryDate.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblEntryDate.ForeColor = System.Drawing.Color.White
        Me.lblEntryDate.Location = New System.Drawing.Point(133, 315)
        Me.lblEntryDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEntryDate.Name = "lblEntryDate"
        Me.lblEntryDate.Size = New System.Drawing.Size(235, 23)
        Me.lblEntryDate.TabIndex = 51
        Me.lblEntryDate.Text = "WWWWWWWWWWWWWWW"
        '
        'lblOrderStatus
        '
        Me.lblOrderStatus.AutoSize = True
        Me.lblOrderStatus.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderStatus.ForeColor = System.Drawing.Color.White
        Me.lblOrderStatus.Location = New System.Drawing.Point(133, 106)
        Me.lblOrderStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderStatus.Name = "lblOrderStatus"
        Me.lblOrderStatus.Size = New System.Drawing.Size(235, 23)
        Me.lblOrderStatus.TabIndex = 50
        Me.lblOrderStatus.Text = "WWWWWWWWWWWWWWW"
        '
        'lblTimeZone
        '
        Me.lblTimeZone.AutoSize = True
        Me.lblTimeZone.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTimeZone.ForeColor = System.Drawing.Color.White
        Me.lblTimeZone.Location = New System.Drawing.Point(133, 232)
        Me.lblTimeZone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimeZone.Name = "lblTimeZone"
        Me.lblTimeZone.Size = New System.Drawing.Size(235, 23)
        Me.lblTimeZone.TabIndex = 49
        Me.lblTimeZone.Text = "WWWWWWWWWWWWWWW"
        '
        'lblPatientName
        '
        Me.lblPatientName.AutoSize = True
        Me.lblPatientName.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientName.ForeColor = System.Drawing.Color.White
        Me.lblPatientName.Location = New System.Drawing.Point(133, 201)
        Me.lblPatientName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientName.Name = "lblPatientName"
        Me.lblPatientName.Size = New System.Drawing.Size(235, 23)
        Me.lblPatientName.TabIndex = 48
        Me.lblPatientName.Text = "WWWWWWWWWWWWWWW"
        '
        'lblPatientId
        '
        Me.lblPatientId.AutoSize = True
        Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientId.ForeColor = System.Drawing.Color.White
        Me.lblPatientId.Location = New System.Drawing.Point(133, 172)
        Me.lblPatientId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientId.Name = "lblPatientId"
        Me.lblPatientId.Size = New System.Drawing.Size(235, 23)
        Me.lblPatientId.TabIndex = 47
        Me.lblPatientId.Text = "WWWWWWWWWWWWWWW"
        '
        'lblOrderDate
        '
        Me.lblOrderDate.AutoSize = True
        Me.lblOrderDate.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderDate.ForeColor = System.Drawing.Color.White
        Me.lblOrderDate.Location = New System.Drawing.Point(133, 76)
        Me.lblOrderDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderDate.Name = "lblOrderDate"
        Me.lblOrderDate.Size = New System.Drawing.Size(235, 23)
        Me.lblOrderDate.TabIndex = 46
        Me.lblOrderDate.Text = "WWWWWWWWWWWWWWW"
        '
        'lblOrderNo
        '
        Me.lblOrderNo.AutoSize = True
        Me.lblOrderNo.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderNo.ForeColor = System.Drawing.Color.White
        Me.lblOrderNo.Location = New System.Drawing.Point(133, 45)
        Me.lblOrderNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderNo.Name = "lblOrderNo"
        Me.lblOrderNo.Size = New System.Drawing.Size(235, 23)
        Me.lblOrderNo.TabIndex = 45
        Me.lblOrderNo.Text = "WWWWWWWWWWWWWWW"
        '
        'lblCompleteDateT
        '
        Me.lblCompleteDateT.AutoSize = True
        Me.lblCompleteDateT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCompleteDateT.ForeColor = System.Drawing.Color.White
        Me.lblCompleteDateT.Location = New System.Drawing.Point(16, 365)
        Me.lblCompleteDateT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompleteDateT.Name = "lblCompleteDateT"
        Me.lblCompleteDateT.Size = New System.Drawing.Size(159, 23)
        Me.lblCompleteDateT.TabIndex = 42
        Me.lblCompleteDateT.Tag = ""
        Me.lblCompleteDateT.Text = "Complete date/time"
        '
        'lblCompleteStatusT
        '
        Me.lblCompleteStatusT.AutoSize = True
        Me.lblCompleteStatusT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCompleteStatusT.ForeColor = System.Drawing.Color.White
        Me.lblCompleteStatusT.Location = New System.Drawing.Point(16, 390)
        Me.lblCompleteStatusT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompleteStatusT.Name = "lblCompleteStatusT"
        Me.lblCompleteStatusT.Size = New System.Drawing.Size(178, 23)
        Me.lblCompleteStatusT.TabIndex = 40
        Me.lblCompleteStatusT.Text = "Complete classification"
        '
        'lblTimeZoneT
        '
        Me.lblTimeZoneT.AutoSize = True
        Me.lblTimeZoneT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTimeZoneT.ForeColor = System.Drawing.Color.White
        Me.lblTimeZoneT.Location = New System.Drawing.Point(16, 232)
        Me.lblTimeZoneT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimeZoneT.Name = "lblTimeZoneT"
        Me.lblTimeZoneT.Size = New System.Drawing.Size(187, 23)
        Me.lblTimeZoneT.TabIndex = 36
        Me.lblTimeZoneT.Text = "Measurement time zone"
        '
        'lblOrderNoT
        '
        Me.lblOrderNoT.AutoSize = True
        Me.lblOrderNoT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderNoT.ForeColor = System.Drawing.Color.White
        Me.lblOrderNoT.Location = New System.Drawing.Point(16, 45)
        Me.lblOrderNoT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderNoT.Name = "lblOrderNoT"
        Me.lblOrderNoT.Size = New System.Drawing.Size(130, 23)
        Me.lblOrderNoT.TabIndex = 34
        Me.lblOrderNoT.Text = "Request number"
        '
        'lblOrderDateT
        '
        Me.lblOrderDateT.AutoSize = True
        Me.lblOrderDateT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderDateT.ForeColor = System.Drawing.Color.White
        Me.lblOrderDateT.Location = New System.Drawing.Point(16, 76)
        Me.lblOrderDateT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderDateT.Name = "lblOrderDateT"
        Me.lblOrderDateT.Size = New System.Drawing.Size(107, 23)
        Me.lblOrderDateT.TabIndex = 29
        Me.lblOrderDateT.Text = "Request date"
        '
        'lblEntryDateT
        '
        Me.lblEntryDateT.AutoSize = True
        Me.lblEntryDateT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblEntryDateT.ForeColor = System.Drawing.Color.White
        Me.lblEntryDateT.Location = New System.Drawing.Point(16, 315)
        Me.lblEntryDateT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEntryDateT.Name = "lblEntryDateT"
        Me.lblEntryDateT.Size = New System.Drawing.Size(68, 23)
        Me.lblEntryDateT.TabIndex = 32
        Me.lblEntryDateT.Text = "Created"
        '
        'btnRegist
        '
        Me.btnRegist.BackColor = System.Drawing.Color.Transparent
        Me.btnRegist.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRegist.ForeColor = System.Drawing.Color.White
        Me.btnRegist.Image = My.Resources.Resources.btnNormal
        Me.btnRegist.Location = New System.Drawing.Point(432, 47)
        Me.btnRegist.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.Size = New System.Drawing.Size(123, 38)
        Me.btnRegist.TabIndex = 10
        Me.btnRegist.Text = "Edit"
        Me.btnRegist.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRegist.Visible = False
        '
        'lblPatientNameT
        '
        Me.lblPatientNameT.AutoSize = True
        Me.lblPatientNameT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientNameT.ForeColor = System.Drawing.Color.White
        Me.lblPatientNameT.Location = New System.Drawing.Point(16, 204)
        Me.lblPatientNameT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientNameT.Name = "lblPatientNameT"
        Me.lblPatientNameT.Size = New System.Drawing.Size(108, 23)
        Me.lblPatientNameT.TabIndex = 27
        Me.lblPatientNameT.Text = "Patient name"
        '
        'lblOrderStatusT
        '
        Me.lblOrderStatusT.AutoSize = True
        Me.lblOrderStatusT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOrderStatusT.ForeColor = System.Drawing.Color.White
        Me.lblOrderStatusT.Location = New System.Drawing.Point(16, 106)
        Me.lblOrderStatusT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOrderStatusT.Name = "lblOrderStatusT"
        Me.lblOrderStatusT.Size = New System.Drawing.Size(138, 23)
        Me.lblOrderStatusT.TabIndex = 23
        Me.lblOrderStatusT.Text = "Request category"
        '
        'lblPatientIdT
        '
        Me.lblPatientIdT.AutoSize = True
        Me.lblPatientIdT.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientIdT.ForeColor = System.Drawing.Color.White
        Me.lblPatientIdT.Location = New System.Drawing.Point(16, 172)
        Me.lblPatientIdT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientIdT.Name = "lblPatientIdT"
        Me.lblPatientIdT.Size = New System.Drawing.Size(84, 23)
        Me.lblPatientIdT.TabIndex = 25
        Me.lblPatientIdT.Text = "Patient ID"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(1048, 24)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 38)
        Me.btnClose.TabIndex = 6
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
        Me.btnCloseDummy.TabIndex = 115
        Me.btnCloseDummy.TabStop = False
        Me.btnCloseDummy.Text = "Close"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'btnDataOrderRireki
        '
        Me.btnDataOrderRireki.BackColor = System.Drawing.Color.Transparent
        Me.btnDataOrderRireki.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDataOrderRireki.ForeColor = System.Drawing.Color.White
        Me.btnDataOrderRireki.Image = My.Resources.Resources.btnNormal
        Me.btnDataOrderRireki.Location = New System.Drawing.Point(1048, 141)
        Me.btnDataOrderRireki.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDataOrderRireki.Name = "btnDataOrderRireki"
        Me.btnDataOrderRireki.Size = New System.Drawing.Size(123, 38)
        Me.btnDataOrderRireki.TabIndex = 116
        Me.btnDataOrderRireki.Text = "Request history"
        Me.btnDataOrderRireki.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDataHinkaiLog
        '
        Me.btnDataHinkaiLog.BackColor = System.Drawing.Color.Transparent
        Me.btnDataHinkaiLog.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDataHinkaiLog.ForeColor = System.Drawing.Color.White
        Me.btnDataHinkaiLog.Image = My.Resources.Resources.btnNormal
        Me.btnDataHinkaiLog.Location = New System.Drawing.Point(1048, 197)
        Me.btnDataHinkaiLog.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnDataHinkaiLog.Name = "btnDataHinkaiLog"
        Me.btnDataHinkaiLog.Size = New System.Drawing.Size(123, 46)
        Me.btnDataHinkaiLog.TabIndex = 117
        Me.btnDataHinkaiLog.Text = "Measurement result history"
        Me.btnDataHinkaiLog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormSubOrderDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1182, 551)
        Me.Controls.Add(Me.btnDataHinkaiLog)
        Me.Controls.Add(Me.btnDataOrderRireki)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpSearch)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSubOrderDetail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Request data details"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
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
    Friend WithEvents lblOrderNoRes As System.Windows.Forms.Label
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
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents lblRegistKbn As System.Windows.Forms.Label
    Friend WithEvents lblRegistKbnT As System.Windows.Forms.Label
    Friend WithEvents lblOrderDateValue As System.Windows.Forms.Label
    Friend WithEvents lblTimeZoneValue As System.Windows.Forms.Label
    Friend WithEvents lblCompleteStatus As System.Windows.Forms.Label
    Friend WithEvents lblCompleteDate As System.Windows.Forms.Label
    Friend WithEvents lblEntryDate As System.Windows.Forms.Label
    Friend WithEvents lblOrderStatus As System.Windows.Forms.Label
    Friend WithEvents lblTimeZone As System.Windows.Forms.Label
    Friend WithEvents lblPatientName As System.Windows.Forms.Label
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents lblOrderDate As System.Windows.Forms.Label
    Friend WithEvents lblOrderNo As System.Windows.Forms.Label
    Friend WithEvents lblCompleteDateT As System.Windows.Forms.Label
    Friend WithEvents lblCompleteStatusT As System.Windows.Forms.Label
    Friend WithEvents lblTimeZoneT As System.Windows.Forms.Label
    Friend WithEvents lblOrderNoT As System.Windows.Forms.Label
    Friend WithEvents lblOrderDateT As System.Windows.Forms.Label
    Friend WithEvents lblEntryDateT As System.Windows.Forms.Label
    Friend WithEvents btnRegist As System.Windows.Forms.Label
    Friend WithEvents lblPatientNameT As System.Windows.Forms.Label
    Friend WithEvents lblOrderStatusT As System.Windows.Forms.Label
    Friend WithEvents lblPatientIdT As System.Windows.Forms.Label
    Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
    Friend WithEvents btnDataOrderRireki As System.Windows.Forms.Label
    Friend WithEvents btnDataHinkaiLog As System.Windows.Forms.Label

End Class
