<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubFormContResult
    Inherits CALRITIX.MSSubFormTemplate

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubFormContResult))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cbCont = New System.Windows.Forms.CheckBox()
        Me.cbDelete = New System.Windows.Forms.CheckBox()
        Me.cbTemperture = New System.Windows.Forms.CheckBox()
        Me.cbHigh2 = New System.Windows.Forms.CheckBox()
        Me.cbLow2 = New System.Windows.Forms.CheckBox()
        Me.cbControleNoRead = New System.Windows.Forms.CheckBox()
        Me.cbNurseIDReadSet = New System.Windows.Forms.CheckBox()
        Me.cbSensorNoReadSet = New System.Windows.Forms.CheckBox()
        Me.cbControlIDWasRead = New System.Windows.Forms.CheckBox()
        Me.cbNurseIDWasRead = New System.Windows.Forms.CheckBox()
        Me.cbSensorIDWasRead = New System.Windows.Forms.CheckBox()
        Me.cbRevisedByUser = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbbContType = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmbbQCResult = New System.Windows.Forms.ComboBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblMeasNo = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblContExpiryDate = New System.Windows.Forms.Label()
        Me.lblContLotNoDigit = New System.Windows.Forms.Label()
        Me.lblContLotNo = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblMeasNoSeq = New System.Windows.Forms.Label()
        Me.lblNurseIDDigit = New System.Windows.Forms.Label()
        Me.lblNurseID = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblMeasConc = New System.Windows.Forms.Label()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnDataRead = New System.Windows.Forms.Button()
        Me.txtMeasNo = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblSensorLotNo = New System.Windows.Forms.Label()
        Me.lblSensorLotNoDigit = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblSensorExpiryDate = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblCRangeLower = New System.Windows.Forms.Label()
        Me.lblCRangeUpper = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.FlowLayoutPanel4.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(19, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Measure No."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(19, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 161)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Measurement result flag"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(19, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Measurement date/time"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(19, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 18)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Meas. value"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cbCont)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbDelete)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbTemperture)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbHigh2)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbLow2)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbControleNoRead)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbNurseIDReadSet)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbSensorNoReadSet)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbControlIDWasRead)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbNurseIDWasRead)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbSensorIDWasRead)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbRevisedByUser)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbbContType)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label13)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmbbQCResult)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(157, 88)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(387, 215)
        Me.FlowLayoutPanel1.TabIndex = 2
        '
        'cbCont
        '
        Me.cbCont.Enabled = False
        Me.cbCont.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbCont.ForeColor = System.Drawing.Color.White
        Me.cbCont.Location = New System.Drawing.Point(0, 0)
        Me.cbCont.Margin = New System.Windows.Forms.Padding(0)
        Me.cbCont.Name = "cbCont"
        Me.cbCont.Size = New System.Drawing.Size(74, 25)
        Me.cbCont.TabIndex = 0
        Me.cbCont.Text = "CONT"
        Me.cbCont.UseVisualStyleBackColor = True
        '
        'cbDelete
        '
        Me.cbDelete.Enabled = False
        Me.cbDelete.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbDelete.ForeColor = System.Drawing.Color.White
        Me.cbDelete.Location = New System.Drawing.Point(74, 0)
        Me.cbDelete.Margin = New System.Windows.Forms.Padding(0)
        Me.cbDelete.Name = "cbDelete"
        Me.cbDelete.Size = New System.Drawing.Size(74, 25)
        Me.cbDelete.TabIndex = 0
        Me.cbDelete.Text = "Delete"
        Me.cbDelete.UseVisualStyleBackColor = True
        '
        'cbTemperture
        '
        Me.cbTemperture.Enabled = False
        Me.cbTemperture.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbTemperture.ForeColor = System.Drawing.Color.White
        Me.cbTemperture.Location = New System.Drawing.Point(148, 0)
        Me.cbTemperture.Margin = New System.Windows.Forms.Padding(0)
        Me.cbTemperture.Name = "cbTemperture"
        Me.cbTemperture.Size = New System.Drawing.Size(204, 25)
        Me.cbTemperture.TabIndex = 0
        Me.cbTemperture.Text = "Temp"
        Me.cbTemperture.UseVisualStyleBackColor = True
        '
        'cbHigh2
        '
        Me.cbHigh2.Enabled = False
        Me.cbHigh2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbHigh2.ForeColor = System.Drawing.Color.White
        Me.cbHigh2.Location = New System.Drawing.Point(0, 25)
        Me.cbHigh2.Margin = New System.Windows.Forms.Padding(0)
        Me.cbHigh2.Name = "cbHigh2"
        Me.cbHigh2.Size = New System.Drawing.Size(55, 25)
        Me.cbHigh2.TabIndex = 0
        Me.cbHigh2.Text = "Hi"
        Me.cbHigh2.UseVisualStyleBackColor = True
        '
        'cbLow2
        '
        Me.cbLow2.Enabled = False
        Me.cbLow2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbLow2.ForeColor = System.Drawing.Color.White
        Me.cbLow2.Location = New System.Drawing.Point(55, 25)
        Me.cbLow2.Margin = New System.Windows.Forms.Padding(0)
        Me.cbLow2.Name = "cbLow2"
        Me.cbLow2.Size = New System.Drawing.Size(215, 25)
        Me.cbLow2.TabIndex = 0
        Me.cbLow2.Text = "Lo"
        Me.cbLow2.UseVisualStyleBackColor = True
        '
        'cbControleNoRead
        '
        Me.cbControleNoRead.Enabled = False
        Me.cbControleNoRead.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbControleNoRead.ForeColor = System.Drawing.Color.White
        Me.cbControleNoRead.Location = New System.Drawing.Point(0, 50)
        Me.cbControleNoRead.Margin = New System.Windows.Forms.Padding(0)
        Me.cbControleNoRead.Name = "cbControleNoRead"
        Me.cbControleNoRead.Size = New System.Drawing.Size(178, 25)
        Me.cbControleNoRead.TabIndex = 0
        Me.cbControleNoRead.Text = "Control No read settings"
        Me.cbControleNoRead.UseVisualStyleBackColor = True
        '
        'cbNurseIDReadSet
        '
        Me.cbNurseIDReadSet.Enabled = False
        Me.cbNurseIDReadSet.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbNurseIDReadSet.ForeColor = System.Drawing.Color.White
        Me.cbNurseIDReadSet.Location = New System.Drawing.Point(178, 50)
        Me.cbNurseIDReadSet.Margin = New System.Windows.Forms.Padding(0)
        Me.cbNurseIDReadSet.Name = "cbNurseIDReadSet"
        Me.cbNurseIDReadSet.Size = New System.Drawing.Size(142, 25)
        Me.cbNurseIDReadSet.TabIndex = 0
        Me.cbNurseIDReadSet.Text = "Measurement of ID reader settings"
        Me.cbNurseIDReadSet.UseVisualStyleBackColor = True
        '
        'cbSensorNoReadSet
        '
        Me.cbSensorNoReadSet.Enabled = False
        Me.cbSensorNoReadSet.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbSensorNoReadSet.ForeColor = System.Drawing.Color.White
        Me.cbSensorNoReadSet.Location = New System.Drawing.Point(0, 75)
        Me.cbSensorNoReadSet.Margin = New System.Windows.Forms.Padding(0)
        Me.cbSensorNoReadSet.Name = "cbSensorNoReadSet"
        Me.cbSensorNoReadSet.Size = New System.Drawing.Size(306, 25)
        Me.cbSensorNoReadSet.TabIndex = 0
        Me.cbSensorNoReadSet.Text = "Sensor No... read settings"
        Me.cbSensorNoReadSet.UseVisualStyleBackColor = True
        '
        'cbControlIDWasRead
        '
        Me.cbControlIDWasRead.Enabled = False
        Me.cbControlIDWasRead.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbControlIDWasRead.ForeColor = System.Drawing.Color.White
        Me.cbControlIDWasRead.Location = New System.Drawing.Point(0, 100)
        Me.cbControlIDWasRead.Margin = New System.Windows.Forms.Padding(0)
        Me.cbControlIDWasRead.Name = "cbControlIDWasRead"
        Me.cbControlIDWasRead.Size = New System.Drawing.Size(194, 25)
        Me.cbControlIDWasRead.TabIndex = 0
        Me.cbControlIDWasRead.Text = "Control ID read already"
        Me.cbControlIDWasRead.UseVisualStyleBackColor = True
        '
        'cbNurseIDWasRead
        '
        Me.cbNurseIDWasRead.Enabled = False
        Me.cbNurseIDWasRead.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbNurseIDWasRead.ForeColor = System.Drawing.Color.White
        Me.cbNurseIDWasRead.Location = New System.Drawing.Point(194, 100)
        Me.cbNurseIDWasRead.Margin = New System.Windows.Forms.Padding(0)
        Me.cbNurseIDWasRead.Name = "cbNurseIDWasRead"
        Me.cbNurseIDWasRead.Size = New System.Drawing.Size(142, 25)
        Me.cbNurseIDWasRead.TabIndex = 0
        Me.cbNurseIDWasRead.Text = "HCP ID reader already"
        Me.cbNurseIDWasRead.UseVisualStyleBackColor = True
        '
        'cbSensorIDWasRead
        '
        Me.cbSensorIDWasRead.Enabled = False
        Me.cbSensorIDWasRead.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbSensorIDWasRead.ForeColor = System.Drawing.Color.White
        Me.cbSensorIDWasRead.Location = New System.Drawing.Point(0, 125)
        Me.cbSensorIDWasRead.Margin = New System.Windows.Forms.Padding(0)
        Me.cbSensorIDWasRead.Name = "cbSensorIDWasRead"
        Me.cbSensorIDWasRead.Size = New System.Drawing.Size(270, 25)
        Me.cbSensorIDWasRead.TabIndex = 0
        Me.cbSensorIDWasRead.Text = "Sensor ID read already"
        Me.cbSensorIDWasRead.UseVisualStyleBackColor = True
        '
        'cbRevisedByUser
        '
        Me.cbRevisedByUser.Enabled = False
        Me.cbRevisedByUser.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbRevisedByUser.ForeColor = System.Drawing.Color.White
        Me.cbRevisedByUser.Location = New System.Drawing.Point(0, 150)
        Me.cbRevisedByUser.Margin = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.cbRevisedByUser.Name = "cbRevisedByUser"
        Me.cbRevisedByUser.Size = New System.Drawing.Size(306, 25)
        Me.cbRevisedByUser.TabIndex = 0
        Me.cbRevisedByUser.Text = "HCP update"
        Me.cbRevisedByUser.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(3, 180)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 18)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Control type"
        '
        'cmbbContType
        '
        Me.cmbbContType.FormattingEnabled = True
        Me.cmbbContType.Items.AddRange(New Object() {"指定なし", "Low", "Normal", "High"})
        Me.cmbbContType.Location = New System.Drawing.Point(89, 183)
        Me.cmbbContType.Name = "cmbbContType"
        Me.cmbbContType.Size = New System.Drawing.Size(92, 20)
        Me.cmbbContType.TabIndex = 2
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(187, 180)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 18)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Good/NG"
        '
        'cmbbQCResult
        '
        Me.cmbbQCResult.FormattingEnabled = True
        Me.cmbbQCResult.Items.AddRange(New Object() {"Pass", "NG"})
        Me.cmbbQCResult.Location = New System.Drawing.Point(250, 183)
        Me.cmbbQCResult.Name = "cmbbQCResult"
        Me.cmbbQCResult.Size = New System.Drawing.Size(47, 20)
        Me.cmbbQCResult.TabIndex = 3
        '
        'lblDate
        '
        Me.lblDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDate.ForeColor = System.Drawing.Color.White
        Me.lblDate.Location = New System.Drawing.Point(174, 59)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(161, 16)
        Me.lblDate.TabIndex = 1
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMeasNo
        '
        Me.lblMeasNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMeasNo.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasNo.ForeColor = System.Drawing.Color.White
        Me.lblMeasNo.Location = New System.Drawing.Point(174, 16)
        Me.lblMeasNo.Name = "lblMeasNo"
        Me.lblMeasNo.Size = New System.Drawing.Size(161, 16)
        Me.lblMeasNo.TabIndex = 1
        Me.lblMeasNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(6, 415)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 18)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Expiry control"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(6, 371)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 18)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Control lot No"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblContExpiryDate
        '
        Me.lblContExpiryDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblContExpiryDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblContExpiryDate.ForeColor = System.Drawing.Color.White
        Me.lblContExpiryDate.Location = New System.Drawing.Point(161, 417)
        Me.lblContExpiryDate.Name = "lblContExpiryDate"
        Me.lblContExpiryDate.Size = New System.Drawing.Size(161, 14)
        Me.lblContExpiryDate.TabIndex = 1
        Me.lblContExpiryDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblContLotNoDigit
        '
        Me.lblContLotNoDigit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblContLotNoDigit.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblContLotNoDigit.ForeColor = System.Drawing.Color.White
        Me.lblContLotNoDigit.Location = New System.Drawing.Point(170, 0)
        Me.lblContLotNoDigit.Name = "lblContLotNoDigit"
        Me.lblContLotNoDigit.Size = New System.Drawing.Size(54, 14)
        Me.lblContLotNoDigit.TabIndex = 2
        Me.lblContLotNoDigit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblContLotNo
        '
        Me.lblContLotNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblContLotNo.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblContLotNo.ForeColor = System.Drawing.Color.White
        Me.lblContLotNo.Location = New System.Drawing.Point(3, 0)
        Me.lblContLotNo.Name = "lblContLotNo"
        Me.lblContLotNo.Size = New System.Drawing.Size(161, 14)
        Me.lblContLotNo.TabIndex = 1
        Me.lblContLotNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(8, 456)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(199, 18)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Measurement sequence number "
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMeasNoSeq
        '
        Me.lblMeasNoSeq.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMeasNoSeq.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasNoSeq.ForeColor = System.Drawing.Color.White
        Me.lblMeasNoSeq.Location = New System.Drawing.Point(161, 458)
        Me.lblMeasNoSeq.Name = "lblMeasNoSeq"
        Me.lblMeasNoSeq.Size = New System.Drawing.Size(161, 14)
        Me.lblMeasNoSeq.TabIndex = 1
        Me.lblMeasNoSeq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNurseIDDigit
        '
        Me.lblNurseIDDigit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNurseIDDigit.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNurseIDDigit.ForeColor = System.Drawing.Color.White
        Me.lblNurseIDDigit.Location = New System.Drawing.Point(170, 0)
        Me.lblNurseIDDigit.Name = "lblNurseIDDigit"
        Me.lblNurseIDDigit.Size = New System.Drawing.Size(54, 14)
        Me.lblNurseIDDigit.TabIndex = 2
        Me.lblNurseIDDigit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNurseID
        '
        Me.lblNurseID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNurseID.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNurseID.ForeColor = System.Drawing.Color.White
        Me.lblNurseID.Location = New System.Drawing.Point(3, 0)
        Me.lblNurseID.Name = "lblNurseID"
        Me.lblNurseID.Size = New System.Drawing.Size(161, 14)
        Me.lblNurseID.TabIndex = 1
        Me.lblNurseID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(6, 349)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 18)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "HCP ID"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMeasConc
        '
        Me.lblMeasConc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMeasConc.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeasConc.ForeColor = System.Drawing.Color.White
        Me.lblMeasConc.Location = New System.Drawing.Point(174, 37)
        Me.lblMeasConc.Name = "lblMeasConc"
        Me.lblMeasConc.Size = New System.Drawing.Size(161, 16)
        Me.lblMeasConc.TabIndex = 1
        Me.lblMeasConc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnEnd
        '
        Me.btnEnd.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.Location = New System.Drawing.Point(46, 107)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(99, 40)
        Me.btnEnd.TabIndex = 1
        Me.btnEnd.Text = "Quit"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnDataRead
        '
        Me.btnDataRead.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDataRead.Location = New System.Drawing.Point(46, 61)
        Me.btnDataRead.Name = "btnDataRead"
        Me.btnDataRead.Size = New System.Drawing.Size(99, 40)
        Me.btnDataRead.TabIndex = 2
        Me.btnDataRead.Text = "Read"
        Me.btnDataRead.UseVisualStyleBackColor = True
        '
        'txtMeasNo
        '
        Me.txtMeasNo.Location = New System.Drawing.Point(62, 19)
        Me.txtMeasNo.Name = "txtMeasNo"
        Me.txtMeasNo.Size = New System.Drawing.Size(59, 19)
        Me.txtMeasNo.TabIndex = 3
        Me.txtMeasNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(12, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 18)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "No.: "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel4)
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel3)
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel2)
        Me.GroupBox1.Controls.Add(Me.lblMeasNoSeq)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.lblSensorExpiryDate)
        Me.GroupBox1.Controls.Add(Me.lblContExpiryDate)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel1)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.lblCRangeLower)
        Me.GroupBox1.Controls.Add(Me.lblCRangeUpper)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblDate)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.lblMeasNo)
        Me.GroupBox1.Controls.Add(Me.lblMeasConc)
        Me.GroupBox1.Location = New System.Drawing.Point(162, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(564, 497)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'FlowLayoutPanel4
        '
        Me.FlowLayoutPanel4.Controls.Add(Me.lblSensorLotNo)
        Me.FlowLayoutPanel4.Controls.Add(Me.lblSensorLotNoDigit)
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(161, 395)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(309, 16)
        Me.FlowLayoutPanel4.TabIndex = 7
        '
        'lblSensorLotNo
        '
        Me.lblSensorLotNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSensorLotNo.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSensorLotNo.ForeColor = System.Drawing.Color.White
        Me.lblSensorLotNo.Location = New System.Drawing.Point(3, 0)
        Me.lblSensorLotNo.Name = "lblSensorLotNo"
        Me.lblSensorLotNo.Size = New System.Drawing.Size(161, 14)
        Me.lblSensorLotNo.TabIndex = 1
        Me.lblSensorLotNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSensorLotNoDigit
        '
        Me.lblSensorLotNoDigit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSensorLotNoDigit.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSensorLotNoDigit.ForeColor = System.Drawing.Color.White
        Me.lblSensorLotNoDigit.Location = New System.Drawing.Point(170, 0)
        Me.lblSensorLotNoDigit.Name = "lblSensorLotNoDigit"
        Me.lblSensorLotNoDigit.Size = New System.Drawing.Size(54, 14)
        Me.lblSensorLotNoDigit.TabIndex = 2
        Me.lblSensorLotNoDigit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.lblContLotNo)
        Me.FlowLayoutPanel3.Controls.Add(Me.lblContLotNoDigit)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(161, 373)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(309, 16)
        Me.FlowLayoutPanel3.TabIndex = 7
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.lblNurseID)
        Me.FlowLayoutPanel2.Controls.Add(Me.lblNurseIDDigit)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(161, 351)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(309, 17)
        Me.FlowLayoutPanel2.TabIndex = 6
        '
        'lblSensorExpiryDate
        '
        Me.lblSensorExpiryDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSensorExpiryDate.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSensorExpiryDate.ForeColor = System.Drawing.Color.White
        Me.lblSensorExpiryDate.Location = New System.Drawing.Point(161, 438)
        Me.lblSensorExpiryDate.Name = "lblSensorExpiryDate"
        Me.lblSensorExpiryDate.Size = New System.Drawing.Size(161, 14)
        Me.lblSensorExpiryDate.TabIndex = 1
        Me.lblSensorExpiryDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(6, 436)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 18)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Sensor time"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(6, 393)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(87, 18)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Sensor lot No"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(6, 327)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(153, 18)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Control range lower limit"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(6, 306)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(154, 18)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Control range upper limit"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCRangeLower
        '
        Me.lblCRangeLower.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCRangeLower.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCRangeLower.ForeColor = System.Drawing.Color.White
        Me.lblCRangeLower.Location = New System.Drawing.Point(164, 328)
        Me.lblCRangeLower.Name = "lblCRangeLower"
        Me.lblCRangeLower.Size = New System.Drawing.Size(161, 16)
        Me.lblCRangeLower.TabIndex = 1
        Me.lblCRangeLower.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCRangeUpper
        '
        Me.lblCRangeUpper.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCRangeUpper.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCRangeUpper.ForeColor = System.Drawing.Color.White
        Me.lblCRangeUpper.Location = New System.Drawing.Point(164, 307)
        Me.lblCRangeUpper.Name = "lblCRangeUpper"
        Me.lblCRangeUpper.Size = New System.Drawing.Size(161, 16)
        Me.lblCRangeUpper.TabIndex = 1
        Me.lblCRangeUpper.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MSSubFormContResult
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(744, 526)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtMeasNo)
        Me.Controls.Add(Me.btnDataRead)
        Me.Controls.Add(Me.btnEnd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MSSubFormContResult"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Measurement result display"
        Me.TopMost = True
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblMeasConc As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cbCont As System.Windows.Forms.CheckBox
    Friend WithEvents cbDelete As System.Windows.Forms.CheckBox
    Friend WithEvents cbTemperture As System.Windows.Forms.CheckBox
    Friend WithEvents cbHigh2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbLow2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbControleNoRead As System.Windows.Forms.CheckBox
    Friend WithEvents cbNurseIDReadSet As System.Windows.Forms.CheckBox
    Friend WithEvents cbSensorNoReadSet As System.Windows.Forms.CheckBox
    Friend WithEvents lblNurseID As System.Windows.Forms.Label
    Friend WithEvents lblContLotNo As System.Windows.Forms.Label
    Friend WithEvents lblContExpiryDate As System.Windows.Forms.Label
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblMeasNo As System.Windows.Forms.Label
    Friend WithEvents cbNurseIDWasRead As System.Windows.Forms.CheckBox
    Friend WithEvents cbControlIDWasRead As System.Windows.Forms.CheckBox
    Friend WithEvents cbSensorIDWasRead As System.Windows.Forms.CheckBox
    Friend WithEvents cbRevisedByUser As System.Windows.Forms.CheckBox
    Friend WithEvents lblNurseIDDigit As System.Windows.Forms.Label
    Friend WithEvents lblContLotNoDigit As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblMeasNoSeq As System.Windows.Forms.Label
    Friend WithEvents btnDataRead As System.Windows.Forms.Button
    Friend WithEvents txtMeasNo As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbbContType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblCRangeLower As System.Windows.Forms.Label
    Friend WithEvents lblCRangeUpper As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel4 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblSensorLotNo As System.Windows.Forms.Label
    Friend WithEvents lblSensorLotNoDigit As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblSensorExpiryDate As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbbQCResult As System.Windows.Forms.ComboBox
End Class
