<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditPicture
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditPicture))
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlImgEdit = New System.Windows.Forms.Panel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveLeft = New System.Windows.Forms.Button()
        Me.btnCutRng = New System.Windows.Forms.Button()
        Me.btnRngeSelf = New System.Windows.Forms.Button()
        Me.btnAllRange = New System.Windows.Forms.Button()
        Me.pnlImageCon = New System.Windows.Forms.Panel()
        Me.btnPicReturn = New System.Windows.Forms.Button()
        Me.btnRotation = New System.Windows.Forms.Button()
        Me.btnExpansion = New System.Windows.Forms.Button()
        Me.btnReduce = New System.Windows.Forms.Button()
        Me.btnFilePath = New System.Windows.Forms.Button()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlImageFlame = New System.Windows.Forms.Panel()
        Me.PicDispArea = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.grpEditPic = New System.Windows.Forms.GroupBox()
        Me.BtnImgEditBackColor = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PnlImgEditBackColor = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdoRetunImg = New System.Windows.Forms.RadioButton()
        Me.rdoStreach = New System.Windows.Forms.RadioButton()
        Me.grpFont = New System.Windows.Forms.GroupBox()
        Me.btnFontClear = New System.Windows.Forms.Button()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CmbImgEditPosition = New System.Windows.Forms.ComboBox()
        Me.Lbl4BitPosition = New System.Windows.Forms.Label()
        Me.pnlFontMove = New System.Windows.Forms.Panel()
        Me.btnFontLeft = New System.Windows.Forms.Button()
        Me.btnFontUp = New System.Windows.Forms.Button()
        Me.btnFontDown = New System.Windows.Forms.Button()
        Me.btnFontRight = New System.Windows.Forms.Button()
        Me.BtnImgEditFontBackColor = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PnlImgEditFontBackColor = New System.Windows.Forms.Panel()
        Me.BtnImgEditFontColor = New System.Windows.Forms.Button()
        Me.LblImgEditFontColor = New System.Windows.Forms.Label()
        Me.PnlImgEditFontColor = New System.Windows.Forms.Panel()
        Me.txtMessageSet = New System.Windows.Forms.TextBox()
        Me.btnFontSet = New System.Windows.Forms.Button()
        Me.btnSaveImage = New System.Windows.Forms.Button()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.picSaveDummy = New System.Windows.Forms.PictureBox()
        Me.picSaveimg2 = New System.Windows.Forms.PictureBox()
        Me.picSaveImg = New System.Windows.Forms.PictureBox()
        Me.btnDeleteImg = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lstImg = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PnlImgList = New System.Windows.Forms.Panel()
        Me.pnlImgEdit.SuspendLayout()
        Me.pnlControl.SuspendLayout()
        Me.pnlImageCon.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlImageFlame.SuspendLayout()
        CType(Me.PicDispArea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpEditPic.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.grpFont.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFontMove.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.picSaveDummy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSaveimg2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSaveImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlImgList.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label12.Location = New System.Drawing.Point(12, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(165, 21)
        Me.Label12.TabIndex = 51
        Me.Label12.Text = "カスタム画面登録"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 12)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "取込みファイル："
        '
        'pnlImgEdit
        '
        Me.pnlImgEdit.Controls.Add(Me.lblMessage)
        Me.pnlImgEdit.Controls.Add(Me.pnlControl)
        Me.pnlImgEdit.Controls.Add(Me.btnCutRng)
        Me.pnlImgEdit.Controls.Add(Me.btnRngeSelf)
        Me.pnlImgEdit.Controls.Add(Me.btnAllRange)
        Me.pnlImgEdit.Location = New System.Drawing.Point(8, 502)
        Me.pnlImgEdit.Name = "pnlImgEdit"
        Me.pnlImgEdit.Size = New System.Drawing.Size(577, 83)
        Me.pnlImgEdit.TabIndex = 20
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.ForeColor = System.Drawing.Color.Red
        Me.lblMessage.Location = New System.Drawing.Point(3, 37)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(356, 39)
        Me.lblMessage.TabIndex = 45
        Me.lblMessage.Text = "lblMessage"
        Me.lblMessage.Visible = False
        '
        'pnlControl
        '
        Me.pnlControl.Controls.Add(Me.btnMoveRight)
        Me.pnlControl.Controls.Add(Me.btnMoveDown)
        Me.pnlControl.Controls.Add(Me.btnMoveUp)
        Me.pnlControl.Controls.Add(Me.btnMoveLeft)
        Me.pnlControl.Location = New System.Drawing.Point(365, 31)
        Me.pnlControl.Name = "pnlControl"
        Me.pnlControl.Size = New System.Drawing.Size(212, 45)
        Me.pnlControl.TabIndex = 25
        Me.pnlControl.Visible = False
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Location = New System.Drawing.Point(164, 5)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(45, 40)
        Me.btnMoveRight.TabIndex = 15
        Me.btnMoveRight.Text = "→"
        Me.btnMoveRight.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(112, 5)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(45, 40)
        Me.btnMoveDown.TabIndex = 10
        Me.btnMoveDown.Text = "↓"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(60, 5)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(45, 40)
        Me.btnMoveUp.TabIndex = 5
        Me.btnMoveUp.Text = "↑"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnMoveLeft
        '
        Me.btnMoveLeft.Location = New System.Drawing.Point(8, 5)
        Me.btnMoveLeft.Name = "btnMoveLeft"
        Me.btnMoveLeft.Size = New System.Drawing.Size(45, 40)
        Me.btnMoveLeft.TabIndex = 1
        Me.btnMoveLeft.Text = "←"
        Me.btnMoveLeft.UseVisualStyleBackColor = True
        '
        'btnCutRng
        '
        Me.btnCutRng.Location = New System.Drawing.Point(372, 0)
        Me.btnCutRng.Name = "btnCutRng"
        Me.btnCutRng.Size = New System.Drawing.Size(192, 31)
        Me.btnCutRng.TabIndex = 10
        Me.btnCutRng.Text = "表示サイズに合わせて画像を切り取る"
        Me.btnCutRng.UseVisualStyleBackColor = True
        '
        'btnRngeSelf
        '
        Me.btnRngeSelf.Location = New System.Drawing.Point(199, 0)
        Me.btnRngeSelf.Name = "btnRngeSelf"
        Me.btnRngeSelf.Size = New System.Drawing.Size(167, 31)
        Me.btnRngeSelf.TabIndex = 5
        Me.btnRngeSelf.Text = "範囲を指定して画像に設定する"
        Me.btnRngeSelf.UseVisualStyleBackColor = True
        '
        'btnAllRange
        '
        Me.btnAllRange.Location = New System.Drawing.Point(3, 0)
        Me.btnAllRange.Name = "btnAllRange"
        Me.btnAllRange.Size = New System.Drawing.Size(190, 31)
        Me.btnAllRange.TabIndex = 1
        Me.btnAllRange.Text = "画像全体をカスタム画面に設定する"
        Me.btnAllRange.UseVisualStyleBackColor = True
        '
        'pnlImageCon
        '
        Me.pnlImageCon.Controls.Add(Me.btnPicReturn)
        Me.pnlImageCon.Controls.Add(Me.btnRotation)
        Me.pnlImageCon.Controls.Add(Me.btnExpansion)
        Me.pnlImageCon.Controls.Add(Me.btnReduce)
        Me.pnlImageCon.Location = New System.Drawing.Point(8, 464)
        Me.pnlImageCon.Name = "pnlImageCon"
        Me.pnlImageCon.Size = New System.Drawing.Size(540, 32)
        Me.pnlImageCon.TabIndex = 15
        '
        'btnPicReturn
        '
        Me.btnPicReturn.Location = New System.Drawing.Point(297, 1)
        Me.btnPicReturn.Name = "btnPicReturn"
        Me.btnPicReturn.Size = New System.Drawing.Size(91, 31)
        Me.btnPicReturn.TabIndex = 15
        Me.btnPicReturn.Text = "元に戻す"
        Me.btnPicReturn.UseVisualStyleBackColor = True
        '
        'btnRotation
        '
        Me.btnRotation.Location = New System.Drawing.Point(199, 1)
        Me.btnRotation.Name = "btnRotation"
        Me.btnRotation.Size = New System.Drawing.Size(92, 31)
        Me.btnRotation.TabIndex = 10
        Me.btnRotation.Text = "90度回転"
        Me.btnRotation.UseVisualStyleBackColor = True
        '
        'btnExpansion
        '
        Me.btnExpansion.Location = New System.Drawing.Point(3, 1)
        Me.btnExpansion.Name = "btnExpansion"
        Me.btnExpansion.Size = New System.Drawing.Size(92, 31)
        Me.btnExpansion.TabIndex = 1
        Me.btnExpansion.Text = "拡大"
        Me.btnExpansion.UseVisualStyleBackColor = True
        '
        'btnReduce
        '
        Me.btnReduce.Location = New System.Drawing.Point(101, 1)
        Me.btnReduce.Name = "btnReduce"
        Me.btnReduce.Size = New System.Drawing.Size(92, 31)
        Me.btnReduce.TabIndex = 5
        Me.btnReduce.Text = "縮小"
        Me.btnReduce.UseVisualStyleBackColor = True
        '
        'btnFilePath
        '
        Me.btnFilePath.Location = New System.Drawing.Point(522, 35)
        Me.btnFilePath.Name = "btnFilePath"
        Me.btnFilePath.Size = New System.Drawing.Size(54, 30)
        Me.btnFilePath.TabIndex = 5
        Me.btnFilePath.Text = "選択"
        Me.btnFilePath.UseVisualStyleBackColor = True
        '
        'txtFilePath
        '
        Me.txtFilePath.BackColor = System.Drawing.SystemColors.Control
        Me.txtFilePath.Location = New System.Drawing.Point(109, 41)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.ReadOnly = True
        Me.txtFilePath.Size = New System.Drawing.Size(404, 19)
        Me.txtFilePath.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pnlImageFlame)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 66)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(570, 392)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "画像イメージ"
        '
        'pnlImageFlame
        '
        Me.pnlImageFlame.AutoScroll = True
        Me.pnlImageFlame.BackColor = System.Drawing.SystemColors.Control
        Me.pnlImageFlame.Controls.Add(Me.PicDispArea)
        Me.pnlImageFlame.Controls.Add(Me.PictureBox1)
        Me.pnlImageFlame.Location = New System.Drawing.Point(8, 16)
        Me.pnlImageFlame.Name = "pnlImageFlame"
        Me.pnlImageFlame.Size = New System.Drawing.Size(556, 366)
        Me.pnlImageFlame.TabIndex = 1
        '
        'PicDispArea
        '
        Me.PicDispArea.BackColor = System.Drawing.Color.Transparent
        Me.PicDispArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicDispArea.Location = New System.Drawing.Point(5, 5)
        Me.PicDispArea.Name = "PicDispArea"
        Me.PicDispArea.Size = New System.Drawing.Size(176, 220)
        Me.PicDispArea.TabIndex = 2
        Me.PicDispArea.TabStop = False
        Me.PicDispArea.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'grpEditPic
        '
        Me.grpEditPic.Controls.Add(Me.BtnImgEditBackColor)
        Me.grpEditPic.Controls.Add(Me.Label1)
        Me.grpEditPic.Controls.Add(Me.PnlImgEditBackColor)
        Me.grpEditPic.Controls.Add(Me.Panel4)
        Me.grpEditPic.Controls.Add(Me.grpFont)
        Me.grpEditPic.Controls.Add(Me.btnSaveImage)
        Me.grpEditPic.Controls.Add(Me.Panel7)
        Me.grpEditPic.Location = New System.Drawing.Point(588, 66)
        Me.grpEditPic.Name = "grpEditPic"
        Me.grpEditPic.Size = New System.Drawing.Size(349, 546)
        Me.grpEditPic.TabIndex = 50
        Me.grpEditPic.TabStop = False
        Me.grpEditPic.Text = "編集画像イメージ"
        '
        'BtnImgEditBackColor
        '
        Me.BtnImgEditBackColor.Location = New System.Drawing.Point(286, 143)
        Me.BtnImgEditBackColor.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.BtnImgEditBackColor.Name = "BtnImgEditBackColor"
        Me.BtnImgEditBackColor.Size = New System.Drawing.Size(56, 30)
        Me.BtnImgEditBackColor.TabIndex = 10
        Me.BtnImgEditBackColor.Text = "選択"
        Me.BtnImgEditBackColor.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(190, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "背景色："
        '
        'PnlImgEditBackColor
        '
        Me.PnlImgEditBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlImgEditBackColor.Location = New System.Drawing.Point(237, 143)
        Me.PnlImgEditBackColor.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.PnlImgEditBackColor.Name = "PnlImgEditBackColor"
        Me.PnlImgEditBackColor.Size = New System.Drawing.Size(47, 30)
        Me.PnlImgEditBackColor.TabIndex = 51
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.rdoRetunImg)
        Me.Panel4.Controls.Add(Me.rdoStreach)
        Me.Panel4.Location = New System.Drawing.Point(190, 18)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(152, 86)
        Me.Panel4.TabIndex = 5
        '
        'rdoRetunImg
        '
        Me.rdoRetunImg.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoRetunImg.Checked = True
        Me.rdoRetunImg.Location = New System.Drawing.Point(3, 45)
        Me.rdoRetunImg.Name = "rdoRetunImg"
        Me.rdoRetunImg.Size = New System.Drawing.Size(148, 38)
        Me.rdoRetunImg.TabIndex = 5
        Me.rdoRetunImg.TabStop = True
        Me.rdoRetunImg.Text = "元に戻す"
        Me.rdoRetunImg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoRetunImg.UseVisualStyleBackColor = True
        '
        'rdoStreach
        '
        Me.rdoStreach.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoStreach.Location = New System.Drawing.Point(3, 3)
        Me.rdoStreach.Name = "rdoStreach"
        Me.rdoStreach.Size = New System.Drawing.Size(148, 38)
        Me.rdoStreach.TabIndex = 1
        Me.rdoStreach.Text = "表示サイズに合わせる"
        Me.rdoStreach.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoStreach.UseVisualStyleBackColor = True
        '
        'grpFont
        '
        Me.grpFont.Controls.Add(Me.btnFontClear)
        Me.grpFont.Controls.Add(Me.TrackBar1)
        Me.grpFont.Controls.Add(Me.Label5)
        Me.grpFont.Controls.Add(Me.CmbImgEditPosition)
        Me.grpFont.Controls.Add(Me.Lbl4BitPosition)
        Me.grpFont.Controls.Add(Me.pnlFontMove)
        Me.grpFont.Controls.Add(Me.BtnImgEditFontBackColor)
        Me.grpFont.Controls.Add(Me.Label4)
        Me.grpFont.Controls.Add(Me.PnlImgEditFontBackColor)
        Me.grpFont.Controls.Add(Me.BtnImgEditFontColor)
        Me.grpFont.Controls.Add(Me.LblImgEditFontColor)
        Me.grpFont.Controls.Add(Me.PnlImgEditFontColor)
        Me.grpFont.Controls.Add(Me.txtMessageSet)
        Me.grpFont.Controls.Add(Me.btnFontSet)
        Me.grpFont.Location = New System.Drawing.Point(11, 291)
        Me.grpFont.Name = "grpFont"
        Me.grpFont.Size = New System.Drawing.Size(330, 246)
        Me.grpFont.TabIndex = 20
        Me.grpFont.TabStop = False
        Me.grpFont.Text = "文字設定"
        '
        'btnFontClear
        '
        Me.btnFontClear.Location = New System.Drawing.Point(247, 19)
        Me.btnFontClear.Name = "btnFontClear"
        Me.btnFontClear.Size = New System.Drawing.Size(69, 30)
        Me.btnFontClear.TabIndex = 57
        Me.btnFontClear.Text = "クリア"
        Me.btnFontClear.UseVisualStyleBackColor = True
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(236, 127)
        Me.TrackBar1.Maximum = 255
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(92, 45)
        Me.TrackBar1.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(190, 142)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 12)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "透明度 ："
        '
        'CmbImgEditPosition
        '
        Me.CmbImgEditPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbImgEditPosition.FormattingEnabled = True
        Me.CmbImgEditPosition.Location = New System.Drawing.Point(73, 171)
        Me.CmbImgEditPosition.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.CmbImgEditPosition.Name = "CmbImgEditPosition"
        Me.CmbImgEditPosition.Size = New System.Drawing.Size(113, 20)
        Me.CmbImgEditPosition.TabIndex = 20
        '
        'Lbl4BitPosition
        '
        Me.Lbl4BitPosition.AutoSize = True
        Me.Lbl4BitPosition.Location = New System.Drawing.Point(10, 174)
        Me.Lbl4BitPosition.Name = "Lbl4BitPosition"
        Me.Lbl4BitPosition.Size = New System.Drawing.Size(47, 12)
        Me.Lbl4BitPosition.TabIndex = 55
        Me.Lbl4BitPosition.Text = "位置 　："
        '
        'pnlFontMove
        '
        Me.pnlFontMove.Controls.Add(Me.btnFontLeft)
        Me.pnlFontMove.Controls.Add(Me.btnFontUp)
        Me.pnlFontMove.Controls.Add(Me.btnFontDown)
        Me.pnlFontMove.Controls.Add(Me.btnFontRight)
        Me.pnlFontMove.Location = New System.Drawing.Point(65, 196)
        Me.pnlFontMove.Name = "pnlFontMove"
        Me.pnlFontMove.Size = New System.Drawing.Size(211, 50)
        Me.pnlFontMove.TabIndex = 30
        '
        'btnFontLeft
        '
        Me.btnFontLeft.Location = New System.Drawing.Point(8, 3)
        Me.btnFontLeft.Name = "btnFontLeft"
        Me.btnFontLeft.Size = New System.Drawing.Size(45, 40)
        Me.btnFontLeft.TabIndex = 1
        Me.btnFontLeft.Text = "←"
        Me.btnFontLeft.UseVisualStyleBackColor = True
        '
        'btnFontUp
        '
        Me.btnFontUp.Location = New System.Drawing.Point(59, 3)
        Me.btnFontUp.Name = "btnFontUp"
        Me.btnFontUp.Size = New System.Drawing.Size(45, 40)
        Me.btnFontUp.TabIndex = 5
        Me.btnFontUp.Text = "↑"
        Me.btnFontUp.UseVisualStyleBackColor = True
        '
        'btnFontDown
        '
        Me.btnFontDown.Location = New System.Drawing.Point(110, 3)
        Me.btnFontDown.Name = "btnFontDown"
        Me.btnFontDown.Size = New System.Drawing.Size(45, 40)
        Me.btnFontDown.TabIndex = 10
        Me.btnFontDown.Text = "↓"
        Me.btnFontDown.UseVisualStyleBackColor = True
        '
        'btnFontRight
        '
        Me.btnFontRight.Location = New System.Drawing.Point(161, 3)
        Me.btnFontRight.Name = "btnFontRight"
        Me.btnFontRight.Size = New System.Drawing.Size(45, 40)
        Me.btnFontRight.TabIndex = 15
        Me.btnFontRight.Text = "→"
        Me.btnFontRight.UseVisualStyleBackColor = True
        '
        'BtnImgEditFontBackColor
        '
        Me.BtnImgEditFontBackColor.Location = New System.Drawing.Point(125, 134)
        Me.BtnImgEditFontBackColor.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.BtnImgEditFontBackColor.Name = "BtnImgEditFontBackColor"
        Me.BtnImgEditFontBackColor.Size = New System.Drawing.Size(54, 30)
        Me.BtnImgEditFontBackColor.TabIndex = 10
        Me.BtnImgEditFontBackColor.Text = "選択"
        Me.BtnImgEditFontBackColor.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 142)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 12)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "背景色 ："
        '
        'PnlImgEditFontBackColor
        '
        Me.PnlImgEditFontBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlImgEditFontBackColor.Location = New System.Drawing.Point(73, 134)
        Me.PnlImgEditFontBackColor.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.PnlImgEditFontBackColor.Name = "PnlImgEditFontBackColor"
        Me.PnlImgEditFontBackColor.Size = New System.Drawing.Size(47, 30)
        Me.PnlImgEditFontBackColor.TabIndex = 51
        '
        'BtnImgEditFontColor
        '
        Me.BtnImgEditFontColor.Location = New System.Drawing.Point(125, 98)
        Me.BtnImgEditFontColor.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.BtnImgEditFontColor.Name = "BtnImgEditFontColor"
        Me.BtnImgEditFontColor.Size = New System.Drawing.Size(54, 30)
        Me.BtnImgEditFontColor.TabIndex = 5
        Me.BtnImgEditFontColor.Text = "選択"
        Me.BtnImgEditFontColor.UseVisualStyleBackColor = True
        '
        'LblImgEditFontColor
        '
        Me.LblImgEditFontColor.AutoSize = True
        Me.LblImgEditFontColor.Location = New System.Drawing.Point(11, 106)
        Me.LblImgEditFontColor.Name = "LblImgEditFontColor"
        Me.LblImgEditFontColor.Size = New System.Drawing.Size(51, 12)
        Me.LblImgEditFontColor.TabIndex = 49
        Me.LblImgEditFontColor.Text = "文字色 ："
        '
        'PnlImgEditFontColor
        '
        Me.PnlImgEditFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlImgEditFontColor.Location = New System.Drawing.Point(73, 98)
        Me.PnlImgEditFontColor.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.PnlImgEditFontColor.Name = "PnlImgEditFontColor"
        Me.PnlImgEditFontColor.Size = New System.Drawing.Size(47, 30)
        Me.PnlImgEditFontColor.TabIndex = 48
        '
        'txtMessageSet
        '
        Me.txtMessageSet.BackColor = System.Drawing.SystemColors.Control
        Me.txtMessageSet.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMessageSet.ForeColor = System.Drawing.Color.Black
        Me.txtMessageSet.Location = New System.Drawing.Point(13, 19)
        Me.txtMessageSet.Multiline = True
        Me.txtMessageSet.Name = "txtMessageSet"
        Me.txtMessageSet.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessageSet.Size = New System.Drawing.Size(166, 67)
        Me.txtMessageSet.TabIndex = 46
        '
        'btnFontSet
        '
        Me.btnFontSet.Location = New System.Drawing.Point(185, 19)
        Me.btnFontSet.Name = "btnFontSet"
        Me.btnFontSet.Size = New System.Drawing.Size(56, 30)
        Me.btnFontSet.TabIndex = 1
        Me.btnFontSet.Text = "書式"
        Me.btnFontSet.UseVisualStyleBackColor = True
        '
        'btnSaveImage
        '
        Me.btnSaveImage.Location = New System.Drawing.Point(9, 244)
        Me.btnSaveImage.Name = "btnSaveImage"
        Me.btnSaveImage.Size = New System.Drawing.Size(178, 40)
        Me.btnSaveImage.TabIndex = 1
        Me.btnSaveImage.Text = "この画像を登録する"
        Me.btnSaveImage.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.SystemColors.MenuText
        Me.Panel7.Controls.Add(Me.picSaveDummy)
        Me.Panel7.Controls.Add(Me.picSaveimg2)
        Me.Panel7.Controls.Add(Me.picSaveImg)
        Me.Panel7.Location = New System.Drawing.Point(9, 23)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(178, 220)
        Me.Panel7.TabIndex = 28
        '
        'picSaveDummy
        '
        Me.picSaveDummy.BackColor = System.Drawing.Color.White
        Me.picSaveDummy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSaveDummy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSaveDummy.Location = New System.Drawing.Point(0, 0)
        Me.picSaveDummy.Name = "picSaveDummy"
        Me.picSaveDummy.Size = New System.Drawing.Size(178, 220)
        Me.picSaveDummy.TabIndex = 2
        Me.picSaveDummy.TabStop = False
        Me.picSaveDummy.Visible = False
        '
        'picSaveimg2
        '
        Me.picSaveimg2.BackColor = System.Drawing.Color.White
        Me.picSaveimg2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSaveimg2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSaveimg2.Location = New System.Drawing.Point(0, 0)
        Me.picSaveimg2.Name = "picSaveimg2"
        Me.picSaveimg2.Size = New System.Drawing.Size(178, 220)
        Me.picSaveimg2.TabIndex = 1
        Me.picSaveimg2.TabStop = False
        '
        'picSaveImg
        '
        Me.picSaveImg.BackColor = System.Drawing.Color.White
        Me.picSaveImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSaveImg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSaveImg.Location = New System.Drawing.Point(0, 0)
        Me.picSaveImg.Name = "picSaveImg"
        Me.picSaveImg.Size = New System.Drawing.Size(178, 220)
        Me.picSaveImg.TabIndex = 0
        Me.picSaveImg.TabStop = False
        '
        'btnDeleteImg
        '
        Me.btnDeleteImg.Enabled = False
        Me.btnDeleteImg.Location = New System.Drawing.Point(1, 524)
        Me.btnDeleteImg.Name = "btnDeleteImg"
        Me.btnDeleteImg.Size = New System.Drawing.Size(170, 40)
        Me.btnDeleteImg.TabIndex = 56
        Me.btnDeleteImg.Text = "選択画像を削除する"
        Me.btnDeleteImg.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(759, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(170, 40)
        Me.btnClose.TabIndex = 999
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lstImg
        '
        Me.lstImg.FormattingEnabled = True
        Me.lstImg.ItemHeight = 12
        Me.lstImg.Location = New System.Drawing.Point(1, 26)
        Me.lstImg.Name = "lstImg"
        Me.lstImg.Size = New System.Drawing.Size(170, 496)
        Me.lstImg.TabIndex = 54
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 22)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "登録画像一覧"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PnlImgList
        '
        Me.PnlImgList.Controls.Add(Me.btnDeleteImg)
        Me.PnlImgList.Controls.Add(Me.Label2)
        Me.PnlImgList.Controls.Add(Me.lstImg)
        Me.PnlImgList.Location = New System.Drawing.Point(1033, 8)
        Me.PnlImgList.Name = "PnlImgList"
        Me.PnlImgList.Size = New System.Drawing.Size(181, 579)
        Me.PnlImgList.TabIndex = 57
        Me.PnlImgList.Visible = False
        '
        'EditPicture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(943, 616)
        Me.Controls.Add(Me.PnlImgList)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpEditPic)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pnlImgEdit)
        Me.Controls.Add(Me.pnlImageCon)
        Me.Controls.Add(Me.btnFilePath)
        Me.Controls.Add(Me.txtFilePath)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditPicture"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "画像編集"
        Me.TopMost = True
        Me.pnlImgEdit.ResumeLayout(False)
        Me.pnlControl.ResumeLayout(False)
        Me.pnlImageCon.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlImageFlame.ResumeLayout(False)
        Me.pnlImageFlame.PerformLayout()
        CType(Me.PicDispArea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpEditPic.ResumeLayout(False)
        Me.grpEditPic.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.grpFont.ResumeLayout(False)
        Me.grpFont.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFontMove.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        CType(Me.picSaveDummy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSaveimg2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSaveImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlImgList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlImgEdit As System.Windows.Forms.Panel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveLeft As System.Windows.Forms.Button
    Friend WithEvents btnCutRng As System.Windows.Forms.Button
    Friend WithEvents btnRngeSelf As System.Windows.Forms.Button
    Friend WithEvents btnAllRange As System.Windows.Forms.Button
    Friend WithEvents pnlImageCon As System.Windows.Forms.Panel
    Friend WithEvents btnPicReturn As System.Windows.Forms.Button
    Friend WithEvents btnRotation As System.Windows.Forms.Button
    Friend WithEvents btnExpansion As System.Windows.Forms.Button
    Friend WithEvents btnReduce As System.Windows.Forms.Button
    Friend WithEvents btnFilePath As System.Windows.Forms.Button
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlImageFlame As System.Windows.Forms.Panel
    Friend WithEvents PicDispArea As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents grpEditPic As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rdoRetunImg As System.Windows.Forms.RadioButton
    Friend WithEvents rdoStreach As System.Windows.Forms.RadioButton
    Friend WithEvents grpFont As System.Windows.Forms.GroupBox
    Friend WithEvents txtMessageSet As System.Windows.Forms.TextBox
    Friend WithEvents btnFontSet As System.Windows.Forms.Button
    Friend WithEvents btnFontRight As System.Windows.Forms.Button
    Friend WithEvents btnFontDown As System.Windows.Forms.Button
    Friend WithEvents btnFontUp As System.Windows.Forms.Button
    Friend WithEvents btnFontLeft As System.Windows.Forms.Button
    Friend WithEvents btnSaveImage As System.Windows.Forms.Button
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents picSaveImg As System.Windows.Forms.PictureBox
    Friend WithEvents btnDeleteImg As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents BtnImgEditFontColor As System.Windows.Forms.Button
    Friend WithEvents LblImgEditFontColor As System.Windows.Forms.Label
    Friend WithEvents PnlImgEditFontColor As System.Windows.Forms.Panel
    Friend WithEvents lstImg As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PnlImgList As System.Windows.Forms.Panel
    Friend WithEvents BtnImgEditBackColor As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PnlImgEditBackColor As System.Windows.Forms.Panel
    Friend WithEvents BtnImgEditFontBackColor As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PnlImgEditFontBackColor As System.Windows.Forms.Panel
    Friend WithEvents pnlFontMove As System.Windows.Forms.Panel
    Friend WithEvents CmbImgEditPosition As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl4BitPosition As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents picSaveDummy As System.Windows.Forms.PictureBox
    Friend WithEvents picSaveimg2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnFontClear As System.Windows.Forms.Button

End Class
