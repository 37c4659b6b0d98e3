Imports QC.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQCAggregateData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQCAggregateData))
        Me.lblBtnCSV = New System.Windows.Forms.Label()
        Me.lblBtnPrint = New System.Windows.Forms.Label()
        Me.lblBtnClose = New System.Windows.Forms.Label()
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmbByoto = New System.Windows.Forms.ComboBox()
        Me.TxtDispKikan = New System.Windows.Forms.Label()
        Me.CmbDispKikan = New System.Windows.Forms.ComboBox()
        Me.LblDispKikan = New System.Windows.Forms.Label()
        Me.CmbSerialNo = New System.Windows.Forms.ComboBox()
        Me.LblSerialNo = New System.Windows.Forms.Label()
        Me.GridQCAggData = New System.Windows.Forms.DataGridView()
        Me.PnlHeader.SuspendLayout()
        CType(Me.GridQCAggData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblBtnCSV
        '
        Me.lblBtnCSV.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnCSV.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.lblBtnCSV.Image = My.Resources.Resources.btnNormal
        Me.lblBtnCSV.Location = New System.Drawing.Point(848, -2)
        Me.lblBtnCSV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBtnCSV.Name = "lblBtnCSV"
        Me.lblBtnCSV.Size = New System.Drawing.Size(134, 63)
        Me.lblBtnCSV.TabIndex = 106
        Me.lblBtnCSV.Text = "Output CSV"
        Me.lblBtnCSV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnPrint
        '
        Me.lblBtnPrint.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnPrint.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.lblBtnPrint.ForeColor = System.Drawing.Color.White
        Me.lblBtnPrint.Image = My.Resources.Resources.btnNormal
        Me.lblBtnPrint.Location = New System.Drawing.Point(985, -2)
        Me.lblBtnPrint.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBtnPrint.Name = "lblBtnPrint"
        Me.lblBtnPrint.Size = New System.Drawing.Size(134, 63)
        Me.lblBtnPrint.TabIndex = 109
        Me.lblBtnPrint.Text = "Print"
        Me.lblBtnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnClose
        '
        Me.lblBtnClose.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnClose.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.lblBtnClose.Image = My.Resources.Resources.btnNormal
        Me.lblBtnClose.Location = New System.Drawing.Point(1119, -2)
        Me.lblBtnClose.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBtnClose.Name = "lblBtnClose"
        Me.lblBtnClose.Size = New System.Drawing.Size(134, 63)
        Me.lblBtnClose.TabIndex = 107
        Me.lblBtnClose.Text = "Close"
        Me.lblBtnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PnlHeader
        '
        Me.PnlHeader.Controls.Add(Me.Label1)
        Me.PnlHeader.Controls.Add(Me.CmbByoto)
        Me.PnlHeader.Controls.Add(Me.TxtDispKikan)
        Me.PnlHeader.Controls.Add(Me.CmbDispKikan)
        Me.PnlHeader.Controls.Add(Me.LblDispKikan)
        Me.PnlHeader.Controls.Add(Me.CmbSerialNo)
        Me.PnlHeader.Controls.Add(Me.LblSerialNo)
        Me.PnlHeader.Location = New System.Drawing.Point(4, 9)
        Me.PnlHeader.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.Size = New System.Drawing.Size(792, 81)
        Me.PnlHeader.TabIndex = 105
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.Label1.Location = New System.Drawing.Point(326, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 20)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Meter:"
        '
        'CmbByoto
        '
        Me.CmbByoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbByoto.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.CmbByoto.FormattingEnabled = True
        Me.CmbByoto.Location = New System.Drawing.Point(86, 5)
        Me.CmbByoto.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.CmbByoto.Name = "CmbByoto"
        Me.CmbByoto.Size = New System.Drawing.Size(229, 28)
        Me.CmbByoto.TabIndex = 23
        '
        'TxtDispKikan
        '
        Me.TxtDispKikan.AutoSize = True
        Me.TxtDispKikan.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.TxtDispKikan.Location = New System.Drawing.Point(212, 43)
        Me.TxtDispKikan.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.TxtDispKikan.Name = "TxtDispKikan"
        Me.TxtDispKikan.Size = New System.Drawing.Size(212, 20)
        Me.TxtDispKikan.TabIndex = 22
        Me.TxtDispKikan.Text = "( yyyy/mm/dd ～ yyyy/mm/dd )"
        '
        'CmbDispKikan
        '
        Me.CmbDispKikan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDispKikan.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.CmbDispKikan.FormattingEnabled = True
        Me.CmbDispKikan.Location = New System.Drawing.Point(86, 38)
        Me.CmbDispKikan.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.CmbDispKikan.Name = "CmbDispKikan"
        Me.CmbDispKikan.Size = New System.Drawing.Size(122, 28)
        Me.CmbDispKikan.TabIndex = 16
        '
        'LblDispKikan
        '
        Me.LblDispKikan.AutoSize = True
        Me.LblDispKikan.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.LblDispKikan.Location = New System.Drawing.Point(9, 41)
        Me.LblDispKikan.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LblDispKikan.Name = "LblDispKikan"
        Me.LblDispKikan.Size = New System.Drawing.Size(55, 20)
        Me.LblDispKikan.TabIndex = 15
        Me.LblDispKikan.Text = "Period:"
        '
        'CmbSerialNo
        '
        Me.CmbSerialNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.CmbSerialNo.FormattingEnabled = True
        Me.CmbSerialNo.Location = New System.Drawing.Point(388, 6)
        Me.CmbSerialNo.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.CmbSerialNo.Name = "CmbSerialNo"
        Me.CmbSerialNo.Size = New System.Drawing.Size(394, 28)
        Me.CmbSerialNo.TabIndex = 14
        '
        'LblSerialNo
        '
        Me.LblSerialNo.AutoSize = True
        Me.LblSerialNo.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.LblSerialNo.Location = New System.Drawing.Point(9, 9)
        Me.LblSerialNo.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LblSerialNo.Name = "LblSerialNo"
        Me.LblSerialNo.Size = New System.Drawing.Size(48, 20)
        Me.LblSerialNo.TabIndex = 13
        Me.LblSerialNo.Text = "Ward:"
        '
        'GridQCAggData
        '
        Me.GridQCAggData.AllowUserToAddRows = False
        Me.GridQCAggData.AllowUserToDeleteRows = False
        Me.GridQCAggData.AllowUserToResizeColumns = False
        Me.GridQCAggData.AllowUserToResizeRows = False
        Me.GridQCAggData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridQCAggData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.GridQCAggData.ColumnHeadersHeight = 25
        Me.GridQCAggData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.GridQCAggData.Location = New System.Drawing.Point(13, 90)
        Me.GridQCAggData.Margin = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.GridQCAggData.MultiSelect = False
        Me.GridQCAggData.Name = "GridQCAggData"
        Me.GridQCAggData.ReadOnly = True
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.75!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridQCAggData.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.GridQCAggData.RowHeadersVisible = False
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        Me.GridQCAggData.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.GridQCAggData.RowTemplate.Height = 21
        Me.GridQCAggData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridQCAggData.Size = New System.Drawing.Size(1238, 573)
        Me.GridQCAggData.TabIndex = 104
        '
        'FrmQCAggregateData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(1264, 682)
        Me.Controls.Add(Me.lblBtnCSV)
        Me.Controls.Add(Me.lblBtnPrint)
        Me.Controls.Add(Me.lblBtnClose)
        Me.Controls.Add(Me.PnlHeader)
        Me.Controls.Add(Me.GridQCAggData)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = CLASS_NAME
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quality control details"
        Me.TopMost = True
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlHeader.PerformLayout()
        CType(Me.GridQCAggData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblBtnCSV As System.Windows.Forms.Label
    Friend WithEvents lblBtnPrint As System.Windows.Forms.Label
    Friend WithEvents lblBtnClose As System.Windows.Forms.Label
    Friend WithEvents PnlHeader As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmbByoto As System.Windows.Forms.ComboBox
    Friend WithEvents TxtDispKikan As System.Windows.Forms.Label
    Friend WithEvents CmbDispKikan As System.Windows.Forms.ComboBox
    Friend WithEvents LblDispKikan As System.Windows.Forms.Label
    Friend WithEvents CmbSerialNo As System.Windows.Forms.ComboBox
    Friend WithEvents LblSerialNo As System.Windows.Forms.Label
    Friend WithEvents GridQCAggData As System.Windows.Forms.DataGridView
End Class
