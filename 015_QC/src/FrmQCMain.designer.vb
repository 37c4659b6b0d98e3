<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQCMain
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
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQCMain))
        Me.GridQCData = New System.Windows.Forms.DataGridView()
        Me.ColKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColByotoName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColSerialNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMachineName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMeasDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMeasTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMeasValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColQCPass = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColRangeType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColUserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColInfo = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ColDelete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.BtnQCGraph = New System.Windows.Forms.Button()
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmbByoto = New System.Windows.Forms.ComboBox()
        Me.TxtDispKikan = New System.Windows.Forms.Label()
        Me.LblNGNum = New System.Windows.Forms.Label()
        Me.LblPassNum = New System.Windows.Forms.Label()
        Me.TxtNGNum = New System.Windows.Forms.Label()
        Me.TxtPassNum = New System.Windows.Forms.Label()
        Me.LblDataNum = New System.Windows.Forms.Label()
        Me.CmbDispKikan = New System.Windows.Forms.ComboBox()
        Me.LblDispKikan = New System.Windows.Forms.Label()
        Me.CmbSerialNo = New System.Windows.Forms.ComboBox()
        Me.LblSerialNo = New System.Windows.Forms.Label()
        Me.lblBtnCSV = New System.Windows.Forms.Label()
        Me.PicBtnCSV = New System.Windows.Forms.PictureBox()
        Me.lblBtnGraph = New System.Windows.Forms.Label()
        Me.lblBtnClose = New System.Windows.Forms.Label()
        Me.PicBtnClose = New System.Windows.Forms.PictureBox()
        Me.PicBtnGraph = New System.Windows.Forms.PictureBox()
        Me.btnCloseDummy = New System.Windows.Forms.Button()
        Me.lblBtnPrint = New System.Windows.Forms.Label()
        Me.PicBtnPrint = New System.Windows.Forms.PictureBox()
        Me.BtnPrint = New System.Windows.Forms.Button()
        Me.lblBtnAggregateData = New System.Windows.Forms.Label()
        CType(Me.GridQCData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlHeader.SuspendLayout()
        CType(Me.PicBtnCSV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBtnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBtnGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBtnPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridQCData
        '
        Me.GridQCData.AllowUserToAddRows = False
        Me.GridQCData.AllowUserToDeleteRows = False
        Me.GridQCData.AllowUserToResizeRows = False
        Me.GridQCData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.GridQCData.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridQCData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.GridQCData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridQCData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColKey, Me.ColByotoName, Me.ColSerialNo, Me.ColMachineName, Me.ColMeasDate, Me.ColMeasTime, Me.ColMeasValue, Me.ColQCPass, Me.ColRangeType, Me.ColUserID, Me.ColUserName, Me.ColInfo, Me.ColDelete})
        Me.GridQCData.Location = New System.Drawing.Point(13, 90)
        Me.GridQCData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GridQCData.MultiSelect = False
        Me.GridQCData.Name = "GridQCData"
        Me.GridQCData.ReadOnly = True
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GridQCData.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.GridQCData.RowHeadersVisible = False
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        Me.GridQCData.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.GridQCData.RowTemplate.Height = 21
        Me.GridQCData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridQCData.Size = New System.Drawing.Size(1238, 573)
        Me.GridQCData.TabIndex = 4
        '
        'ColKey
        '
        Me.ColKey.HeaderText = "Key"
        Me.ColKey.Name = "ColKey"
        Me.ColKey.ReadOnly = True
        Me.ColKey.Visible = False
        '
        'ColByotoName
        '
        Me.ColByotoName.FillWeight = 45.0!
        Me.ColByotoName.HeaderText = "Ward"
        Me.ColByotoName.Name = "ColByotoName"
        Me.ColByotoName.ReadOnly = True
        '
        'ColSerialNo
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColSerialNo.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColSerialNo.FillWeight = 55.0!
        Me.ColSerialNo.HeaderText = "Serial Number"
        Me.ColSerialNo.Name = "ColSerialNo"
        Me.ColSerialNo.ReadOnly = True
        '
        'ColMachineName
        '
        Me.ColMachineName.FillWeight = 50.0!
        Me.ColMachineName.HeaderText = "Meter ID"
        Me.ColMachineName.Name = "ColMachineName"
        Me.ColMachineName.ReadOnly = True
        '
        'ColMeasDate
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColMeasDate.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColMeasDate.FillWeight = 57.0!
        Me.ColMeasDate.HeaderText = "Date"
        Me.ColMeasDate.Name = "ColMeasDate"
        Me.ColMeasDate.ReadOnly = True
        '
        'ColMeasTime
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColMeasTime.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColMeasTime.FillWeight = 30.77035!
        Me.ColMeasTime.HeaderText = "Time"
        Me.ColMeasTime.Name = "ColMeasTime"
        Me.ColMeasTime.ReadOnly = True
        Me.ColMeasTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColMeasValue
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColMeasValue.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColMeasValue.FillWeight = 28.0!
        Me.ColMeasValue.HeaderText = "Meas. data"
        Me.ColMeasValue.Name = "ColMeasValue"
        Me.ColMeasValue.ReadOnly = True
        Me.ColMeasValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColMeasValue.ToolTipText = "Measurement data"
        '
        'ColQCPass
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColQCPass.DefaultCellStyle = DataGridViewCellStyle7
        Me.ColQCPass.FillWeight = 35.16611!
        Me.ColQCPass.HeaderText = "Judgement"
        Me.ColQCPass.Name = "ColQCPass"
        Me.ColQCPass.ReadOnly = True
        '
        'ColRangeType
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColRangeType.DefaultCellStyle = DataGridViewCellStyle10
        Me.ColRangeType.FillWeight = 34.0!
        Me.ColRangeType.HeaderText = "Conc."
        Me.ColRangeType.Name = "ColRangeType"
        Me.ColRangeType.ReadOnly = True
        Me.ColRangeType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColUserID
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColUserID.DefaultCellStyle = DataGridViewCellStyle9
        Me.ColUserID.FillWeight = 50.0!
        Me.ColUserID.HeaderText = "HCP ID"
        Me.ColUserID.Name = "ColUserID"
        Me.ColUserID.ReadOnly = True
        '
        'ColUserName
        '
        Me.ColUserName.FillWeight = 50.0!
        Me.ColUserName.HeaderText = "HCP name"
        Me.ColUserName.Name = "ColUserName"
        Me.ColUserName.ReadOnly = True
        '
        'ColInfo
        '
        Me.ColInfo.FillWeight = 38.0!
        Me.ColInfo.HeaderText = "Detail"
        Me.ColInfo.Name = "ColInfo"
        Me.ColInfo.ReadOnly = True
        '
        'ColDelete
        '
        Me.ColDelete.FillWeight = 38.0!
        Me.ColDelete.HeaderText = "Delete"
        Me.ColDelete.Name = "ColDelete"
        Me.ColDelete.ReadOnly = True
        '
        'BtnClose
        '
        Me.BtnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BtnClose.Location = New System.Drawing.Point(1126, 7)
        Me.BtnClose.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(126, 41)
        Me.BtnClose.TabIndex = 28
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.UseVisualStyleBackColor = False
        Me.BtnClose.Visible = False
        '
        'BtnQCGraph
        '
        Me.BtnQCGraph.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BtnQCGraph.Location = New System.Drawing.Point(992, 7)
        Me.BtnQCGraph.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.BtnQCGraph.Name = "BtnQCGraph"
        Me.BtnQCGraph.Size = New System.Drawing.Size(126, 41)
        Me.BtnQCGraph.TabIndex = 27
        Me.BtnQCGraph.Text = "グラフ"
        Me.BtnQCGraph.UseVisualStyleBackColor = False
        Me.BtnQCGraph.Visible = False
        '
        'PnlHeader
        '
        Me.PnlHeader.Controls.Add(Me.Label1)
        Me.PnlHeader.Controls.Add(Me.CmbByoto)
        Me.PnlHeader.Controls.Add(Me.TxtDispKikan)
        Me.PnlHeader.Controls.Add(Me.LblNGNum)
        Me.PnlHeader.Controls.Add(Me.LblPassNum)
        Me.PnlHeader.Controls.Add(Me.TxtNGNum)
        Me.PnlHeader.Controls.Add(Me.TxtPassNum)
        Me.PnlHeader.Controls.Add(Me.LblDataNum)
        Me.PnlHeader.Controls.Add(Me.CmbDispKikan)
        Me.PnlHeader.Controls.Add(Me.LblDispKikan)
        Me.PnlHeader.Controls.Add(Me.CmbSerialNo)
        Me.PnlHeader.Controls.Add(Me.LblSerialNo)
        Me.PnlHeader.Location = New System.Drawing.Point(4, 9)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.Size = New System.Drawing.Size(846, 71)
        Me.PnlHeader.TabIndex = 29
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(326, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 20)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Meter:"
        '
        'CmbByoto
        '
        Me.CmbByoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbByoto.FormattingEnabled = True
        Me.CmbByoto.Location = New System.Drawing.Point(86, 5)
        Me.CmbByoto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CmbByoto.Name = "CmbByoto"
        Me.CmbByoto.Size = New System.Drawing.Size(229, 28)
        Me.CmbByoto.TabIndex = 23
        '
        'TxtDispKikan
        '
        Me.TxtDispKikan.AutoSize = True
        Me.TxtDispKikan.Location = New System.Drawing.Point(212, 43)
        Me.TxtDispKikan.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtDispKikan.Name = "TxtDispKikan"
        Me.TxtDispKikan.Size = New System.Drawing.Size(212, 20)
        Me.TxtDispKikan.TabIndex = 22
        Me.TxtDispKikan.Text = "( yyyy/mm/dd ～ yyyy/mm/dd )"
        '
        'LblNGNum
        '
        Me.LblNGNum.AutoSize = True
        Me.LblNGNum.Location = New System.Drawing.Point(739, 43)
        Me.LblNGNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblNGNum.Name = "LblNGNum"
        Me.LblNGNum.Size = New System.Drawing.Size(34, 20)
        Me.LblNGNum.TabIndex = 20
        Me.LblNGNum.Text = "NG:"
        '
        'LblPassNum
        '
        Me.LblPassNum.AutoSize = True
        Me.LblPassNum.Location = New System.Drawing.Point(612, 43)
        Me.LblPassNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblPassNum.Name = "LblPassNum"
        Me.LblPassNum.Size = New System.Drawing.Size(48, 20)
        Me.LblPassNum.TabIndex = 19
        Me.LblPassNum.Text = "Good:"
        '
        'TxtNGNum
        '
        Me.TxtNGNum.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtNGNum.Location = New System.Drawing.Point(787, 43)
        Me.TxtNGNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtNGNum.Name = "TxtNGNum"
        Me.TxtNGNum.Size = New System.Drawing.Size(47, 20)
        Me.TxtNGNum.TabIndex = 21
        Me.TxtNGNum.Text = "9999"
        '
        'TxtPassNum
        '
        Me.TxtPassNum.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPassNum.Location = New System.Drawing.Point(679, 43)
        Me.TxtPassNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TxtPassNum.Name = "TxtPassNum"
        Me.TxtPassNum.Size = New System.Drawing.Size(60, 20)
        Me.TxtPassNum.TabIndex = 18
        Me.TxtPassNum.Text = "99999"
        '
        'LblDataNum
        '
        Me.LblDataNum.AutoSize = True
        Me.LblDataNum.Location = New System.Drawing.Point(527, 43)
        Me.LblDataNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblDataNum.Name = "LblDataNum"
        Me.LblDataNum.Size = New System.Drawing.Size(81, 20)
        Me.LblDataNum.TabIndex = 17
        Me.LblDataNum.Text = "No. of data"
        Me.LblDataNum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CmbDispKikan
        '
        Me.CmbDispKikan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDispKikan.FormattingEnabled = True
        Me.CmbDispKikan.Location = New System.Drawing.Point(86, 38)
        Me.CmbDispKikan.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CmbDispKikan.Name = "CmbDispKikan"
        Me.CmbDispKikan.Size = New System.Drawing.Size(122, 28)
        Me.CmbDispKikan.TabIndex = 16
        '
        'LblDispKikan
        '
        Me.LblDispKikan.AutoSize = True
        Me.LblDispKikan.Location = New System.Drawing.Point(9, 40)
        Me.LblDispKikan.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblDispKikan.Name = "LblDispKikan"
        Me.LblDispKikan.Size = New System.Drawing.Size(55, 20)
        Me.LblDispKikan.TabIndex = 15
        Me.LblDispKikan.Text = "Period:"
        '
        'CmbSerialNo
        '
        Me.CmbSerialNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSerialNo.FormattingEnabled = True
        Me.CmbSerialNo.Location = New System.Drawing.Point(388, 6)
        Me.CmbSerialNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CmbSerialNo.Name = "CmbSerialNo"
        Me.CmbSerialNo.Size = New System.Drawing.Size(394, 28)
        Me.CmbSerialNo.TabIndex = 14
        '
        'LblSerialNo
        '
        Me.LblSerialNo.AutoSize = True
        Me.LblSerialNo.Location = New System.Drawing.Point(9, 9)
        Me.LblSerialNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSerialNo.Name = "LblSerialNo"
        Me.LblSerialNo.Size = New System.Drawing.Size(48, 20)
        Me.LblSerialNo.TabIndex = 13
        Me.LblSerialNo.Text = "Ward:"
        '
        'lblBtnCSV
        '
        Me.lblBtnCSV.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnCSV.Image = My.Resources.Resources.btnNormal
        Me.lblBtnCSV.Location = New System.Drawing.Point(856, 9)
        Me.lblBtnCSV.Name = "lblBtnCSV"
        Me.lblBtnCSV.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnCSV.TabIndex = 31
        Me.lblBtnCSV.Text = "Output CSV"
        Me.lblBtnCSV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicBtnCSV
        '
        Me.PicBtnCSV.Location = New System.Drawing.Point(857, 8)
        Me.PicBtnCSV.Name = "PicBtnCSV"
        Me.PicBtnCSV.Size = New System.Drawing.Size(123, 38)
        Me.PicBtnCSV.TabIndex = 30
        Me.PicBtnCSV.TabStop = False
        Me.PicBtnCSV.Tag = ""
        '
        'lblBtnGraph
        '
        Me.lblBtnGraph.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnGraph.ForeColor = System.Drawing.Color.White
        Me.lblBtnGraph.Image = My.Resources.Resources.btnNormal
        Me.lblBtnGraph.Location = New System.Drawing.Point(993, 9)
        Me.lblBtnGraph.Name = "lblBtnGraph"
        Me.lblBtnGraph.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnGraph.TabIndex = 34
        Me.lblBtnGraph.Text = "Graph"
        Me.lblBtnGraph.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnClose
        '
        Me.lblBtnClose.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnClose.Image = My.Resources.Resources.btnNormal
        Me.lblBtnClose.Location = New System.Drawing.Point(1127, 9)
        Me.lblBtnClose.Name = "lblBtnClose"
        Me.lblBtnClose.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnClose.TabIndex = 33
        Me.lblBtnClose.Text = "Close"
        Me.lblBtnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicBtnClose
        '
        Me.PicBtnClose.Location = New System.Drawing.Point(1127, 8)
        Me.PicBtnClose.Name = "PicBtnClose"
        Me.PicBtnClose.Size = New System.Drawing.Size(123, 38)
        Me.PicBtnClose.TabIndex = 26
        Me.PicBtnClose.TabStop = False
        '
        'PicBtnGraph
        '
        Me.PicBtnGraph.Location = New System.Drawing.Point(993, 9)
        Me.PicBtnGraph.Name = "PicBtnGraph"
        Me.PicBtnGraph.Size = New System.Drawing.Size(123, 38)
        Me.PicBtnGraph.TabIndex = 25
        Me.PicBtnGraph.TabStop = False
        '
        'btnCloseDummy
        '
        Me.btnCloseDummy.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCloseDummy.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCloseDummy.ForeColor = System.Drawing.Color.Black
        Me.btnCloseDummy.Location = New System.Drawing.Point(0, -60)
        Me.btnCloseDummy.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnCloseDummy.Name = "btnCloseDummy"
        Me.btnCloseDummy.Size = New System.Drawing.Size(83, 26)
        Me.btnCloseDummy.TabIndex = 102
        Me.btnCloseDummy.TabStop = False
        Me.btnCloseDummy.Text = "閉じる"
        Me.btnCloseDummy.UseVisualStyleBackColor = True
        '
        'lblBtnPrint
        '
        Me.lblBtnPrint.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnPrint.ForeColor = System.Drawing.Color.White
        Me.lblBtnPrint.Image = My.Resources.Resources.btnNormal
        Me.lblBtnPrint.Location = New System.Drawing.Point(993, 49)
        Me.lblBtnPrint.Name = "lblBtnPrint"
        Me.lblBtnPrint.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnPrint.TabIndex = 103
        Me.lblBtnPrint.Text = "Print"
        Me.lblBtnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicBtnPrint
        '
        Me.PicBtnPrint.Location = New System.Drawing.Point(992, 50)
        Me.PicBtnPrint.Name = "PicBtnPrint"
        Me.PicBtnPrint.Size = New System.Drawing.Size(123, 38)
        Me.PicBtnPrint.TabIndex = 105
        Me.PicBtnPrint.TabStop = False
        '
        'BtnPrint
        '
        Me.BtnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BtnPrint.Location = New System.Drawing.Point(990, 49)
        Me.BtnPrint.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Size = New System.Drawing.Size(126, 41)
        Me.BtnPrint.TabIndex = 106
        Me.BtnPrint.Text = "印刷"
        Me.BtnPrint.UseVisualStyleBackColor = False
        Me.BtnPrint.Visible = False
        '
        'lblBtnAggregateData
        '
        Me.lblBtnAggregateData.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnAggregateData.Image = My.Resources.Resources.btnNormal
        Me.lblBtnAggregateData.Location = New System.Drawing.Point(856, 49)
        Me.lblBtnAggregateData.Name = "lblBtnAggregateData"
        Me.lblBtnAggregateData.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnAggregateData.TabIndex = 107
        Me.lblBtnAggregateData.Text = "Data summary"
        Me.lblBtnAggregateData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmQCMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnCloseDummy
        Me.ClientSize = New System.Drawing.Size(1264, 682)
        Me.Controls.Add(Me.GridQCData)
        Me.Controls.Add(Me.lblBtnAggregateData)
        Me.Controls.Add(Me.lblBtnCSV)
        Me.Controls.Add(Me.PicBtnCSV)
        Me.Controls.Add(Me.lblBtnPrint)
        Me.Controls.Add(Me.btnCloseDummy)
        Me.Controls.Add(Me.lblBtnGraph)
        Me.Controls.Add(Me.lblBtnClose)
        Me.Controls.Add(Me.PnlHeader)
        Me.Controls.Add(Me.PicBtnClose)
        Me.Controls.Add(Me.PicBtnGraph)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnQCGraph)
        Me.Controls.Add(Me.PicBtnPrint)
        Me.Controls.Add(Me.BtnPrint)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQCMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quality control"
        Me.TopMost = True
        CType(Me.GridQCData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlHeader.PerformLayout()
        CType(Me.PicBtnCSV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBtnClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBtnGraph, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBtnPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridQCData As System.Windows.Forms.DataGridView
    Friend WithEvents PicBtnGraph As System.Windows.Forms.PictureBox
    Friend WithEvents PicBtnClose As System.Windows.Forms.PictureBox
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents BtnQCGraph As System.Windows.Forms.Button
    Friend WithEvents PnlHeader As System.Windows.Forms.Panel
    Friend WithEvents TxtDispKikan As System.Windows.Forms.Label
    Friend WithEvents LblNGNum As System.Windows.Forms.Label
    Friend WithEvents LblPassNum As System.Windows.Forms.Label
    Friend WithEvents TxtNGNum As System.Windows.Forms.Label
    Friend WithEvents TxtPassNum As System.Windows.Forms.Label
    Friend WithEvents LblDataNum As System.Windows.Forms.Label
    Friend WithEvents CmbDispKikan As System.Windows.Forms.ComboBox
    Friend WithEvents LblDispKikan As System.Windows.Forms.Label
    Friend WithEvents CmbSerialNo As System.Windows.Forms.ComboBox
    Friend WithEvents LblSerialNo As System.Windows.Forms.Label
    Friend WithEvents CmbByoto As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBtnCSV As System.Windows.Forms.Label
    Friend WithEvents lblBtnClose As System.Windows.Forms.Label
    Friend WithEvents lblBtnGraph As System.Windows.Forms.Label
    Friend WithEvents PicBtnCSV As System.Windows.Forms.PictureBox
    Friend WithEvents btnCloseDummy As System.Windows.Forms.Button
    Friend WithEvents lblBtnPrint As System.Windows.Forms.Label
    Friend WithEvents PicBtnPrint As System.Windows.Forms.PictureBox
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents lblBtnAggregateData As Label
    Friend WithEvents ColKey As DataGridViewTextBoxColumn
    Friend WithEvents ColByotoName As DataGridViewTextBoxColumn
    Friend WithEvents ColSerialNo As DataGridViewTextBoxColumn
    Friend WithEvents ColMachineName As DataGridViewTextBoxColumn
    Friend WithEvents ColMeasDate As DataGridViewTextBoxColumn
    Friend WithEvents ColMeasTime As DataGridViewTextBoxColumn
    Friend WithEvents ColMeasValue As DataGridViewTextBoxColumn
    Friend WithEvents ColQCPass As DataGridViewTextBoxColumn
    Friend WithEvents ColRangeType As DataGridViewTextBoxColumn
    Friend WithEvents ColUserID As DataGridViewTextBoxColumn
    Friend WithEvents ColUserName As DataGridViewTextBoxColumn
    Friend WithEvents ColInfo As DataGridViewButtonColumn
    Friend WithEvents ColDelete As DataGridViewButtonColumn
End Class
