<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.BtnMeterCheck = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Chk4BitEntry = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Btn4BitFontColor = New System.Windows.Forms.Button
        Me.Lbl4BitFontColor = New System.Windows.Forms.Label
        Me.Pnl4BitFontColor = New System.Windows.Forms.Panel
        Me.Txt4BitFont = New System.Windows.Forms.TextBox
        Me.Txt4BitName = New System.Windows.Forms.TextBox
        Me.Btn4BitBackColor = New System.Windows.Forms.Button
        Me.Pnl4BitBackColor = New System.Windows.Forms.Panel
        Me.Lbl4BitBackColor = New System.Windows.Forms.Label
        Me.Cmb4BitPosition = New System.Windows.Forms.ComboBox
        Me.Lbl4BitPosition = New System.Windows.Forms.Label
        Me.Btn4BitFont = New System.Windows.Forms.Button
        Me.Lbl4BitFont = New System.Windows.Forms.Label
        Me.Lbl4BitName = New System.Windows.Forms.Label
        Me.Btn4BitSetting = New System.Windows.Forms.Button
        Me.Pnl4BitPreview = New System.Windows.Forms.Panel
        Me.Pic4Bit = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PnlDispTime = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.RdoDispTime = New System.Windows.Forms.RadioButton
        Me.RdoDispEndless = New System.Windows.Forms.RadioButton
        Me.Chk16BitEntry = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Btn16BitPicEdit = New System.Windows.Forms.Button
        Me.Btn16BitPicDef = New System.Windows.Forms.Button
        Me.Cmb16BitDispTime = New System.Windows.Forms.ComboBox
        Me.Lbl16BitDispTime = New System.Windows.Forms.Label
        Me.Lbl16BitImgMemo2 = New System.Windows.Forms.Label
        Me.Lbl16BitImgMemo1 = New System.Windows.Forms.Label
        Me.Btn16BitPicSelect = New System.Windows.Forms.Button
        Me.Pnl16BitPreview = New System.Windows.Forms.Panel
        Me.Pic16Bit = New System.Windows.Forms.PictureBox
        Me.BtnDataSend = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RdoMeterType1830 = New System.Windows.Forms.RadioButton
        Me.RdoMeterType1840 = New System.Windows.Forms.RadioButton
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Pnl4BitPreview.SuspendLayout()
        CType(Me.Pic4Bit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.PnlDispTime.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pnl16BitPreview.SuspendLayout()
        CType(Me.Pic16Bit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnMeterCheck
        '
        Me.BtnMeterCheck.Location = New System.Drawing.Point(609, 14)
        Me.BtnMeterCheck.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.BtnMeterCheck.Name = "BtnMeterCheck"
        Me.BtnMeterCheck.Size = New System.Drawing.Size(170, 40)
        Me.BtnMeterCheck.TabIndex = 10
        Me.BtnMeterCheck.Text = "メータチェック"
        Me.BtnMeterCheck.UseVisualStyleBackColor = True
        Me.BtnMeterCheck.Visible = False
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(609, 15)
        Me.BtnClose.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(170, 40)
        Me.BtnClose.TabIndex = 100
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'FontDialog1
        '
        Me.FontDialog1.Color = System.Drawing.SystemColors.ControlText
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.BtnDataSend)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPage1.Size = New System.Drawing.Size(762, 505)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "　　　画像データ登録　　　"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk4BitEntry)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Btn4BitFontColor)
        Me.GroupBox2.Controls.Add(Me.Lbl4BitFontColor)
        Me.GroupBox2.Controls.Add(Me.Pnl4BitFontColor)
        Me.GroupBox2.Controls.Add(Me.Txt4BitFont)
        Me.GroupBox2.Controls.Add(Me.Txt4BitName)
        Me.GroupBox2.Controls.Add(Me.Btn4BitBackColor)
        Me.GroupBox2.Controls.Add(Me.Pnl4BitBackColor)
        Me.GroupBox2.Controls.Add(Me.Lbl4BitBackColor)
        Me.GroupBox2.Controls.Add(Me.Cmb4BitPosition)
        Me.GroupBox2.Controls.Add(Me.Lbl4BitPosition)
        Me.GroupBox2.Controls.Add(Me.Btn4BitFont)
        Me.GroupBox2.Controls.Add(Me.Lbl4BitFont)
        Me.GroupBox2.Controls.Add(Me.Lbl4BitName)
        Me.GroupBox2.Controls.Add(Me.Btn4BitSetting)
        Me.GroupBox2.Controls.Add(Me.Pnl4BitPreview)
        Me.GroupBox2.Location = New System.Drawing.Point(296, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(270, 475)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "名前表示"
        '
        'Chk4BitEntry
        '
        Me.Chk4BitEntry.AutoSize = True
        Me.Chk4BitEntry.Location = New System.Drawing.Point(200, 20)
        Me.Chk4BitEntry.Name = "Chk4BitEntry"
        Me.Chk4BitEntry.Size = New System.Drawing.Size(67, 16)
        Me.Chk4BitEntry.TabIndex = 63
        Me.Chk4BitEntry.Text = "登録する"
        Me.Chk4BitEntry.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 24)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 12)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "プレビュー"
        '
        'Btn4BitFontColor
        '
        Me.Btn4BitFontColor.Location = New System.Drawing.Point(140, 290)
        Me.Btn4BitFontColor.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn4BitFontColor.Name = "Btn4BitFontColor"
        Me.Btn4BitFontColor.Size = New System.Drawing.Size(54, 30)
        Me.Btn4BitFontColor.TabIndex = 50
        Me.Btn4BitFontColor.Text = "選択"
        Me.Btn4BitFontColor.UseVisualStyleBackColor = True
        '
        'Lbl4BitFontColor
        '
        Me.Lbl4BitFontColor.AutoSize = True
        Me.Lbl4BitFontColor.Location = New System.Drawing.Point(16, 296)
        Me.Lbl4BitFontColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl4BitFontColor.Name = "Lbl4BitFontColor"
        Me.Lbl4BitFontColor.Size = New System.Drawing.Size(51, 12)
        Me.Lbl4BitFontColor.TabIndex = 61
        Me.Lbl4BitFontColor.Text = "文字色 ："
        '
        'Pnl4BitFontColor
        '
        Me.Pnl4BitFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pnl4BitFontColor.Location = New System.Drawing.Point(74, 290)
        Me.Pnl4BitFontColor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pnl4BitFontColor.Name = "Pnl4BitFontColor"
        Me.Pnl4BitFontColor.Size = New System.Drawing.Size(47, 30)
        Me.Pnl4BitFontColor.TabIndex = 60
        '
        'Txt4BitFont
        '
        Me.Txt4BitFont.ForeColor = System.Drawing.Color.Black
        Me.Txt4BitFont.Location = New System.Drawing.Point(18, 224)
        Me.Txt4BitFont.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt4BitFont.Multiline = True
        Me.Txt4BitFont.Name = "Txt4BitFont"
        Me.Txt4BitFont.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Txt4BitFont.Size = New System.Drawing.Size(176, 58)
        Me.Txt4BitFont.TabIndex = 48
        '
        'Txt4BitName
        '
        Me.Txt4BitName.Location = New System.Drawing.Point(18, 132)
        Me.Txt4BitName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt4BitName.Multiline = True
        Me.Txt4BitName.Name = "Txt4BitName"
        Me.Txt4BitName.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Txt4BitName.Size = New System.Drawing.Size(176, 49)
        Me.Txt4BitName.TabIndex = 46
        '
        'Btn4BitBackColor
        '
        Me.Btn4BitBackColor.Location = New System.Drawing.Point(140, 323)
        Me.Btn4BitBackColor.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn4BitBackColor.Name = "Btn4BitBackColor"
        Me.Btn4BitBackColor.Size = New System.Drawing.Size(54, 30)
        Me.Btn4BitBackColor.TabIndex = 53
        Me.Btn4BitBackColor.Text = "選択"
        Me.Btn4BitBackColor.UseVisualStyleBackColor = True
        '
        'Pnl4BitBackColor
        '
        Me.Pnl4BitBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pnl4BitBackColor.Location = New System.Drawing.Point(74, 323)
        Me.Pnl4BitBackColor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pnl4BitBackColor.Name = "Pnl4BitBackColor"
        Me.Pnl4BitBackColor.Size = New System.Drawing.Size(47, 30)
        Me.Pnl4BitBackColor.TabIndex = 51
        '
        'Lbl4BitBackColor
        '
        Me.Lbl4BitBackColor.AutoSize = True
        Me.Lbl4BitBackColor.Location = New System.Drawing.Point(18, 329)
        Me.Lbl4BitBackColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl4BitBackColor.Name = "Lbl4BitBackColor"
        Me.Lbl4BitBackColor.Size = New System.Drawing.Size(51, 12)
        Me.Lbl4BitBackColor.TabIndex = 59
        Me.Lbl4BitBackColor.Text = "背景色 ："
        '
        'Cmb4BitPosition
        '
        Me.Cmb4BitPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb4BitPosition.FormattingEnabled = True
        Me.Cmb4BitPosition.Location = New System.Drawing.Point(74, 363)
        Me.Cmb4BitPosition.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cmb4BitPosition.Name = "Cmb4BitPosition"
        Me.Cmb4BitPosition.Size = New System.Drawing.Size(120, 20)
        Me.Cmb4BitPosition.TabIndex = 54
        '
        'Lbl4BitPosition
        '
        Me.Lbl4BitPosition.AutoSize = True
        Me.Lbl4BitPosition.Location = New System.Drawing.Point(16, 366)
        Me.Lbl4BitPosition.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl4BitPosition.Name = "Lbl4BitPosition"
        Me.Lbl4BitPosition.Size = New System.Drawing.Size(47, 12)
        Me.Lbl4BitPosition.TabIndex = 58
        Me.Lbl4BitPosition.Text = "位置 　："
        '
        'Btn4BitFont
        '
        Me.Btn4BitFont.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn4BitFont.Location = New System.Drawing.Point(140, 191)
        Me.Btn4BitFont.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn4BitFont.Name = "Btn4BitFont"
        Me.Btn4BitFont.Size = New System.Drawing.Size(54, 30)
        Me.Btn4BitFont.TabIndex = 47
        Me.Btn4BitFont.Text = "選択"
        Me.Btn4BitFont.UseVisualStyleBackColor = True
        '
        'Lbl4BitFont
        '
        Me.Lbl4BitFont.AutoSize = True
        Me.Lbl4BitFont.Location = New System.Drawing.Point(22, 205)
        Me.Lbl4BitFont.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl4BitFont.Name = "Lbl4BitFont"
        Me.Lbl4BitFont.Size = New System.Drawing.Size(38, 12)
        Me.Lbl4BitFont.TabIndex = 57
        Me.Lbl4BitFont.Text = "フォント"
        '
        'Lbl4BitName
        '
        Me.Lbl4BitName.AutoSize = True
        Me.Lbl4BitName.Location = New System.Drawing.Point(21, 118)
        Me.Lbl4BitName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl4BitName.Name = "Lbl4BitName"
        Me.Lbl4BitName.Size = New System.Drawing.Size(72, 12)
        Me.Lbl4BitName.TabIndex = 56
        Me.Lbl4BitName.Text = "登録する文字"
        '
        'Btn4BitSetting
        '
        Me.Btn4BitSetting.Location = New System.Drawing.Point(18, 401)
        Me.Btn4BitSetting.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn4BitSetting.Name = "Btn4BitSetting"
        Me.Btn4BitSetting.Size = New System.Drawing.Size(176, 40)
        Me.Btn4BitSetting.TabIndex = 55
        Me.Btn4BitSetting.Text = "画像更新"
        Me.Btn4BitSetting.UseVisualStyleBackColor = True
        '
        'Pnl4BitPreview
        '
        Me.Pnl4BitPreview.Controls.Add(Me.Pic4Bit)
        Me.Pnl4BitPreview.Location = New System.Drawing.Point(18, 42)
        Me.Pnl4BitPreview.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pnl4BitPreview.Name = "Pnl4BitPreview"
        Me.Pnl4BitPreview.Size = New System.Drawing.Size(176, 64)
        Me.Pnl4BitPreview.TabIndex = 49
        '
        'Pic4Bit
        '
        Me.Pic4Bit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic4Bit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic4Bit.Location = New System.Drawing.Point(0, 0)
        Me.Pic4Bit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pic4Bit.Name = "Pic4Bit"
        Me.Pic4Bit.Size = New System.Drawing.Size(176, 64)
        Me.Pic4Bit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic4Bit.TabIndex = 1
        Me.Pic4Bit.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PnlDispTime)
        Me.GroupBox1.Controls.Add(Me.Chk16BitEntry)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Btn16BitPicEdit)
        Me.GroupBox1.Controls.Add(Me.Btn16BitPicDef)
        Me.GroupBox1.Controls.Add(Me.Cmb16BitDispTime)
        Me.GroupBox1.Controls.Add(Me.Lbl16BitDispTime)
        Me.GroupBox1.Controls.Add(Me.Lbl16BitImgMemo2)
        Me.GroupBox1.Controls.Add(Me.Lbl16BitImgMemo1)
        Me.GroupBox1.Controls.Add(Me.Btn16BitPicSelect)
        Me.GroupBox1.Controls.Add(Me.Pnl16BitPreview)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 475)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "カスタム画面"
        '
        'PnlDispTime
        '
        Me.PnlDispTime.Controls.Add(Me.Label3)
        Me.PnlDispTime.Controls.Add(Me.NumericUpDown1)
        Me.PnlDispTime.Controls.Add(Me.RdoDispTime)
        Me.PnlDispTime.Controls.Add(Me.RdoDispEndless)
        Me.PnlDispTime.Location = New System.Drawing.Point(86, 312)
        Me.PnlDispTime.Name = "PnlDispTime"
        Me.PnlDispTime.Size = New System.Drawing.Size(172, 57)
        Me.PnlDispTime.TabIndex = 27
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(141, 36)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "秒"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NumericUpDown1.Location = New System.Drawing.Point(80, 28)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(56, 23)
        Me.NumericUpDown1.TabIndex = 27
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RdoDispTime
        '
        Me.RdoDispTime.AutoSize = True
        Me.RdoDispTime.Location = New System.Drawing.Point(3, 31)
        Me.RdoDispTime.Name = "RdoDispTime"
        Me.RdoDispTime.Size = New System.Drawing.Size(71, 16)
        Me.RdoDispTime.TabIndex = 27
        Me.RdoDispTime.TabStop = True
        Me.RdoDispTime.Text = "秒数指定"
        Me.RdoDispTime.UseVisualStyleBackColor = True
        '
        'RdoDispEndless
        '
        Me.RdoDispEndless.AutoSize = True
        Me.RdoDispEndless.Location = New System.Drawing.Point(3, 7)
        Me.RdoDispEndless.Name = "RdoDispEndless"
        Me.RdoDispEndless.Size = New System.Drawing.Size(68, 16)
        Me.RdoDispEndless.TabIndex = 0
        Me.RdoDispEndless.TabStop = True
        Me.RdoDispEndless.Text = "エンドレス"
        Me.RdoDispEndless.UseVisualStyleBackColor = True
        '
        'Chk16BitEntry
        '
        Me.Chk16BitEntry.AutoSize = True
        Me.Chk16BitEntry.Location = New System.Drawing.Point(200, 17)
        Me.Chk16BitEntry.Name = "Chk16BitEntry"
        Me.Chk16BitEntry.Size = New System.Drawing.Size(67, 16)
        Me.Chk16BitEntry.TabIndex = 25
        Me.Chk16BitEntry.Text = "登録する"
        Me.Chk16BitEntry.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 24)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 12)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "プレビュー"
        '
        'Btn16BitPicEdit
        '
        Me.Btn16BitPicEdit.Location = New System.Drawing.Point(18, 423)
        Me.Btn16BitPicEdit.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn16BitPicEdit.Name = "Btn16BitPicEdit"
        Me.Btn16BitPicEdit.Size = New System.Drawing.Size(176, 40)
        Me.Btn16BitPicEdit.TabIndex = 19
        Me.Btn16BitPicEdit.Text = "画像の編集"
        Me.Btn16BitPicEdit.UseVisualStyleBackColor = True
        '
        'Btn16BitPicDef
        '
        Me.Btn16BitPicDef.Location = New System.Drawing.Point(18, 379)
        Me.Btn16BitPicDef.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn16BitPicDef.Name = "Btn16BitPicDef"
        Me.Btn16BitPicDef.Size = New System.Drawing.Size(176, 40)
        Me.Btn16BitPicDef.TabIndex = 18
        Me.Btn16BitPicDef.Text = "初期画像に登録"
        Me.Btn16BitPicDef.UseVisualStyleBackColor = True
        '
        'Cmb16BitDispTime
        '
        Me.Cmb16BitDispTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb16BitDispTime.FormattingEnabled = True
        Me.Cmb16BitDispTime.Location = New System.Drawing.Point(89, 324)
        Me.Cmb16BitDispTime.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cmb16BitDispTime.Name = "Cmb16BitDispTime"
        Me.Cmb16BitDispTime.Size = New System.Drawing.Size(79, 20)
        Me.Cmb16BitDispTime.TabIndex = 17
        Me.Cmb16BitDispTime.Visible = False
        '
        'Lbl16BitDispTime
        '
        Me.Lbl16BitDispTime.AutoSize = True
        Me.Lbl16BitDispTime.Location = New System.Drawing.Point(20, 321)
        Me.Lbl16BitDispTime.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl16BitDispTime.Name = "Lbl16BitDispTime"
        Me.Lbl16BitDispTime.Size = New System.Drawing.Size(63, 12)
        Me.Lbl16BitDispTime.TabIndex = 23
        Me.Lbl16BitDispTime.Text = "表示時間 ："
        '
        'Lbl16BitImgMemo2
        '
        Me.Lbl16BitImgMemo2.AutoSize = True
        Me.Lbl16BitImgMemo2.Location = New System.Drawing.Point(24, 315)
        Me.Lbl16BitImgMemo2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl16BitImgMemo2.Name = "Lbl16BitImgMemo2"
        Me.Lbl16BitImgMemo2.Size = New System.Drawing.Size(34, 12)
        Me.Lbl16BitImgMemo2.TabIndex = 22
        Me.Lbl16BitImgMemo2.Text = "Color:"
        Me.Lbl16BitImgMemo2.Visible = False
        '
        'Lbl16BitImgMemo1
        '
        Me.Lbl16BitImgMemo1.AutoSize = True
        Me.Lbl16BitImgMemo1.Location = New System.Drawing.Point(24, 301)
        Me.Lbl16BitImgMemo1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lbl16BitImgMemo1.Name = "Lbl16BitImgMemo1"
        Me.Lbl16BitImgMemo1.Size = New System.Drawing.Size(28, 12)
        Me.Lbl16BitImgMemo1.TabIndex = 21
        Me.Lbl16BitImgMemo1.Text = "Size:"
        Me.Lbl16BitImgMemo1.Visible = False
        '
        'Btn16BitPicSelect
        '
        Me.Btn16BitPicSelect.Location = New System.Drawing.Point(18, 265)
        Me.Btn16BitPicSelect.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Btn16BitPicSelect.Name = "Btn16BitPicSelect"
        Me.Btn16BitPicSelect.Size = New System.Drawing.Size(176, 40)
        Me.Btn16BitPicSelect.TabIndex = 15
        Me.Btn16BitPicSelect.Text = "ファイル選択"
        Me.Btn16BitPicSelect.UseVisualStyleBackColor = True
        '
        'Pnl16BitPreview
        '
        Me.Pnl16BitPreview.Controls.Add(Me.Pic16Bit)
        Me.Pnl16BitPreview.Location = New System.Drawing.Point(18, 42)
        Me.Pnl16BitPreview.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pnl16BitPreview.Name = "Pnl16BitPreview"
        Me.Pnl16BitPreview.Size = New System.Drawing.Size(176, 220)
        Me.Pnl16BitPreview.TabIndex = 16
        '
        'Pic16Bit
        '
        Me.Pic16Bit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic16Bit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic16Bit.Location = New System.Drawing.Point(0, 0)
        Me.Pic16Bit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pic16Bit.Name = "Pic16Bit"
        Me.Pic16Bit.Size = New System.Drawing.Size(176, 220)
        Me.Pic16Bit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic16Bit.TabIndex = 1
        Me.Pic16Bit.TabStop = False
        '
        'BtnDataSend
        '
        Me.BtnDataSend.Location = New System.Drawing.Point(587, 18)
        Me.BtnDataSend.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.BtnDataSend.Name = "BtnDataSend"
        Me.BtnDataSend.Size = New System.Drawing.Size(170, 40)
        Me.BtnDataSend.TabIndex = 10
        Me.BtnDataSend.Text = "画像登録"
        Me.BtnDataSend.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(9, 43)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(770, 531)
        Me.TabControl1.TabIndex = 20
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RdoMeterType1840)
        Me.Panel1.Controls.Add(Me.RdoMeterType1830)
        Me.Panel1.Location = New System.Drawing.Point(9, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(309, 38)
        Me.Panel1.TabIndex = 101
        '
        'RdoMeterType1830
        '
        Me.RdoMeterType1830.AutoSize = True
        Me.RdoMeterType1830.Location = New System.Drawing.Point(9, 12)
        Me.RdoMeterType1830.Name = "RdoMeterType1830"
        Me.RdoMeterType1830.Size = New System.Drawing.Size(68, 16)
        Me.RdoMeterType1830.TabIndex = 1
        Me.RdoMeterType1830.TabStop = True
        Me.RdoMeterType1830.Text = "GT-1830"
        Me.RdoMeterType1830.UseVisualStyleBackColor = True
        '
        'RdoMeterType1840
        '
        Me.RdoMeterType1840.AutoSize = True
        Me.RdoMeterType1840.Location = New System.Drawing.Point(93, 12)
        Me.RdoMeterType1840.Name = "RdoMeterType1840"
        Me.RdoMeterType1840.Size = New System.Drawing.Size(68, 16)
        Me.RdoMeterType1840.TabIndex = 2
        Me.RdoMeterType1840.TabStop = True
        Me.RdoMeterType1840.Text = "GT-1840"
        Me.RdoMeterType1840.UseVisualStyleBackColor = True
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(790, 585)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnMeterCheck)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "画像設定"
        Me.TopMost = True
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Pnl4BitPreview.ResumeLayout(False)
        CType(Me.Pic4Bit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PnlDispTime.ResumeLayout(False)
        Me.PnlDispTime.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pnl16BitPreview.ResumeLayout(False)
        CType(Me.Pic16Bit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnMeterCheck As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents BtnDataSend As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn16BitPicEdit As System.Windows.Forms.Button
    Friend WithEvents Btn16BitPicDef As System.Windows.Forms.Button
    Friend WithEvents Cmb16BitDispTime As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl16BitDispTime As System.Windows.Forms.Label
    Friend WithEvents Lbl16BitImgMemo2 As System.Windows.Forms.Label
    Friend WithEvents Lbl16BitImgMemo1 As System.Windows.Forms.Label
    Friend WithEvents Btn16BitPicSelect As System.Windows.Forms.Button
    Friend WithEvents Pnl16BitPreview As System.Windows.Forms.Panel
    Friend WithEvents Pic16Bit As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn4BitFontColor As System.Windows.Forms.Button
    Friend WithEvents Lbl4BitFontColor As System.Windows.Forms.Label
    Friend WithEvents Pnl4BitFontColor As System.Windows.Forms.Panel
    Friend WithEvents Txt4BitFont As System.Windows.Forms.TextBox
    Friend WithEvents Txt4BitName As System.Windows.Forms.TextBox
    Friend WithEvents Btn4BitBackColor As System.Windows.Forms.Button
    Friend WithEvents Pnl4BitBackColor As System.Windows.Forms.Panel
    Friend WithEvents Lbl4BitBackColor As System.Windows.Forms.Label
    Friend WithEvents Cmb4BitPosition As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl4BitPosition As System.Windows.Forms.Label
    Friend WithEvents Btn4BitFont As System.Windows.Forms.Button
    Friend WithEvents Lbl4BitFont As System.Windows.Forms.Label
    Friend WithEvents Lbl4BitName As System.Windows.Forms.Label
    Friend WithEvents Btn4BitSetting As System.Windows.Forms.Button
    Friend WithEvents Pnl4BitPreview As System.Windows.Forms.Panel
    Friend WithEvents Pic4Bit As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Chk4BitEntry As System.Windows.Forms.CheckBox
    Friend WithEvents Chk16BitEntry As System.Windows.Forms.CheckBox
    Friend WithEvents PnlDispTime As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RdoDispTime As System.Windows.Forms.RadioButton
    Friend WithEvents RdoDispEndless As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RdoMeterType1840 As System.Windows.Forms.RadioButton
    Friend WithEvents RdoMeterType1830 As System.Windows.Forms.RadioButton
End Class
