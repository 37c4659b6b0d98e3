<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetParam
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpMeter = New System.Windows.Forms.GroupBox()
        Me.flpMeter = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnReadSetting = New System.Windows.Forms.Button()
        Me.btnWriteDefault = New System.Windows.Forms.Button()
        Me.btnMachineName = New System.Windows.Forms.Button()
        Me.btnTimeSet = New System.Windows.Forms.Button()
        Me.btnBuzzer = New System.Windows.Forms.Button()
        Me.btnBarCode = New System.Windows.Forms.Button()
        Me.btnReadInput = New System.Windows.Forms.Button()
        Me.btnContResult = New System.Windows.Forms.Button()
        Me.btnPatientInfo = New System.Windows.Forms.Button()
        Me.btnNurseInfo = New System.Windows.Forms.Button()
        Me.btnSearchPatient = New System.Windows.Forms.Button()
        Me.btnSearchUser = New System.Windows.Forms.Button()
        Me.grpDelete = New System.Windows.Forms.GroupBox()
        Me.flpDelete = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnDeleteMeasData = New System.Windows.Forms.Button()
        Me.btnDeleteMeterData = New System.Windows.Forms.Button()
        Me.btnDeleteOrderData = New System.Windows.Forms.Button()
        Me.btnDeletePatientData = New System.Windows.Forms.Button()
        Me.btnDeleteQcData = New System.Windows.Forms.Button()
        Me.dgSetting = New System.Windows.Forms.DataGridView()
        Me.colItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpMeter.SuspendLayout()
        Me.flpMeter.SuspendLayout()
        Me.grpDelete.SuspendLayout()
        Me.flpDelete.SuspendLayout()
        CType(Me.dgSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMeter
        '
        Me.grpMeter.Controls.Add(Me.flpMeter)
        Me.grpMeter.Location = New System.Drawing.Point(12, 12)
        Me.grpMeter.Name = "grpMeter"
        Me.grpMeter.Size = New System.Drawing.Size(660, 112)
        Me.grpMeter.TabIndex = 0
        Me.grpMeter.TabStop = False
        Me.grpMeter.Text = "Meter"
        '
        'flpMeter
        '
        Me.flpMeter.Controls.Add(Me.btnReadSetting)
        Me.flpMeter.Controls.Add(Me.btnWriteDefault)
        Me.flpMeter.Controls.Add(Me.btnMachineName)
        Me.flpMeter.Controls.Add(Me.btnTimeSet)
        Me.flpMeter.Controls.Add(Me.btnBuzzer)
        Me.flpMeter.Controls.Add(Me.btnBarCode)
        Me.flpMeter.Controls.Add(Me.btnReadInput)
        Me.flpMeter.Controls.Add(Me.btnContResult)
        Me.flpMeter.Controls.Add(Me.btnPatientInfo)
        Me.flpMeter.Controls.Add(Me.btnNurseInfo)
        Me.flpMeter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpMeter.Name = "flpMeter"
        Me.flpMeter.TabIndex = 0
        '
        'btnReadSetting
        '
        Me.btnReadSetting.Name = "btnReadSetting"
        Me.btnReadSetting.Size = New System.Drawing.Size(120, 36)
        Me.btnReadSetting.TabIndex = 0
        Me.btnReadSetting.Text = "Read settings"
        '
        'btnWriteDefault
        '
        Me.btnWriteDefault.Name = "btnWriteDefault"
        Me.btnWriteDefault.Size = New System.Drawing.Size(120, 36)
        Me.btnWriteDefault.TabIndex = 1
        Me.btnWriteDefault.Text = "Initialize settings"
        '
        'btnMachineName
        '
        Me.btnMachineName.Name = "btnMachineName"
        Me.btnMachineName.Size = New System.Drawing.Size(120, 36)
        Me.btnMachineName.TabIndex = 2
        Me.btnMachineName.Text = "Meter name"
        '
        'btnTimeSet
        '
        Me.btnTimeSet.Name = "btnTimeSet"
        Me.btnTimeSet.Size = New System.Drawing.Size(120, 36)
        Me.btnTimeSet.TabIndex = 3
        Me.btnTimeSet.Text = "Clock"
        '
        'btnBuzzer
        '
        Me.btnBuzzer.Name = "btnBuzzer"
        Me.btnBuzzer.Size = New System.Drawing.Size(120, 36)
        Me.btnBuzzer.TabIndex = 4
        Me.btnBuzzer.Text = "Buzzer sound"
        '
        'btnBarCode
        '
        Me.btnBarCode.Name = "btnBarCode"
        Me.btnBarCode.Size = New System.Drawing.Size(120, 36)
        Me.btnBarCode.TabIndex = 5
        Me.btnBarCode.Text = "Barcode"
        '
        'btnReadInput
        '
        Me.btnReadInput.Name = "btnReadInput"
        Me.btnReadInput.Size = New System.Drawing.Size(120, 36)
        Me.btnReadInput.TabIndex = 6
        Me.btnReadInput.Text = "Input status"
        '
        'btnContResult
        '
        Me.btnContResult.Name = "btnContResult"
        Me.btnContResult.Size = New System.Drawing.Size(120, 36)
        Me.btnContResult.TabIndex = 7
        Me.btnContResult.Text = "Control result"
        '
        'btnPatientInfo
        '
        Me.btnPatientInfo.Name = "btnPatientInfo"
        Me.btnPatientInfo.Size = New System.Drawing.Size(120, 36)
        Me.btnPatientInfo.TabIndex = 8
        Me.btnPatientInfo.Text = "Patient information"
        '
        'btnNurseInfo
        '
        Me.btnNurseInfo.Name = "btnNurseInfo"
        Me.btnNurseInfo.Size = New System.Drawing.Size(120, 36)
        Me.btnNurseInfo.TabIndex = 9
        Me.btnNurseInfo.Text = "HCP information"
        '
        'grpDelete
        '
        Me.grpDelete.Controls.Add(Me.flpDelete)
        Me.grpDelete.Location = New System.Drawing.Point(12, 130)
        Me.grpDelete.Name = "grpDelete"
        Me.grpDelete.Size = New System.Drawing.Size(660, 106)
        Me.grpDelete.TabIndex = 1
        Me.grpDelete.TabStop = False
        Me.grpDelete.Text = "Data"
        '
        'flpDelete
        '
        Me.flpDelete.Controls.Add(Me.btnDeleteMeasData)
        Me.flpDelete.Controls.Add(Me.btnDeleteMeterData)
        Me.flpDelete.Controls.Add(Me.btnDeleteOrderData)
        Me.flpDelete.Controls.Add(Me.btnDeletePatientData)
        Me.flpDelete.Controls.Add(Me.btnDeleteQcData)
        Me.flpDelete.Controls.Add(Me.btnSearchPatient)
        Me.flpDelete.Controls.Add(Me.btnSearchUser)
        Me.flpDelete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpDelete.Name = "flpDelete"
        Me.flpDelete.TabIndex = 0
        '
        'btnDeleteMeasData
        '
        Me.btnDeleteMeasData.Name = "btnDeleteMeasData"
        Me.btnDeleteMeasData.Size = New System.Drawing.Size(120, 36)
        Me.btnDeleteMeasData.TabIndex = 0
        Me.btnDeleteMeasData.Text = "Blood glucose data"
        '
        'btnDeleteMeterData
        '
        Me.btnDeleteMeterData.Name = "btnDeleteMeterData"
        Me.btnDeleteMeterData.Size = New System.Drawing.Size(120, 36)
        Me.btnDeleteMeterData.TabIndex = 1
        Me.btnDeleteMeterData.Text = "Meter data"
        '
        'btnDeleteOrderData
        '
        Me.btnDeleteOrderData.Name = "btnDeleteOrderData"
        Me.btnDeleteOrderData.Size = New System.Drawing.Size(120, 36)
        Me.btnDeleteOrderData.TabIndex = 2
        Me.btnDeleteOrderData.Text = "Order data"
        '
        'btnDeletePatientData
        '
        Me.btnDeletePatientData.Name = "btnDeletePatientData"
        Me.btnDeletePatientData.Size = New System.Drawing.Size(120, 36)
        Me.btnDeletePatientData.TabIndex = 3
        Me.btnDeletePatientData.Text = "Patient data"
        '
        'btnDeleteQcData
        '
        Me.btnDeleteQcData.Name = "btnDeleteQcData"
        Me.btnDeleteQcData.Size = New System.Drawing.Size(120, 36)
        Me.btnDeleteQcData.TabIndex = 4
        Me.btnDeleteQcData.Text = "QC data"
        '
        'btnSearchPatient
        '
        Me.btnSearchPatient.Name = "btnSearchPatient"
        Me.btnSearchPatient.Size = New System.Drawing.Size(120, 36)
        Me.btnSearchPatient.TabIndex = 5
        Me.btnSearchPatient.Text = "Patient search"
        '
        'btnSearchUser
        '
        Me.btnSearchUser.Name = "btnSearchUser"
        Me.btnSearchUser.Size = New System.Drawing.Size(120, 36)
        Me.btnSearchUser.TabIndex = 6
        Me.btnSearchUser.Text = "HCP search"
        '
        'dgSetting
        '
        Me.dgSetting.AllowUserToAddRows = False
        Me.dgSetting.AllowUserToDeleteRows = False
        Me.dgSetting.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colItem, Me.colValue})
        Me.dgSetting.Location = New System.Drawing.Point(12, 242)
        Me.dgSetting.Name = "dgSetting"
        Me.dgSetting.ReadOnly = True
        Me.dgSetting.RowHeadersVisible = False
        Me.dgSetting.Size = New System.Drawing.Size(660, 258)
        Me.dgSetting.TabIndex = 2
        '
        'colItem
        '
        Me.colItem.HeaderText = "Item"
        Me.colItem.Name = "colItem"
        Me.colItem.Width = 300
        '
        'colValue
        '
        Me.colValue.HeaderText = "Value"
        Me.colValue.Name = "colValue"
        Me.colValue.Width = 320
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 510)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(540, 24)
        Me.lblStatus.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(562, 506)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(110, 32)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'FormSetParam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 548)
        Me.Controls.Add(Me.grpMeter)
        Me.Controls.Add(Me.grpDelete)
        Me.Controls.Add(Me.dgSetting)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSetParam"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meter settings"
        Me.grpMeter.ResumeLayout(False)
        Me.flpMeter.ResumeLayout(False)
        Me.grpDelete.ResumeLayout(False)
        Me.flpDelete.ResumeLayout(False)
        CType(Me.dgSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMeter As System.Windows.Forms.GroupBox
    Friend WithEvents flpMeter As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnReadSetting As System.Windows.Forms.Button
    Friend WithEvents btnWriteDefault As System.Windows.Forms.Button
    Friend WithEvents btnMachineName As System.Windows.Forms.Button
    Friend WithEvents btnTimeSet As System.Windows.Forms.Button
    Friend WithEvents btnBuzzer As System.Windows.Forms.Button
    Friend WithEvents btnBarCode As System.Windows.Forms.Button
    Friend WithEvents btnReadInput As System.Windows.Forms.Button
    Friend WithEvents btnContResult As System.Windows.Forms.Button
    Friend WithEvents btnPatientInfo As System.Windows.Forms.Button
    Friend WithEvents btnNurseInfo As System.Windows.Forms.Button
    Friend WithEvents grpDelete As System.Windows.Forms.GroupBox
    Friend WithEvents flpDelete As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnDeleteMeasData As System.Windows.Forms.Button
    Friend WithEvents btnDeleteMeterData As System.Windows.Forms.Button
    Friend WithEvents btnDeleteOrderData As System.Windows.Forms.Button
    Friend WithEvents btnDeletePatientData As System.Windows.Forms.Button
    Friend WithEvents btnDeleteQcData As System.Windows.Forms.Button
    Friend WithEvents btnSearchPatient As System.Windows.Forms.Button
    Friend WithEvents btnSearchUser As System.Windows.Forms.Button
    Friend WithEvents dgSetting As System.Windows.Forms.DataGridView
    Friend WithEvents colItem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
