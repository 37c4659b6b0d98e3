<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubDataHinkaiLog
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
        Me.dgList = New System.Windows.Forms.DataGridView()
        Me.colOrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientNm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGlucose = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimezone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMark = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasUserId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSerialNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLotNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHostSendFlg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGlucoseValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMeasSeq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHostSendFlgValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.lblDataCount2 = New System.Windows.Forms.Label()
        Me.lblDataCount = New System.Windows.Forms.Label()
        CType(Me.dgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgList
        '
        Me.dgList.AllowUserToAddRows = False
        Me.dgList.AllowUserToDeleteRows = False
        Me.dgList.AllowUserToResizeRows = False
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOrderNo, Me.colOrderDate, Me.colPatientId, Me.colPatientNm, Me.colMeasDay, Me.colMeasTime, Me.colGlucose, Me.colTimezone, Me.colMark, Me.colHL, Me.colMeasUserId, Me.colMeasUserName, Me.colSerialNo, Me.colLotNo, Me.colHostSendFlg, Me.colGlucoseValue, Me.colMeasSeq, Me.colHostSendFlgValue})
        Me.dgList.Location = New System.Drawing.Point(17, 62)
        Me.dgList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgList.MultiSelect = False
        Me.dgList.Name = "dgList"
        Me.dgList.RowHeadersVisible = False
        Me.dgList.RowHeadersWidth = 30
        DataGridViewCellStyle10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgList.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgList.RowTemplate.Height = 21
        Me.dgList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgList.Size = New System.Drawing.Size(1230, 600)
        Me.dgList.TabIndex = 107
        '
        'colOrderNo
        '
        Me.colOrderNo.FillWeight = 8.0!
        Me.colOrderNo.HeaderText = "Request number"
        Me.colOrderNo.Name = "colOrderNo"
        Me.colOrderNo.ReadOnly = True
        Me.colOrderNo.Width = 120
        '
        'colOrderDate
        '
        Me.colOrderDate.HeaderText = "Execution date"
        Me.colOrderDate.Name = "colOrderDate"
        Me.colOrderDate.ReadOnly = True
        '
        'colPatientId
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colPatientId.DefaultCellStyle = DataGridViewCellStyle1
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
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMeasDay.DefaultCellStyle = DataGridViewCellStyle2
        Me.colMeasDay.FillWeight = 7.0!
        Me.colMeasDay.HeaderText = "Measurement date"
        Me.colMeasDay.Name = "colMeasDay"
        Me.colMeasDay.ReadOnly = True
        Me.colMeasDay.Width = 90
        '
        'colMeasTime
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colMeasTime.DefaultCellStyle = DataGridViewCellStyle3
        Me.colMeasTime.FillWeight = 7.0!
        Me.colMeasTime.HeaderText = "Time"
        Me.colMeasTime.Name = "colMeasTime"
        Me.colMeasTime.ReadOnly = True
        Me.colMeasTime.Width = 58
        '
        'colGlucose
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colGlucose.DefaultCellStyle = DataGridViewCellStyle4
        Me.colGlucose.FillWeight = 6.0!
        Me.colGlucose.HeaderText = "Value"
        Me.colGlucose.Name = "colGlucose"
        Me.colGlucose.ReadOnly = True
        Me.colGlucose.Width = 48
        '
        'colTimezone
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colTimezone.DefaultCellStyle = DataGridViewCellStyle5
        Me.colTimezone.FillWeight = 10.0!
        Me.colTimezone.HeaderText = "Time zone"
        Me.colTimezone.Name = "colTimezone"
        Me.colTimezone.ReadOnly = True
        Me.colTimezone.Visible = False
        Me.colTimezone.Width = 75
        '
        'colMark
        '
        Me.colMark.FillWeight = 8.0!
        Me.colMark.HeaderText = "Mark"
        Me.colMark.Name = "colMark"
        Me.colMark.ReadOnly = True
        Me.colMark.Width = 75
        '
        'colHL
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colHL.DefaultCellStyle = DataGridViewCellStyle6
        Me.colHL.FillWeight = 7.0!
        Me.colHL.HeaderText = "H/L"
        Me.colHL.Name = "colHL"
        Me.colHL.ReadOnly = True
        Me.colHL.Width = 51
        '
        'colMeasUserId
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colMeasUserId.DefaultCellStyle = DataGridViewCellStyle7
        Me.colMeasUserId.FillWeight = 12.0!
        Me.colMeasUserId.HeaderText = "HCP ID"
        Me.colMeasUserId.Name = "colMeasUserId"
        Me.colMeasUserId.ReadOnly = True
        Me.colMeasUserId.Width = 120
        '
        'colMeasUserName
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colMeasUserName.DefaultCellStyle = DataGridViewCellStyle8
        Me.colMeasUserName.FillWeight = 14.0!
        Me.colMeasUserName.HeaderText = "HCP name"
        Me.colMeasUserName.Name = "colMeasUserName"
        Me.colMeasUserName.ReadOnly = True
        Me.colMeasUserName.Width = 90
        '
        'colSerialNo
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colSerialNo.DefaultCellStyle = DataGridViewCellStyle11
        Me.colSerialNo.FillWeight = 10.0!
        Me.colSerialNo.HeaderText = "Serial number"
        Me.colSerialNo.Name = "colSerialNo"
        Me.colSerialNo.ReadOnly = True
        Me.colSerialNo.Width = 110
        '
        'colLotNo
        '
        Me.colLotNo.HeaderText = "Lot number"
        Me.colLotNo.Name = "colLotNo"
        Me.colLotNo.ReadOnly = True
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
        Me.colMeasSeq.ReadOnly = True
        Me.colMeasSeq.Visible = False
        '
        'colHostSendFlgValue
        '
        Me.colHostSendFlgValue.HeaderText = "colHostSendFlgValue"
        Me.colHostSendFlgValue.Name = "colHostSendFlgValue"
        Me.colHostSendFlgValue.ReadOnly = True
        Me.colHostSendFlgValue.Visible = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(1120, 10)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 38)
        Me.btnClose.TabIndex = 108
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDataCount2
        '
        Me.lblDataCount2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount2.ForeColor = System.Drawing.Color.White
        Me.lblDataCount2.Location = New System.Drawing.Point(180, 24)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(96, 33)
        Me.lblDataCount2.TabIndex = 110
        Me.lblDataCount2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDataCount
        '
        Me.lblDataCount.AutoSize = True
        Me.lblDataCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount.ForeColor = System.Drawing.Color.White
        Me.lblDataCount.Location = New System.Drawing.Point(17, 30)
        Me.lblDataCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.Size = New System.Drawing.Size(155, 20)
        Me.lblDataCount.TabIndex = 109
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'FormSubDataHinkaiLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.lblDataCount2)
        Me.Controls.Add(Me.lblDataCount)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgList)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.Name = "FormSubDataHinkaiLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Measurement result history"
        CType(Me.dgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgList As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents colOrderNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientNm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGlucose As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimezone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMark As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasUserId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSerialNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLotNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHostSendFlg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGlucoseValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMeasSeq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHostSendFlgValue As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
