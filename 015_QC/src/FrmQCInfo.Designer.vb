<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQCInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQCInfo))
        Me.LblSerialNo = New System.Windows.Forms.Label()
        Me.LblMeasDateTime = New System.Windows.Forms.Label()
        Me.LblMeasValue = New System.Windows.Forms.Label()
        Me.LblQCPass = New System.Windows.Forms.Label()
        Me.LblContMark = New System.Windows.Forms.Label()
        Me.LblTempErrMark = New System.Windows.Forms.Label()
        Me.LblHiLoFlg = New System.Windows.Forms.Label()
        Me.LblSensorLotNo = New System.Windows.Forms.Label()
        Me.LblReagentLotNo = New System.Windows.Forms.Label()
        Me.LblMeasUserID = New System.Windows.Forms.Label()
        Me.LblQCMeasSeq = New System.Windows.Forms.Label()
        Me.LblReagentType = New System.Windows.Forms.Label()
        Me.LblReagentExpiryDate = New System.Windows.Forms.Label()
        Me.LblLowerLimit = New System.Windows.Forms.Label()
        Me.LblUpperLimit = New System.Windows.Forms.Label()
        Me.TxtSerialNo = New System.Windows.Forms.Label()
        Me.TxtMeasDateTime = New System.Windows.Forms.Label()
        Me.TxtMeasValue = New System.Windows.Forms.Label()
        Me.TxtQCPass = New System.Windows.Forms.Label()
        Me.TxtContMark = New System.Windows.Forms.Label()
        Me.TxtTempErrMark = New System.Windows.Forms.Label()
        Me.TxtHiLoFlg = New System.Windows.Forms.Label()
        Me.TxtSensorLotNo = New System.Windows.Forms.Label()
        Me.TxtReagentLotNo = New System.Windows.Forms.Label()
        Me.TxtMeasUserID = New System.Windows.Forms.Label()
        Me.TxtQCMeasSeq = New System.Windows.Forms.Label()
        Me.TxtReagentType = New System.Windows.Forms.Label()
        Me.TxtReagentExpiryDate = New System.Windows.Forms.Label()
        Me.TxtLowerLimit = New System.Windows.Forms.Label()
        Me.TxtUpperLimit = New System.Windows.Forms.Label()
        Me.GrpReagent = New System.Windows.Forms.GroupBox()
        Me.TxtSensorExpiryDate = New System.Windows.Forms.Label()
        Me.LblSendorExpiryDate = New System.Windows.Forms.Label()
        Me.GrpMeas = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtMeasUserName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtMachineName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtByotoName = New System.Windows.Forms.Label()
        Me.lblBtnClose = New System.Windows.Forms.Label()
        Me.lblBtnDelete = New System.Windows.Forms.Label()
        Me.GrpReagent.SuspendLayout
        Me.GrpMeas.SuspendLayout
        Me.SuspendLayout
        '
        'LblSerialNo
        '
        Me.LblSerialNo.AutoSize = true
        Me.LblSerialNo.Location = New System.Drawing.Point(8, 27)
        Me.LblSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSerialNo.Name = "LblSerialNo"
        Me.LblSerialNo.Size = New System.Drawing.Size(113, 23)
        Me.LblSerialNo.TabIndex = 1
        Me.LblSerialNo.Text = "Serial number"
        '
        'LblMeasDateTime
        '
        Me.LblMeasDateTime.AutoSize = true
        Me.LblMeasDateTime.Location = New System.Drawing.Point(8, 216)
        Me.LblMeasDateTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMeasDateTime.Name = "LblMeasDateTime"
        Me.LblMeasDateTime.Size = New System.Drawing.Size(131, 23)
        Me.LblMeasDateTime.TabIndex = 2
        Me.LblMeasDateTime.Text = "Meas. date/time"
        '
        'LblMeasValue
        '
        Me.LblMeasValue.AutoSize = true
        Me.LblMeasValue.Location = New System.Drawing.Point(8, 243)
        Me.LblMeasValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMeasValue.Name = "LblMeasValue"
        Me.LblMeasValue.Size = New System.Drawing.Size(147, 23)
        Me.LblMeasValue.TabIndex = 3
        Me.LblMeasValue.Text = "Measurement data"
        '
        'LblQCPass
        '
        Me.LblQCPass.AutoSize = true
        Me.LblQCPass.Location = New System.Drawing.Point(8, 270)
        Me.LblQCPass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblQCPass.Name = "LblQCPass"
        Me.LblQCPass.Size = New System.Drawing.Size(72, 23)
        Me.LblQCPass.TabIndex = 4
        Me.LblQCPass.Text = "Good/NG"
        '
        'LblContMark
        '
        Me.LblContMark.AutoSize = true
        Me.LblContMark.Location = New System.Drawing.Point(8, 328)
        Me.LblContMark.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblContMark.Name = "LblContMark"
        Me.LblContMark.Size = New System.Drawing.Size(68, 23)
        Me.LblContMark.TabIndex = 5
        Me.LblContMark.Text = "Control "
        '
        'LblTempErrMark
        '
        Me.LblTempErrMark.AutoSize = true
        Me.LblTempErrMark.Location = New System.Drawing.Point(8, 355)
        Me.LblTempErrMark.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblTempErrMark.Name = "LblTempErrMark"
        Me.LblTempErrMark.Size = New System.Drawing.Size(139, 23)
        Me.LblTempErrMark.TabIndex = 6
        Me.LblTempErrMark.Text = "Abnl temp. marks"
        '
        'LblHiLoFlg
        '
        Me.LblHiLoFlg.AutoSize = true
        Me.LblHiLoFlg.Location = New System.Drawing.Point(8, 382)
        Me.LblHiLoFlg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblHiLoFlg.Name = "LblHiLoFlg"
        Me.LblHiLoFlg.Size = New System.Drawing.Size(82, 23)
        Me.LblHiLoFlg.TabIndex = 7
        Me.LblHiLoFlg.Text = "Hi/Lo flag"
        '
        'LblSensorLotNo
        '
        Me.LblSensorLotNo.AutoSize = true
        Me.LblSensorLotNo.Location = New System.Drawing.Point(13, 27)
        Me.LblSensorLotNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSensorLotNo.Name = "LblSensorLotNo"
        Me.LblSensorLotNo.Size = New System.Drawing.Size(109, 23)
        Me.LblSensorLotNo.TabIndex = 8
        Me.LblSensorLotNo.Text = "Sensor lot No"
        '
        'LblReagentLotNo
        '
        Me.LblReagentLotNo.AutoSize = true
        Me.LblReagentLotNo.Location = New System.Drawing.Point(13, 54)
        Me.LblReagentLotNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblReagentLotNo.Name = "LblReagentLotNo"
        Me.LblReagentLotNo.Size = New System.Drawing.Size(120, 23)
        Me.LblReagentLotNo.TabIndex = 9
        Me.LblReagentLotNo.Text = "Reagent lot No"
        '
        'LblMeasUserID
        '
        Me.LblMeasUserID.AutoSize = true
        Me.LblMeasUserID.Location = New System.Drawing.Point(8, 108)
        Me.LblMeasUserID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMeasUserID.Name = "LblMeasUserID"
        Me.LblMeasUserID.Size = New System.Drawing.Size(62, 23)
        Me.LblMeasUserID.TabIndex = 10
        Me.LblMeasUserID.Text = "HCP ID"
        '
        'LblQCMeasSeq
        '
        Me.LblQCMeasSeq.AutoSize = true
        Me.LblQCMeasSeq.Location = New System.Drawing.Point(8, 189)
        Me.LblQCMeasSeq.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblQCMeasSeq.Name = "LblQCMeasSeq"
        Me.LblQCMeasSeq.Size = New System.Drawing.Size(120, 23)
        Me.LblQCMeasSeq.TabIndex = 11
        Me.LblQCMeasSeq.Text = "Meas. numbers"
        '
        'LblReagentType
        '
        Me.LblReagentType.AutoSize = true
        Me.LblReagentType.Location = New System.Drawing.Point(13, 101)
        Me.LblReagentType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblReagentType.Name = "LblReagentType"
        Me.LblReagentType.Size = New System.Drawing.Size(97, 23)
        Me.LblReagentType.TabIndex = 12
        Me.LblReagentType.Text = "Conc. levels"
        '
        'LblReagentExpiryDate
        '
        Me.LblReagentExpiryDate.AutoSize = true
        Me.LblReagentExpiryDate.Location = New System.Drawing.Point(13, 216)
        Me.LblReagentExpiryDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblReagentExpiryDate.Name = "LblReagentExpiryDate"
        Me.LblReagentExpiryDate.Size = New System.Drawing.Size(187, 23)
        Me.LblReagentExpiryDate.TabIndex = 13
        Me.LblReagentExpiryDate.Text = "Reagent expiration date"
        '
        'LblLowerLimit
        '
        Me.LblLowerLimit.AutoSize = true
        Me.LblLowerLimit.Location = New System.Drawing.Point(13, 128)
        Me.LblLowerLimit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblLowerLimit.Name = "LblLowerLimit"
        Me.LblLowerLimit.Size = New System.Drawing.Size(194, 23)
        Me.LblLowerLimit.TabIndex = 14
        Me.LblLowerLimit.Text = "Conc. range (lower limit)"
        '
        'LblUpperLimit
        '
        Me.LblUpperLimit.AutoSize = true
        Me.LblUpperLimit.Location = New System.Drawing.Point(13, 155)
        Me.LblUpperLimit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblUpperLimit.Name = "LblUpperLimit"
        Me.LblUpperLimit.Size = New System.Drawing.Size(196, 23)
        Me.LblUpperLimit.TabIndex = 15
        Me.LblUpperLimit.Text = "Conc. range (upper limit)"
        '
        'TxtSerialNo
        '
        Me.TxtSerialNo.AutoSize = true
        Me.TxtSerialNo.Location = New System.Drawing.Point(191, 27)
        Me.TxtSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtSerialNo.Name = "TxtSerialNo"
        Me.TxtSerialNo.Size = New System.Drawing.Size(100, 23)
        Me.TxtSerialNo.TabIndex = 18
        Me.TxtSerialNo.Text = "**********"
        '
        'TxtMeasDateTime
        '
        Me.TxtMeasDateTime.AutoSize = true
        Me.TxtMeasDateTime.Location = New System.Drawing.Point(191, 216)
        Me.TxtMeasDateTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtMeasDateTime.Name = "TxtMeasDateTime"
        Me.TxtMeasDateTime.Size = New System.Drawing.Size(100, 23)
        Me.TxtMeasDateTime.TabIndex = 19
        Me.TxtMeasDateTime.Text = "**********"
        '
        'TxtMeasValue
        '
        Me.TxtMeasValue.AutoSize = true
        Me.TxtMeasValue.Location = New System.Drawing.Point(191, 243)
        Me.TxtMeasValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtMeasValue.Name = "TxtMeasValue"
        Me.TxtMeasValue.Size = New System.Drawing.Size(100, 23)
        Me.TxtMeasValue.TabIndex = 20
        Me.TxtMeasValue.Text = "**********"
        '
        'TxtQCPass
        '
        Me.TxtQCPass.AutoSize = true
        Me.TxtQCPass.Location = New System.Drawing.Point(191, 270)
        Me.TxtQCPass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtQCPass.Name = "TxtQCPass"
        Me.TxtQCPass.Size = New System.Drawing.Size(100, 23)
        Me.TxtQCPass.TabIndex = 21
        Me.TxtQCPass.Text = "**********"
        '
        'TxtContMark
        '
        Me.TxtContMark.AutoSize = true
        Me.TxtContMark.Location = New System.Drawing.Point(191, 328)
        Me.TxtContMark.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtContMark.Name = "TxtContMark"
        Me.TxtContMark.Size = New System.Drawing.Size(100, 23)
        Me.TxtContMark.TabIndex = 22
        Me.TxtContMark.Text = "**********"
        '
        'TxtTempErrMark
        '
        Me.TxtTempErrMark.AutoSize = true
        Me.TxtTempErrMark.Location = New System.Drawing.Point(191, 355)
        Me.TxtTempErrMark.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtTempErrMark.Name = "TxtTempErrMark"
        Me.TxtTempErrMark.Size = New System.Drawing.Size(100, 23)
        Me.TxtTempErrMark.TabIndex = 23
        Me.TxtTempErrMark.Text = "**********"
        '
        'TxtHiLoFlg
        '
        Me.TxtHiLoFlg.AutoSize = true
        Me.TxtHiLoFlg.Location = New System.Drawing.Point(191, 382)
        Me.TxtHiLoFlg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtHiLoFlg.Name = "TxtHiLoFlg"
        Me.TxtHiLoFlg.Size = New System.Drawing.Size(100, 23)
        Me.TxtHiLoFlg.TabIndex = 24
        Me.TxtHiLoFlg.Text = "**********"
        '
        'TxtSensorLotNo
        '
        Me.TxtSensorLotNo.AutoSize = true
        Me.TxtSensorLotNo.Location = New System.Drawing.Point(241, 27)
        Me.TxtSensorLotNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtSensorLotNo.Name = "TxtSensorLotNo"
        Me.TxtSensorLotNo.Size = New System.Drawing.Size(100, 23)
        Me.TxtSensorLotNo.TabIndex = 25
        Me.TxtSensorLotNo.Text = "**********"
        '
        'TxtReagentLotNo
        '
        Me.TxtReagentLotNo.AutoSize = true
        Me.TxtReagentLotNo.Location = New System.Drawing.Point(241, 54)
        Me.TxtReagentLotNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtReagentLotNo.Name = "TxtReagentLotNo"
        Me.TxtReagentLotNo.Size = New System.Drawing.Size(100, 23)
        Me.TxtReagentLotNo.TabIndex = 26
        Me.TxtReagentLotNo.Text = "**********"
        '
        'TxtMeasUserID
        '
        Me.TxtMeasUserID.AutoSize = true
        Me.TxtMeasUserID.Location = New System.Drawing.Point(191, 108)
        Me.TxtMeasUserID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtMeasUserID.Name = "TxtMeasUserID"
        Me.TxtMeasUserID.Size = New System.Drawing.Size(100, 23)
        Me.TxtMeasUserID.TabIndex = 27
        Me.TxtMeasUserID.Text = "**********"
        '
        'TxtQCMeasSeq
        '
        Me.TxtQCMeasSeq.AutoSize = true
        Me.TxtQCMeasSeq.Location = New System.Drawing.Point(191, 189)
        Me.TxtQCMeasSeq.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtQCMeasSeq.Name = "TxtQCMeasSeq"
        Me.TxtQCMeasSeq.Size = New System.Drawing.Size(100, 23)
        Me.TxtQCMeasSeq.TabIndex = 28
        Me.TxtQCMeasSeq.Text = "**********"
        '
        'TxtReagentType
        '
        Me.TxtReagentType.AutoSize = true
        Me.TxtReagentType.Location = New System.Drawing.Point(241, 101)
        Me.TxtReagentType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtReagentType.Name = "TxtReagentType"
        Me.TxtReagentType.Size = New System.Drawing.Size(100, 23)
        Me.TxtReagentType.TabIndex = 29
        Me.TxtReagentType.Text = "**********"
        '
        'TxtReagentExpiryDate
        '
        Me.TxtReagentExpiryDate.AutoSize = true
        Me.TxtReagentExpiryDate.Location = New System.Drawing.Point(241, 216)
        Me.TxtReagentExpiryDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtReagentExpiryDate.Name = "TxtReagentExpiryDate"
        Me.TxtReagentExpiryDate.Size = New System.Drawing.Size(100, 23)
        Me.TxtReagentExpiryDate.TabIndex = 30
        Me.TxtReagentExpiryDate.Text = "**********"
        '
        'TxtLowerLimit
        '
        Me.TxtLowerLimit.AutoSize = true
        Me.TxtLowerLimit.Location = New System.Drawing.Point(241, 128)
        Me.TxtLowerLimit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtLowerLimit.Name = "TxtLowerLimit"
        Me.TxtLowerLimit.Size = New System.Drawing.Size(100, 23)
        Me.TxtLowerLimit.TabIndex = 31
        Me.TxtLowerLimit.Text = "**********"
        '
        'TxtUpperLimit
        '
        Me.TxtUpperLimit.AutoSize = true
        Me.TxtUpperLimit.Location = New System.Drawing.Point(241, 155)
        Me.TxtUpperLimit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtUpperLimit.Name = "TxtUpperLimit"
        Me.TxtUpperLimit.Size = New System.Drawing.Size(100, 23)
        Me.TxtUpperLimit.TabIndex = 32
        Me.TxtUpperLimit.Text = "**********"
        '
        'GrpReagent
        '
        Me.GrpReagent.Controls.Add(Me.TxtSensorExpiryDate)
        Me.GrpReagent.Controls.Add(Me.LblSendorExpiryDate)
        Me.GrpReagent.Controls.Add(Me.LblSensorLotNo)
        Me.GrpReagent.Controls.Add(Me.TxtUpperLimit)
        Me.GrpReagent.Controls.Add(Me.LblReagentLotNo)
        Me.GrpReagent.Controls.Add(Me.TxtLowerLimit)
        Me.GrpReagent.Controls.Add(Me.TxtSensorLotNo)
        Me.GrpReagent.Controls.Add(Me.TxtReagentExpiryDate)
        Me.GrpReagent.Controls.Add(Me.TxtReagentLotNo)
        Me.GrpReagent.Controls.Add(Me.TxtReagentType)
        Me.GrpReagent.Controls.Add(Me.LblReagentType)
        Me.GrpReagent.Controls.Add(Me.LblReagentExpiryDate)
        Me.GrpReagent.Controls.Add(Me.LblLowerLimit)
        Me.GrpReagent.Controls.Add(Me.LblUpperLimit)
        Me.GrpReagent.ForeColor = System.Drawing.Color.White
        Me.GrpReagent.Location = New System.Drawing.Point(533, 13)
        Me.GrpReagent.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpReagent.Name = "GrpReagent"
        Me.GrpReagent.Padding = New System.Windows.Forms.Padding(4)
        Me.GrpReagent.Size = New System.Drawing.Size(496, 433)
        Me.GrpReagent.TabIndex = 33
        Me.GrpReagent.TabStop = false
        Me.GrpReagent.Text = "Sensor and reagent information"
        '
        'TxtSensorExpiryDate
        '
        Me.TxtSensorExpiryDate.AutoSize = true
        Me.TxtSensorExpiryDate.Location = New System.Drawing.Point(241, 243)
        Me.TxtSensorExpiryDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtSensorExpiryDate.Name = "TxtSensorExpiryDate"
        Me.TxtSensorExpiryDate.Size = New System.Drawing.Size(100, 23)
        Me.TxtSensorExpiryDate.TabIndex = 34
        Me.TxtSensorExpiryDate.Text = "**********"
        '
        'LblSendorExpiryDate
        '
        Me.LblSendorExpiryDate.AutoSize = true
        Me.LblSendorExpiryDate.Location = New System.Drawing.Point(13, 243)
        Me.LblSendorExpiryDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSendorExpiryDate.Name = "LblSendorExpiryDate"
        Me.LblSendorExpiryDate.Size = New System.Drawing.Size(176, 23)
        Me.LblSendorExpiryDate.TabIndex = 33
        Me.LblSendorExpiryDate.Text = "Sensor expiration date"
        '
        'GrpMeas
        '
        Me.GrpMeas.Controls.Add(Me.Label5)
        Me.GrpMeas.Controls.Add(Me.TxtMeasUserName)
        Me.GrpMeas.Controls.Add(Me.Label3)
        Me.GrpMeas.Controls.Add(Me.TxtMachineName)
        Me.GrpMeas.Controls.Add(Me.Label1)
        Me.GrpMeas.Controls.Add(Me.TxtByotoName)
        Me.GrpMeas.Controls.Add(Me.LblSerialNo)
        Me.GrpMeas.Controls.Add(Me.TxtSerialNo)
        Me.GrpMeas.Controls.Add(Me.TxtHiLoFlg)
        Me.GrpMeas.Controls.Add(Me.TxtQCMeasSeq)
        Me.GrpMeas.Controls.Add(Me.TxtTempErrMark)
        Me.GrpMeas.Controls.Add(Me.LblMeasUserID)
        Me.GrpMeas.Controls.Add(Me.LblHiLoFlg)
        Me.GrpMeas.Controls.Add(Me.TxtContMark)
        Me.GrpMeas.Controls.Add(Me.TxtMeasUserID)
        Me.GrpMeas.Controls.Add(Me.TxtQCPass)
        Me.GrpMeas.Controls.Add(Me.LblTempErrMark)
        Me.GrpMeas.Controls.Add(Me.LblQCMeasSeq)
        Me.GrpMeas.Controls.Add(Me.TxtMeasValue)
        Me.GrpMeas.Controls.Add(Me.LblMeasDateTime)
        Me.GrpMeas.Controls.Add(Me.LblContMark)
        Me.GrpMeas.Controls.Add(Me.TxtMeasDateTime)
        Me.GrpMeas.Controls.Add(Me.LblMeasValue)
        Me.GrpMeas.Controls.Add(Me.LblQCPass)
        Me.GrpMeas.ForeColor = System.Drawing.Color.White
        Me.GrpMeas.Location = New System.Drawing.Point(22, 13)
        Me.GrpMeas.Margin = New System.Windows.Forms.Padding(4)
        Me.GrpMeas.Name = "GrpMeas"
        Me.GrpMeas.Padding = New System.Windows.Forms.Padding(4)
        Me.GrpMeas.Size = New System.Drawing.Size(496, 433)
        Me.GrpMeas.TabIndex = 34
        Me.GrpMeas.TabStop = false
        Me.GrpMeas.Text = "Control meas. Info"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(8, 135)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 23)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "HCP name"
        '
        'TxtMeasUserName
        '
        Me.TxtMeasUserName.AutoSize = true
        Me.TxtMeasUserName.Location = New System.Drawing.Point(191, 135)
        Me.TxtMeasUserName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtMeasUserName.Name = "TxtMeasUserName"
        Me.TxtMeasUserName.Size = New System.Drawing.Size(100, 23)
        Me.TxtMeasUserName.TabIndex = 34
        Me.TxtMeasUserName.Text = "**********"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(8, 81)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 23)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Meter ID"
        '
        'TxtMachineName
        '
        Me.TxtMachineName.AutoSize = true
        Me.TxtMachineName.Location = New System.Drawing.Point(191, 81)
        Me.TxtMachineName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtMachineName.Name = "TxtMachineName"
        Me.TxtMachineName.Size = New System.Drawing.Size(100, 23)
        Me.TxtMachineName.TabIndex = 32
        Me.TxtMachineName.Text = "**********"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(8, 54)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 23)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Ward"
        '
        'TxtByotoName
        '
        Me.TxtByotoName.AutoSize = true
        Me.TxtByotoName.Location = New System.Drawing.Point(191, 54)
        Me.TxtByotoName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtByotoName.Name = "TxtByotoName"
        Me.TxtByotoName.Size = New System.Drawing.Size(100, 23)
        Me.TxtByotoName.TabIndex = 30
        Me.TxtByotoName.Text = "**********"
        '
        'lblBtnClose
        '
        Me.lblBtnClose.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnClose.ForeColor = System.Drawing.Color.White
        Me.lblBtnClose.Image = Global.QC.My.Resources.Resources.btnNormal
        Me.lblBtnClose.Location = New System.Drawing.Point(1127, 23)
        Me.lblBtnClose.Name = "lblBtnClose"
        Me.lblBtnClose.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnClose.TabIndex = 107
        Me.lblBtnClose.Text = "Close"
        Me.lblBtnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnDelete
        '
        Me.lblBtnDelete.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnDelete.ForeColor = System.Drawing.Color.White
        Me.lblBtnDelete.Image = Global.QC.My.Resources.Resources.btnNormal
        Me.lblBtnDelete.Location = New System.Drawing.Point(1127, 67)
        Me.lblBtnDelete.Name = "lblBtnDelete"
        Me.lblBtnDelete.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnDelete.TabIndex = 108
        Me.lblBtnDelete.Text = "Delete"
        Me.lblBtnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmQCInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9!, 23!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(1342, 682)
        Me.Controls.Add(Me.lblBtnDelete)
        Me.Controls.Add(Me.lblBtnClose)
        Me.Controls.Add(Me.GrpMeas)
        Me.Controls.Add(Me.GrpReagent)
        Me.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.KeyPreview = true
        Me.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = CLASS_NAME
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quality control details"
        Me.TopMost = true
        Me.GrpReagent.ResumeLayout(false)
        Me.GrpReagent.PerformLayout
        Me.GrpMeas.ResumeLayout(false)
        Me.GrpMeas.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents LblSerialNo As System.Windows.Forms.Label
    Friend WithEvents LblMeasDateTime As System.Windows.Forms.Label
    Friend WithEvents LblMeasValue As System.Windows.Forms.Label
    Friend WithEvents LblQCPass As System.Windows.Forms.Label
    Friend WithEvents LblContMark As System.Windows.Forms.Label
    Friend WithEvents LblTempErrMark As System.Windows.Forms.Label
    Friend WithEvents LblHiLoFlg As System.Windows.Forms.Label
    Friend WithEvents LblSensorLotNo As System.Windows.Forms.Label
    Friend WithEvents LblReagentLotNo As System.Windows.Forms.Label
    Friend WithEvents LblMeasUserID As System.Windows.Forms.Label
    Friend WithEvents LblQCMeasSeq As System.Windows.Forms.Label
    Friend WithEvents LblReagentType As System.Windows.Forms.Label
    Friend WithEvents LblReagentExpiryDate As System.Windows.Forms.Label
    Friend WithEvents LblLowerLimit As System.Windows.Forms.Label
    Friend WithEvents LblUpperLimit As System.Windows.Forms.Label
    Friend WithEvents TxtSerialNo As System.Windows.Forms.Label
    Friend WithEvents TxtMeasDateTime As System.Windows.Forms.Label
    Friend WithEvents TxtMeasValue As System.Windows.Forms.Label
    Friend WithEvents TxtQCPass As System.Windows.Forms.Label
    Friend WithEvents TxtContMark As System.Windows.Forms.Label
    Friend WithEvents TxtTempErrMark As System.Windows.Forms.Label
    Friend WithEvents TxtHiLoFlg As System.Windows.Forms.Label
    Friend WithEvents TxtSensorLotNo As System.Windows.Forms.Label
    Friend WithEvents TxtReagentLotNo As System.Windows.Forms.Label
    Friend WithEvents TxtMeasUserID As System.Windows.Forms.Label
    Friend WithEvents TxtQCMeasSeq As System.Windows.Forms.Label
    Friend WithEvents TxtReagentType As System.Windows.Forms.Label
    Friend WithEvents TxtReagentExpiryDate As System.Windows.Forms.Label
    Friend WithEvents TxtLowerLimit As System.Windows.Forms.Label
    Friend WithEvents TxtUpperLimit As System.Windows.Forms.Label
    Friend WithEvents GrpReagent As System.Windows.Forms.GroupBox
    Friend WithEvents TxtSensorExpiryDate As System.Windows.Forms.Label
    Friend WithEvents LblSendorExpiryDate As System.Windows.Forms.Label
    Friend WithEvents GrpMeas As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtMeasUserName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtMachineName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtByotoName As System.Windows.Forms.Label
    Friend WithEvents lblBtnClose As System.Windows.Forms.Label
    Friend WithEvents lblBtnDelete As System.Windows.Forms.Label
End Class
