<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubDataOrderRireki
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle21 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle22 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle23 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle24 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle25 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle26 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblDataCount2 = New System.Windows.Forms.Label()
        Me.lblDataCount = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.dgList = New System.Windows.Forms.DataGridView()
        Me.colOrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrderStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPatientNm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimezone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRegistKbn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLastAccessDatetime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompleteStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompleteDatetime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDataCount2
        '
        Me.lblDataCount2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDataCount2.ForeColor = System.Drawing.Color.White
        Me.lblDataCount2.Location = New System.Drawing.Point(111, 24)
        Me.lblDataCount2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDataCount2.Name = "lblDataCount2"
        Me.lblDataCount2.Size = New System.Drawing.Size(96, 33)
        Me.lblDataCount2.TabIndex = 114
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
        Me.lblDataCount.TabIndex = 113
        Me.lblDataCount.Text = "No. of registered data:"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(1120, 10)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 38)
        Me.btnClose.TabIndex = 112
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dgList
        '
        Me.dgList.AllowUserToAddRows = False
        Me.dgList.AllowUserToDeleteRows = False
        Me.dgList.AllowUserToResizeRows = False
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle20.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.dgList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOrderNo, Me.colOrderDate, Me.colOrderStatus, Me.colPatientId, Me.colPatientNm, Me.colTimezone, Me.colRegistKbn, Me.colLastAccessDatetime, Me.colCompleteStatus, Me.colCompleteDatetime})
        Me.dgList.Location = New System.Drawing.Point(17, 62)
        Me.dgList.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.dgList.MultiSelect = False
        Me.dgList.Name = "dgList"
        Me.dgList.RowHeadersVisible = False
        Me.dgList.RowHeadersWidth = 30
        DataGridViewCellStyle19.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgList.RowsDefaultCellStyle = DataGridViewCellStyle19
        Me.dgList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgList.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgList.RowTemplate.Height = 21
        Me.dgList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgList.Size = New System.Drawing.Size(1230, 600)
        Me.dgList.TabIndex = 111
        '
        'colOrderNo
        '
        Me.colOrderNo.FillWeight = 8.0!
        Me.colOrderNo.HeaderText = "Request number"
        Me.colOrderNo.Name = "colOrderNo"
        Me.colOrderNo.ReadOnly = True
        Me.colOrderNo.Width = 160
        '
        'colOrderDate
        '
        Me.colOrderDate.HeaderText = "Request date"
        Me.colOrderDate.Name = "colOrderDate"
        Me.colOrderDate.ReadOnly = True
        Me.colOrderDate.Width = 110
        '
        'colOrderStatus
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colOrderStatus.DefaultCellStyle = DataGridViewCellStyle21
        Me.colOrderStatus.HeaderText = "Request category"
        Me.colOrderStatus.Name = "colOrderStatus"
        Me.colOrderStatus.ReadOnly = True
        '
        'colPatientId
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colPatientId.DefaultCellStyle = DataGridViewCellStyle22
        Me.colPatientId.FillWeight = 12.0!
        Me.colPatientId.HeaderText = "Patient ID"
        Me.colPatientId.Name = "colPatientId"
        Me.colPatientId.ReadOnly = True
        Me.colPatientId.Width = 150
        '
        'colPatientNm
        '
        Me.colPatientNm.HeaderText = "Patient name"
        Me.colPatientNm.Name = "colPatientNm"
        Me.colPatientNm.ReadOnly = True
        Me.colPatientNm.Width = 150
        '
        'colTimezone
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colTimezone.DefaultCellStyle = DataGridViewCellStyle23
        Me.colTimezone.FillWeight = 10.0!
        Me.colTimezone.HeaderText = "Measurement time zone"
        Me.colTimezone.Name = "colTimezone"
        Me.colTimezone.ReadOnly = True
        Me.colTimezone.Visible = False
        Me.colTimezone.Width = 130
        '
        'colRegistKbn
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colRegistKbn.DefaultCellStyle = DataGridViewCellStyle24
        Me.colRegistKbn.FillWeight = 10.0!
        Me.colRegistKbn.HeaderText = "Registration category"
        Me.colRegistKbn.Name = "colRegistKbn"
        Me.colRegistKbn.ReadOnly = True
        '
        'colLastAccessDatetime
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colLastAccessDatetime.DefaultCellStyle = DataGridViewCellStyle25
        Me.colLastAccessDatetime.FillWeight = 7.0!
        Me.colLastAccessDatetime.HeaderText = "Created"
        Me.colLastAccessDatetime.Name = "colLastAccessDatetime"
        Me.colLastAccessDatetime.ReadOnly = True
        Me.colLastAccessDatetime.Width = 170
        '
        'colCompleteStatus
        '
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCompleteStatus.DefaultCellStyle = DataGridViewCellStyle26
        Me.colCompleteStatus.FillWeight = 8.0!
        Me.colCompleteStatus.HeaderText = "Complete classification"
        Me.colCompleteStatus.Name = "colCompleteStatus"
        Me.colCompleteStatus.ReadOnly = True
        '
        'colCompleteDatetime
        '
        Me.colCompleteDatetime.HeaderText = "Complete date/time"
        Me.colCompleteDatetime.Name = "colCompleteDatetime"
        Me.colCompleteDatetime.ReadOnly = True
        Me.colCompleteDatetime.Width = 170
        '
        'FormSubDataOrderRireki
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
        Me.Name = FormSubDataOrderRireki.CLASS_NAME
        Me.Text = "Request history screen"
        CType(Me.dgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDataCount2 As System.Windows.Forms.Label
    Friend WithEvents lblDataCount As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents dgList As System.Windows.Forms.DataGridView
    Friend WithEvents colOrderNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrderStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPatientNm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimezone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRegistKbn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLastAccessDatetime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompleteStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompleteDatetime As System.Windows.Forms.DataGridViewTextBoxColumn


End Class
