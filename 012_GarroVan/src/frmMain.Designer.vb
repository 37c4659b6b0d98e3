<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Me.btnPresentSectorPassword = New System.Windows.Forms.Button()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.grpCOM = New System.Windows.Forms.GroupBox()
        Me.btnComOpen = New System.Windows.Forms.Button()
        Me.numCom = New System.Windows.Forms.NumericUpDown()
        Me.ComPort = New System.IO.Ports.SerialPort(Me.components)
        Me.btnClear = New System.Windows.Forms.Button()
        Me.grpStatus = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.chkQCHigh = New System.Windows.Forms.CheckBox()
        Me.chkQCNormal = New System.Windows.Forms.CheckBox()
        Me.chkQCLow = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblNewDataIndex = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lblDataKensuu = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkRFHostEEPROM = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkTimeSetInfo01 = New System.Windows.Forms.CheckBox()
        Me.chkCheckSum01 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkSetTime = New System.Windows.Forms.CheckBox()
        Me.chkTimeSetInfo02 = New System.Windows.Forms.CheckBox()
        Me.chkCheckSum02 = New System.Windows.Forms.CheckBox()
        Me.chkRFHostOnly = New System.Windows.Forms.CheckBox()
        Me.chkJikoku = New System.Windows.Forms.CheckBox()
        Me.chkMakeFile = New System.Windows.Forms.CheckBox()
        Me.prgReadDataCount = New System.Windows.Forms.ProgressBar()
        Me.chkReadMeasData = New System.Windows.Forms.CheckBox()
        Me.chkHeadData = New System.Windows.Forms.CheckBox()
        Me.chkPassWord = New System.Windows.Forms.CheckBox()
        Me.btnReadStop = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdoPassCodeNO = New System.Windows.Forms.RadioButton()
        Me.rdoPassCodeYes = New System.Windows.Forms.RadioButton()
        Me.chkJikokuTest = New System.Windows.Forms.CheckBox()
        Me.chkFileout = New System.Windows.Forms.CheckBox()
        Me.btnExeFolder = New System.Windows.Forms.Button()
        Me.chkLogFile = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.txtMeasIDTest = New System.Windows.Forms.TextBox()
        Me.rdoMeasIDTxtBox = New System.Windows.Forms.RadioButton()
        Me.rdoMeasIDDevice = New System.Windows.Forms.RadioButton()
        Me.chkBuzzar = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numMeasNOValue = New System.Windows.Forms.NumericUpDown()
        Me.rdoGetMeasNOFromValue = New System.Windows.Forms.RadioButton()
        Me.rdoGetMeasNOFromDB = New System.Windows.Forms.RadioButton()
        Me.grpCOM.SuspendLayout()
        CType(Me.numCom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpStatus.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.numMeasNOValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnPresentSectorPassword
        '
        Me.btnPresentSectorPassword.Location = New System.Drawing.Point(177, 22)
        Me.btnPresentSectorPassword.Name = "btnPresentSectorPassword"
        Me.btnPresentSectorPassword.Size = New System.Drawing.Size(128, 46)
        Me.btnPresentSectorPassword.TabIndex = 15
        Me.btnPresentSectorPassword.Text = "Import"
        Me.btnPresentSectorPassword.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        Me.txtLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLog.Location = New System.Drawing.Point(461, 12)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.Size = New System.Drawing.Size(535, 614)
        Me.txtLog.TabIndex = 14
        '
        'grpCOM
        '
        Me.grpCOM.Controls.Add(Me.btnComOpen)
        Me.grpCOM.Controls.Add(Me.numCom)
        Me.grpCOM.Location = New System.Drawing.Point(12, 12)
        Me.grpCOM.Name = "grpCOM"
        Me.grpCOM.Size = New System.Drawing.Size(159, 65)
        Me.grpCOM.TabIndex = 13
        Me.grpCOM.TabStop = False
        Me.grpCOM.Text = "COM"
        '
        'btnComOpen
        '
        Me.btnComOpen.Location = New System.Drawing.Point(73, 18)
        Me.btnComOpen.Name = "btnComOpen"
        Me.btnComOpen.Size = New System.Drawing.Size(71, 31)
        Me.btnComOpen.TabIndex = 1
        Me.btnComOpen.Text = "OPEN"
        Me.btnComOpen.UseVisualStyleBackColor = True
        '
        'numCom
        '
        Me.numCom.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numCom.Location = New System.Drawing.Point(16, 18)
        Me.numCom.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.numCom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCom.Name = "numCom"
        Me.numCom.Size = New System.Drawing.Size(51, 31)
        Me.numCom.TabIndex = 0
        Me.numCom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numCom.Value = New Decimal(New Integer() {17, 0, 0, 0})
        '
        'ComPort
        '
        Me.ComPort.BaudRate = 19200
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(902, 631)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(94, 27)
        Me.btnClear.TabIndex = 16
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.GroupBox9)
        Me.grpStatus.Controls.Add(Me.GroupBox8)
        Me.grpStatus.Controls.Add(Me.GroupBox7)
        Me.grpStatus.Controls.Add(Me.GroupBox3)
        Me.grpStatus.Controls.Add(Me.chkJikoku)
        Me.grpStatus.Controls.Add(Me.chkMakeFile)
        Me.grpStatus.Controls.Add(Me.prgReadDataCount)
        Me.grpStatus.Controls.Add(Me.chkReadMeasData)
        Me.grpStatus.Controls.Add(Me.chkHeadData)
        Me.grpStatus.Controls.Add(Me.chkPassWord)
        Me.grpStatus.Location = New System.Drawing.Point(12, 345)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(443, 306)
        Me.grpStatus.TabIndex = 17
        Me.grpStatus.TabStop = False
        Me.grpStatus.Text = "Status"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.chkQCHigh)
        Me.GroupBox9.Controls.Add(Me.chkQCNormal)
        Me.GroupBox9.Controls.Add(Me.chkQCLow)
        Me.GroupBox9.Location = New System.Drawing.Point(347, 11)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(90, 72)
        Me.GroupBox9.TabIndex = 18
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Presence or absence of the recording"
        '
        'chkQCHigh
        '
        Me.chkQCHigh.AutoCheck = False
        Me.chkQCHigh.Location = New System.Drawing.Point(10, 15)
        Me.chkQCHigh.Name = "chkQCHigh"
        Me.chkQCHigh.Size = New System.Drawing.Size(54, 19)
        Me.chkQCHigh.TabIndex = 13
        Me.chkQCHigh.Text = "High"
        Me.chkQCHigh.UseVisualStyleBackColor = True
        '
        'chkQCNormal
        '
        Me.chkQCNormal.AutoCheck = False
        Me.chkQCNormal.Location = New System.Drawing.Point(10, 33)
        Me.chkQCNormal.Name = "chkQCNormal"
        Me.chkQCNormal.Size = New System.Drawing.Size(69, 19)
        Me.chkQCNormal.TabIndex = 14
        Me.chkQCNormal.Text = "Normal"
        Me.chkQCNormal.UseVisualStyleBackColor = True
        '
        'chkQCLow
        '
        Me.chkQCLow.AutoCheck = False
        Me.chkQCLow.Location = New System.Drawing.Point(10, 51)
        Me.chkQCLow.Name = "chkQCLow"
        Me.chkQCLow.Size = New System.Drawing.Size(54, 19)
        Me.chkQCLow.TabIndex = 15
        Me.chkQCLow.Text = "Low"
        Me.chkQCLow.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblNewDataIndex)
        Me.GroupBox8.Location = New System.Drawing.Point(238, 11)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(105, 44)
        Me.GroupBox8.TabIndex = 17
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Location of the latest data"
        '
        'lblNewDataIndex
        '
        Me.lblNewDataIndex.BackColor = System.Drawing.Color.White
        Me.lblNewDataIndex.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNewDataIndex.Location = New System.Drawing.Point(29, 17)
        Me.lblNewDataIndex.Name = "lblNewDataIndex"
        Me.lblNewDataIndex.Size = New System.Drawing.Size(42, 18)
        Me.lblNewDataIndex.TabIndex = 4
        Me.lblNewDataIndex.Text = "12"
        Me.lblNewDataIndex.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lblDataKensuu)
        Me.GroupBox7.Location = New System.Drawing.Point(156, 11)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(78, 44)
        Me.GroupBox7.TabIndex = 16
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Number of data"
        '
        'lblDataKensuu
        '
        Me.lblDataKensuu.BackColor = System.Drawing.Color.White
        Me.lblDataKensuu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDataKensuu.Location = New System.Drawing.Point(19, 17)
        Me.lblDataKensuu.Name = "lblDataKensuu"
        Me.lblDataKensuu.Size = New System.Drawing.Size(42, 18)
        Me.lblDataKensuu.TabIndex = 2
        Me.lblDataKensuu.Text = "12"
        Me.lblDataKensuu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkRFHostEEPROM)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Controls.Add(Me.chkRFHostOnly)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 147)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(422, 148)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Clock settings"
        '
        'chkRFHostEEPROM
        '
        Me.chkRFHostEEPROM.AutoCheck = False
        Me.chkRFHostEEPROM.AutoSize = True
        Me.chkRFHostEEPROM.Location = New System.Drawing.Point(122, 122)
        Me.chkRFHostEEPROM.Name = "chkRFHostEEPROM"
        Me.chkRFHostEEPROM.Size = New System.Drawing.Size(242, 16)
        Me.chkRFHostEEPROM.TabIndex = 3
        Me.chkRFHostEEPROM.Text = "RF control host side change(EEPROM OK)"
        Me.chkRFHostEEPROM.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkTimeSetInfo01)
        Me.GroupBox1.Controls.Add(Me.chkCheckSum01)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 76)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Change to setting screen display instruction"
        '
        'chkTimeSetInfo01
        '
        Me.chkTimeSetInfo01.AutoCheck = False
        Me.chkTimeSetInfo01.AutoSize = True
        Me.chkTimeSetInfo01.Location = New System.Drawing.Point(6, 34)
        Me.chkTimeSetInfo01.Name = "chkTimeSetInfo01"
        Me.chkTimeSetInfo01.Size = New System.Drawing.Size(243, 16)
        Me.chkTimeSetInfo01.TabIndex = 2
        Me.chkTimeSetInfo01.Text = "Change to setting start display instruction."
        Me.chkTimeSetInfo01.UseVisualStyleBackColor = True
        '
        'chkCheckSum01
        '
        Me.chkCheckSum01.AutoCheck = False
        Me.chkCheckSum01.AutoSize = True
        Me.chkCheckSum01.Location = New System.Drawing.Point(6, 18)
        Me.chkCheckSum01.Name = "chkCheckSum01"
        Me.chkCheckSum01.Size = New System.Drawing.Size(115, 16)
        Me.chkCheckSum01.TabIndex = 1
        Me.chkCheckSum01.Text = "Checksum update"
        Me.chkCheckSum01.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkSetTime)
        Me.GroupBox2.Controls.Add(Me.chkTimeSetInfo02)
        Me.GroupBox2.Controls.Add(Me.chkCheckSum02)
        Me.GroupBox2.Location = New System.Drawing.Point(208, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 76)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Time exporting/Change to setting start instruction"
        '
        'chkSetTime
        '
        Me.chkSetTime.AutoCheck = False
        Me.chkSetTime.AutoSize = True
        Me.chkSetTime.Location = New System.Drawing.Point(14, 32)
        Me.chkSetTime.Name = "chkSetTime"
        Me.chkSetTime.Size = New System.Drawing.Size(104, 16)
        Me.chkSetTime.TabIndex = 6
        Me.chkSetTime.Text = "Clock exporting"
        Me.chkSetTime.UseVisualStyleBackColor = True
        '
        'chkTimeSetInfo02
        '
        Me.chkTimeSetInfo02.AutoCheck = False
        Me.chkTimeSetInfo02.AutoSize = True
        Me.chkTimeSetInfo02.Location = New System.Drawing.Point(14, 47)
        Me.chkTimeSetInfo02.Name = "chkTimeSetInfo02"
        Me.chkTimeSetInfo02.Size = New System.Drawing.Size(201, 16)
        Me.chkTimeSetInfo02.TabIndex = 4
        Me.chkTimeSetInfo02.Text = "Change to setting start instruction"
        Me.chkTimeSetInfo02.UseVisualStyleBackColor = True
        '
        'chkCheckSum02
        '
        Me.chkCheckSum02.AutoCheck = False
        Me.chkCheckSum02.AutoSize = True
        Me.chkCheckSum02.Location = New System.Drawing.Point(14, 16)
        Me.chkCheckSum02.Name = "chkCheckSum02"
        Me.chkCheckSum02.Size = New System.Drawing.Size(115, 16)
        Me.chkCheckSum02.TabIndex = 2
        Me.chkCheckSum02.Text = "Checksum update"
        Me.chkCheckSum02.UseVisualStyleBackColor = True
        '
        'chkRFHostOnly
        '
        Me.chkRFHostOnly.AutoCheck = False
        Me.chkRFHostOnly.AutoSize = True
        Me.chkRFHostOnly.Location = New System.Drawing.Point(122, 18)
        Me.chkRFHostOnly.Name = "chkRFHostOnly"
        Me.chkRFHostOnly.Size = New System.Drawing.Size(272, 16)
        Me.chkRFHostOnly.TabIndex = 0
        Me.chkRFHostOnly.Text = "RF control host side change (device occupancy)"
        Me.chkRFHostOnly.UseVisualStyleBackColor = True
        '
        'chkJikoku
        '
        Me.chkJikoku.AutoCheck = False
        Me.chkJikoku.Location = New System.Drawing.Point(16, 122)
        Me.chkJikoku.Name = "chkJikoku"
        Me.chkJikoku.Size = New System.Drawing.Size(115, 18)
        Me.chkJikoku.TabIndex = 10
        Me.chkJikoku.Text = "Check time."
        Me.chkJikoku.UseVisualStyleBackColor = True
        '
        'chkMakeFile
        '
        Me.chkMakeFile.AutoCheck = False
        Me.chkMakeFile.Location = New System.Drawing.Point(16, 107)
        Me.chkMakeFile.Name = "chkMakeFile"
        Me.chkMakeFile.Size = New System.Drawing.Size(115, 16)
        Me.chkMakeFile.TabIndex = 8
        Me.chkMakeFile.Text = "Create file."
        Me.chkMakeFile.UseVisualStyleBackColor = True
        '
        'prgReadDataCount
        '
        Me.prgReadDataCount.Location = New System.Drawing.Point(151, 89)
        Me.prgReadDataCount.Maximum = 64
        Me.prgReadDataCount.Minimum = 1
        Me.prgReadDataCount.Name = "prgReadDataCount"
        Me.prgReadDataCount.Size = New System.Drawing.Size(286, 18)
        Me.prgReadDataCount.TabIndex = 7
        Me.prgReadDataCount.Value = 1
        '
        'chkReadMeasData
        '
        Me.chkReadMeasData.AutoCheck = False
        Me.chkReadMeasData.Location = New System.Drawing.Point(16, 89)
        Me.chkReadMeasData.Name = "chkReadMeasData"
        Me.chkReadMeasData.Size = New System.Drawing.Size(115, 20)
        Me.chkReadMeasData.TabIndex = 6
        Me.chkReadMeasData.Text = "Importing data"
        Me.chkReadMeasData.UseVisualStyleBackColor = True
        '
        'chkHeadData
        '
        Me.chkHeadData.AutoCheck = False
        Me.chkHeadData.Location = New System.Drawing.Point(16, 36)
        Me.chkHeadData.Name = "chkHeadData"
        Me.chkHeadData.Size = New System.Drawing.Size(115, 19)
        Me.chkHeadData.TabIndex = 1
        Me.chkHeadData.Text = "Import header data"
        Me.chkHeadData.UseVisualStyleBackColor = True
        '
        'chkPassWord
        '
        Me.chkPassWord.AutoCheck = False
        Me.chkPassWord.Location = New System.Drawing.Point(16, 19)
        Me.chkPassWord.Name = "chkPassWord"
        Me.chkPassWord.Size = New System.Drawing.Size(115, 19)
        Me.chkPassWord.TabIndex = 0
        Me.chkPassWord.Text = "Password authorization"
        Me.chkPassWord.UseVisualStyleBackColor = True
        '
        'btnReadStop
        '
        Me.btnReadStop.Location = New System.Drawing.Point(312, 22)
        Me.btnReadStop.Name = "btnReadStop"
        Me.btnReadStop.Size = New System.Drawing.Size(128, 46)
        Me.btnReadStop.TabIndex = 18
        Me.btnReadStop.Text = "Cancel import"
        Me.btnReadStop.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdoPassCodeNO)
        Me.GroupBox4.Controls.Add(Me.rdoPassCodeYes)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 83)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(442, 57)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Password authorization"
        '
        'rdoPassCodeNO
        '
        Me.rdoPassCodeNO.Location = New System.Drawing.Point(179, 18)
        Me.rdoPassCodeNO.Name = "rdoPassCodeNO"
        Me.rdoPassCodeNO.Size = New System.Drawing.Size(133, 25)
        Me.rdoPassCodeNO.TabIndex = 1
        Me.rdoPassCodeNO.TabStop = True
        Me.rdoPassCodeNO.Text = "authorization is not necessary"
        Me.rdoPassCodeNO.UseVisualStyleBackColor = True
        '
        'rdoPassCodeYes
        '
        Me.rdoPassCodeYes.Checked = True
        Me.rdoPassCodeYes.Location = New System.Drawing.Point(26, 18)
        Me.rdoPassCodeYes.Name = "rdoPassCodeYes"
        Me.rdoPassCodeYes.Size = New System.Drawing.Size(133, 25)
        Me.rdoPassCodeYes.TabIndex = 0
        Me.rdoPassCodeYes.TabStop = True
        Me.rdoPassCodeYes.Text = "authorization is necessary"
        Me.rdoPassCodeYes.UseVisualStyleBackColor = True
        '
        'chkJikokuTest
        '
        Me.chkJikokuTest.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkJikokuTest.Location = New System.Drawing.Point(12, 18)
        Me.chkJikokuTest.Name = "chkJikokuTest"
        Me.chkJikokuTest.Size = New System.Drawing.Size(273, 22)
        Me.chkJikokuTest.TabIndex = 20
        Me.chkJikokuTest.Text = "Be sure to test time change."
        Me.chkJikokuTest.UseVisualStyleBackColor = True
        '
        'chkFileout
        '
        Me.chkFileout.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFileout.Location = New System.Drawing.Point(12, 40)
        Me.chkFileout.Name = "chkFileout"
        Me.chkFileout.Size = New System.Drawing.Size(410, 19)
        Me.chkFileout.TabIndex = 21
        Me.chkFileout.Text = "Export to file(memorydata.dat)"
        Me.chkFileout.UseVisualStyleBackColor = True
        '
        'btnExeFolder
        '
        Me.btnExeFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExeFolder.Location = New System.Drawing.Point(758, 632)
        Me.btnExeFolder.Name = "btnExeFolder"
        Me.btnExeFolder.Size = New System.Drawing.Size(138, 26)
        Me.btnExeFolder.TabIndex = 22
        Me.btnExeFolder.Text = "Open EXE folder"
        Me.btnExeFolder.UseVisualStyleBackColor = True
        '
        'chkLogFile
        '
        Me.chkLogFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLogFile.AutoCheck = False
        Me.chkLogFile.Checked = True
        Me.chkLogFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLogFile.Location = New System.Drawing.Point(471, 637)
        Me.chkLogFile.Name = "chkLogFile"
        Me.chkLogFile.Size = New System.Drawing.Size(229, 18)
        Me.chkLogFile.TabIndex = 23
        Me.chkLogFile.Text = "Export to log file(output.log)"
        Me.chkLogFile.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.GroupBox6)
        Me.GroupBox5.Controls.Add(Me.GroupBox10)
        Me.GroupBox5.Controls.Add(Me.chkBuzzar)
        Me.GroupBox5.Controls.Add(Me.chkJikokuTest)
        Me.GroupBox5.Controls.Add(Me.chkFileout)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 146)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(443, 193)
        Me.GroupBox5.TabIndex = 24
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Debug"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.txtMeasIDTest)
        Me.GroupBox10.Controls.Add(Me.rdoMeasIDTxtBox)
        Me.GroupBox10.Controls.Add(Me.rdoMeasIDDevice)
        Me.GroupBox10.Location = New System.Drawing.Point(12, 138)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(410, 37)
        Me.GroupBox10.TabIndex = 24
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Patient ID"
        '
        'txtMeasIDTest
        '
        Me.txtMeasIDTest.Location = New System.Drawing.Point(259, 11)
        Me.txtMeasIDTest.Name = "txtMeasIDTest"
        Me.txtMeasIDTest.Size = New System.Drawing.Size(140, 19)
        Me.txtMeasIDTest.TabIndex = 3
        '
        'rdoMeasIDTxtBox
        '
        Me.rdoMeasIDTxtBox.AutoSize = True
        Me.rdoMeasIDTxtBox.Location = New System.Drawing.Point(163, 15)
        Me.rdoMeasIDTxtBox.Name = "rdoMeasIDTxtBox"
        Me.rdoMeasIDTxtBox.Size = New System.Drawing.Size(138, 16)
        Me.rdoMeasIDTxtBox.TabIndex = 2
        Me.rdoMeasIDTxtBox.Text = "Right of value is used."
        Me.rdoMeasIDTxtBox.UseVisualStyleBackColor = True
        '
        'rdoMeasIDDevice
        '
        Me.rdoMeasIDDevice.AutoSize = True
        Me.rdoMeasIDDevice.Checked = True
        Me.rdoMeasIDDevice.Location = New System.Drawing.Point(14, 15)
        Me.rdoMeasIDDevice.Name = "rdoMeasIDDevice"
        Me.rdoMeasIDDevice.Size = New System.Drawing.Size(133, 16)
        Me.rdoMeasIDDevice.TabIndex = 1
        Me.rdoMeasIDDevice.TabStop = True
        Me.rdoMeasIDDevice.Text = "Devices data is used."
        Me.rdoMeasIDDevice.UseVisualStyleBackColor = True
        '
        'chkBuzzar
        '
        Me.chkBuzzar.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkBuzzar.Location = New System.Drawing.Point(12, 60)
        Me.chkBuzzar.Name = "chkBuzzar"
        Me.chkBuzzar.Size = New System.Drawing.Size(414, 37)
        Me.chkBuzzar.TabIndex = 23
        Me.chkBuzzar.Text = "Ringing at the beginning/completion(Check general-purpose port 7 settings)"
        Me.chkBuzzar.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label3)
        Me.GroupBox6.Controls.Add(Me.numMeasNOValue)
        Me.GroupBox6.Controls.Add(Me.rdoGetMeasNOFromValue)
        Me.GroupBox6.Controls.Add(Me.rdoGetMeasNOFromDB)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 92)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(410, 41)
        Me.GroupBox6.TabIndex = 22
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Import measurement sequence number"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(287, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(146, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "*In the case of all cases,-1"
        '
        'numMeasNOValue
        '
        Me.numMeasNOValue.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numMeasNOValue.Location = New System.Drawing.Point(218, 11)
        Me.numMeasNOValue.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numMeasNOValue.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.numMeasNOValue.Name = "numMeasNOValue"
        Me.numMeasNOValue.Size = New System.Drawing.Size(63, 26)
        Me.numMeasNOValue.TabIndex = 2
        Me.numMeasNOValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numMeasNOValue.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'rdoGetMeasNOFromValue
        '
        Me.rdoGetMeasNOFromValue.AutoSize = True
        Me.rdoGetMeasNOFromValue.Checked = True
        Me.rdoGetMeasNOFromValue.Location = New System.Drawing.Point(144, 17)
        Me.rdoGetMeasNOFromValue.Name = "rdoGetMeasNOFromValue"
        Me.rdoGetMeasNOFromValue.Size = New System.Drawing.Size(102, 16)
        Me.rdoGetMeasNOFromValue.TabIndex = 1
        Me.rdoGetMeasNOFromValue.TabStop = True
        Me.rdoGetMeasNOFromValue.Text = "Specify a value"
        Me.rdoGetMeasNOFromValue.UseVisualStyleBackColor = True
        '
        'rdoGetMeasNOFromDB
        '
        Me.rdoGetMeasNOFromDB.AutoSize = True
        Me.rdoGetMeasNOFromDB.Location = New System.Drawing.Point(14, 17)
        Me.rdoGetMeasNOFromDB.Name = "rdoGetMeasNOFromDB"
        Me.rdoGetMeasNOFromDB.Size = New System.Drawing.Size(118, 16)
        Me.rdoGetMeasNOFromDB.TabIndex = 0
        Me.rdoGetMeasNOFromDB.Text = "Obtain from SVDB"
        Me.rdoGetMeasNOFromDB.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 662)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.chkLogFile)
        Me.Controls.Add(Me.btnExeFolder)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnReadStop)
        Me.Controls.Add(Me.grpStatus)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnPresentSectorPassword)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.grpCOM)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QuanoRexBG for internal verification"
        Me.grpCOM.ResumeLayout(False)
        CType(Me.numCom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpStatus.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.numMeasNOValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPresentSectorPassword As System.Windows.Forms.Button
    Protected WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents grpCOM As System.Windows.Forms.GroupBox
    Friend WithEvents btnComOpen As System.Windows.Forms.Button
    Friend WithEvents numCom As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComPort As System.IO.Ports.SerialPort
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
    Friend WithEvents chkPassWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkHeadData As System.Windows.Forms.CheckBox
    Friend WithEvents lblDataKensuu As System.Windows.Forms.Label
    Friend WithEvents lblNewDataIndex As System.Windows.Forms.Label
    Friend WithEvents chkReadMeasData As System.Windows.Forms.CheckBox
    Friend WithEvents prgReadDataCount As System.Windows.Forms.ProgressBar
    Friend WithEvents chkMakeFile As System.Windows.Forms.CheckBox
    Friend WithEvents btnReadStop As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkJikoku As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkRFHostOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkCheckSum01 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCheckSum02 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeSetInfo01 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRFHostEEPROM As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeSetInfo02 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSetTime As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoPassCodeYes As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPassCodeNO As System.Windows.Forms.RadioButton
    Friend WithEvents chkJikokuTest As System.Windows.Forms.CheckBox
    Friend WithEvents chkFileout As System.Windows.Forms.CheckBox
    Friend WithEvents btnExeFolder As System.Windows.Forms.Button
    Friend WithEvents chkLogFile As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoGetMeasNOFromDB As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGetMeasNOFromValue As System.Windows.Forms.RadioButton
    Friend WithEvents numMeasNOValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkQCHigh As System.Windows.Forms.CheckBox
    Friend WithEvents chkQCNormal As System.Windows.Forms.CheckBox
    Friend WithEvents chkQCLow As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBuzzar As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoMeasIDDevice As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMeasIDTxtBox As System.Windows.Forms.RadioButton
    Friend WithEvents txtMeasIDTest As System.Windows.Forms.TextBox

End Class
