<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubFormEditPatientInfo
    Inherits MSSubFormTemplate

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubFormEditPatientInfo))
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudNumber = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPatientID = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPatientName = New System.Windows.Forms.TextBox
        Me.cbDispPName = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbtnIDTypeOrder = New System.Windows.Forms.RadioButton
        Me.rbtnIDTypePatient = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox22 = New System.Windows.Forms.GroupBox
        Me.cmbbTimeZoneMNH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneALH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBSH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBLH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneADH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneABH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneMNM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneALM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBSM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBLM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneADM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneABM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBDM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBBM = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBDH = New System.Windows.Forms.ComboBox
        Me.cmbbTimeZoneBBH = New System.Windows.Forms.ComboBox
        Me.Label84 = New System.Windows.Forms.Label
        Me.Label83 = New System.Windows.Forms.Label
        Me.Label82 = New System.Windows.Forms.Label
        Me.Label81 = New System.Windows.Forms.Label
        Me.Label80 = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.Label90 = New System.Windows.Forms.Label
        Me.Label78 = New System.Windows.Forms.Label
        Me.Label89 = New System.Windows.Forms.Label
        Me.Label88 = New System.Windows.Forms.Label
        Me.Label69 = New System.Windows.Forms.Label
        Me.Label87 = New System.Windows.Forms.Label
        Me.Label67 = New System.Windows.Forms.Label
        Me.Label86 = New System.Windows.Forms.Label
        Me.Label85 = New System.Windows.Forms.Label
        Me.Label77 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.nudThresholdLow = New System.Windows.Forms.NumericUpDown
        Me.nudThresholdHigh = New System.Windows.Forms.NumericUpDown
        Me.btnWrite = New System.Windows.Forms.Button
        Me.btnRead = New System.Windows.Forms.Button
        CType(Me.nudNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        CType(Me.nudThresholdLow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudThresholdHigh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "No."
        '
        'nudNumber
        '
        Me.nudNumber.Location = New System.Drawing.Point(138, 18)
        Me.nudNumber.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudNumber.Name = "nudNumber"
        Me.nudNumber.Size = New System.Drawing.Size(83, 19)
        Me.nudNumber.TabIndex = 1
        Me.nudNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(12, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Patient ID"
        '
        'txtPatientID
        '
        Me.txtPatientID.Location = New System.Drawing.Point(138, 43)
        Me.txtPatientID.Name = "txtPatientID"
        Me.txtPatientID.Size = New System.Drawing.Size(132, 19)
        Me.txtPatientID.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(14, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 18)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Patinet name"
        '
        'txtPatientName
        '
        Me.txtPatientName.Location = New System.Drawing.Point(138, 66)
        Me.txtPatientName.Name = "txtPatientName"
        Me.txtPatientName.Size = New System.Drawing.Size(132, 19)
        Me.txtPatientName.TabIndex = 3
        '
        'cbDispPName
        '
        Me.cbDispPName.AutoSize = True
        Me.cbDispPName.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbDispPName.ForeColor = System.Drawing.Color.White
        Me.cbDispPName.Location = New System.Drawing.Point(137, 91)
        Me.cbDispPName.Name = "cbDispPName"
        Me.cbDispPName.Size = New System.Drawing.Size(47, 22)
        Me.cbDispPName.TabIndex = 4
        Me.cbDispPName.Text = "Yes"
        Me.cbDispPName.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtnIDTypeOrder)
        Me.GroupBox1.Controls.Add(Me.rbtnIDTypePatient)
        Me.GroupBox1.Location = New System.Drawing.Point(137, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 37)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'rbtnIDTypeOrder
        '
        Me.rbtnIDTypeOrder.AutoSize = True
        Me.rbtnIDTypeOrder.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbtnIDTypeOrder.ForeColor = System.Drawing.Color.White
        Me.rbtnIDTypeOrder.Location = New System.Drawing.Point(97, 11)
        Me.rbtnIDTypeOrder.Name = "rbtnIDTypeOrder"
        Me.rbtnIDTypeOrder.Size = New System.Drawing.Size(91, 22)
        Me.rbtnIDTypeOrder.TabIndex = 1
        Me.rbtnIDTypeOrder.TabStop = True
        Me.rbtnIDTypeOrder.Text = "Request ID"
        Me.rbtnIDTypeOrder.UseVisualStyleBackColor = True
        '
        'rbtnIDTypePatient
        '
        Me.rbtnIDTypePatient.AutoSize = True
        Me.rbtnIDTypePatient.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbtnIDTypePatient.ForeColor = System.Drawing.Color.White
        Me.rbtnIDTypePatient.Location = New System.Drawing.Point(6, 12)
        Me.rbtnIDTypePatient.Name = "rbtnIDTypePatient"
        Me.rbtnIDTypePatient.Size = New System.Drawing.Size(85, 22)
        Me.rbtnIDTypePatient.TabIndex = 0
        Me.rbtnIDTypePatient.TabStop = True
        Me.rbtnIDTypePatient.Text = "Patient ID"
        Me.rbtnIDTypePatient.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(14, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(121, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Display patient name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(14, 125)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 18)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "ID type"
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneMNH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneALH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBSH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBLH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneADH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneABH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneMNM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneALM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBSM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBLM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneADM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneABM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBDM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBBM)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBDH)
        Me.GroupBox22.Controls.Add(Me.cmbbTimeZoneBBH)
        Me.GroupBox22.Controls.Add(Me.Label84)
        Me.GroupBox22.Controls.Add(Me.Label83)
        Me.GroupBox22.Controls.Add(Me.Label82)
        Me.GroupBox22.Controls.Add(Me.Label81)
        Me.GroupBox22.Controls.Add(Me.Label80)
        Me.GroupBox22.Controls.Add(Me.Label79)
        Me.GroupBox22.Controls.Add(Me.Label90)
        Me.GroupBox22.Controls.Add(Me.Label78)
        Me.GroupBox22.Controls.Add(Me.Label89)
        Me.GroupBox22.Controls.Add(Me.Label88)
        Me.GroupBox22.Controls.Add(Me.Label69)
        Me.GroupBox22.Controls.Add(Me.Label87)
        Me.GroupBox22.Controls.Add(Me.Label67)
        Me.GroupBox22.Controls.Add(Me.Label86)
        Me.GroupBox22.Controls.Add(Me.Label85)
        Me.GroupBox22.Controls.Add(Me.Label77)
        Me.GroupBox22.Location = New System.Drawing.Point(136, 150)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(238, 175)
        Me.GroupBox22.TabIndex = 6
        Me.GroupBox22.TabStop = False
        '
        'cmbbTimeZoneMNH
        '
        Me.cmbbTimeZoneMNH.FormattingEnabled = True
        Me.cmbbTimeZoneMNH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", ""})
        Me.cmbbTimeZoneMNH.Location = New System.Drawing.Point(123, 147)
        Me.cmbbTimeZoneMNH.Name = "cmbbTimeZoneMNH"
        Me.cmbbTimeZoneMNH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneMNH.TabIndex = 27
        '
        'cmbbTimeZoneALH
        '
        Me.cmbbTimeZoneALH.FormattingEnabled = True
        Me.cmbbTimeZoneALH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", ""})
        Me.cmbbTimeZoneALH.Location = New System.Drawing.Point(123, 71)
        Me.cmbbTimeZoneALH.Name = "cmbbTimeZoneALH"
        Me.cmbbTimeZoneALH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneALH.TabIndex = 19
        '
        'cmbbTimeZoneBSH
        '
        Me.cmbbTimeZoneBSH.FormattingEnabled = True
        Me.cmbbTimeZoneBSH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbbTimeZoneBSH.Location = New System.Drawing.Point(123, 129)
        Me.cmbbTimeZoneBSH.Name = "cmbbTimeZoneBSH"
        Me.cmbbTimeZoneBSH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBSH.TabIndex = 25
        '
        'cmbbTimeZoneBLH
        '
        Me.cmbbTimeZoneBLH.FormattingEnabled = True
        Me.cmbbTimeZoneBLH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbbTimeZoneBLH.Location = New System.Drawing.Point(123, 53)
        Me.cmbbTimeZoneBLH.Name = "cmbbTimeZoneBLH"
        Me.cmbbTimeZoneBLH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBLH.TabIndex = 17
        '
        'cmbbTimeZoneADH
        '
        Me.cmbbTimeZoneADH.FormattingEnabled = True
        Me.cmbbTimeZoneADH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbbTimeZoneADH.Location = New System.Drawing.Point(123, 109)
        Me.cmbbTimeZoneADH.Name = "cmbbTimeZoneADH"
        Me.cmbbTimeZoneADH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneADH.TabIndex = 23
        '
        'cmbbTimeZoneABH
        '
        Me.cmbbTimeZoneABH.FormattingEnabled = True
        Me.cmbbTimeZoneABH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbbTimeZoneABH.Location = New System.Drawing.Point(123, 33)
        Me.cmbbTimeZoneABH.Name = "cmbbTimeZoneABH"
        Me.cmbbTimeZoneABH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneABH.TabIndex = 15
        '
        'cmbbTimeZoneMNM
        '
        Me.cmbbTimeZoneMNM.FormattingEnabled = True
        Me.cmbbTimeZoneMNM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneMNM.Location = New System.Drawing.Point(187, 146)
        Me.cmbbTimeZoneMNM.Name = "cmbbTimeZoneMNM"
        Me.cmbbTimeZoneMNM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneMNM.TabIndex = 28
        '
        'cmbbTimeZoneALM
        '
        Me.cmbbTimeZoneALM.FormattingEnabled = True
        Me.cmbbTimeZoneALM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneALM.Location = New System.Drawing.Point(187, 70)
        Me.cmbbTimeZoneALM.Name = "cmbbTimeZoneALM"
        Me.cmbbTimeZoneALM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneALM.TabIndex = 20
        '
        'cmbbTimeZoneBSM
        '
        Me.cmbbTimeZoneBSM.FormattingEnabled = True
        Me.cmbbTimeZoneBSM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneBSM.Location = New System.Drawing.Point(187, 129)
        Me.cmbbTimeZoneBSM.Name = "cmbbTimeZoneBSM"
        Me.cmbbTimeZoneBSM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBSM.TabIndex = 26
        '
        'cmbbTimeZoneBLM
        '
        Me.cmbbTimeZoneBLM.FormattingEnabled = True
        Me.cmbbTimeZoneBLM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneBLM.Location = New System.Drawing.Point(187, 53)
        Me.cmbbTimeZoneBLM.Name = "cmbbTimeZoneBLM"
        Me.cmbbTimeZoneBLM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBLM.TabIndex = 18
        '
        'cmbbTimeZoneADM
        '
        Me.cmbbTimeZoneADM.FormattingEnabled = True
        Me.cmbbTimeZoneADM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneADM.Location = New System.Drawing.Point(187, 109)
        Me.cmbbTimeZoneADM.Name = "cmbbTimeZoneADM"
        Me.cmbbTimeZoneADM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneADM.TabIndex = 24
        '
        'cmbbTimeZoneABM
        '
        Me.cmbbTimeZoneABM.FormattingEnabled = True
        Me.cmbbTimeZoneABM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneABM.Location = New System.Drawing.Point(187, 33)
        Me.cmbbTimeZoneABM.Name = "cmbbTimeZoneABM"
        Me.cmbbTimeZoneABM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneABM.TabIndex = 16
        '
        'cmbbTimeZoneBDM
        '
        Me.cmbbTimeZoneBDM.FormattingEnabled = True
        Me.cmbbTimeZoneBDM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneBDM.Location = New System.Drawing.Point(187, 89)
        Me.cmbbTimeZoneBDM.Name = "cmbbTimeZoneBDM"
        Me.cmbbTimeZoneBDM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBDM.TabIndex = 22
        '
        'cmbbTimeZoneBBM
        '
        Me.cmbbTimeZoneBBM.FormattingEnabled = True
        Me.cmbbTimeZoneBBM.Items.AddRange(New Object() {"00", "10", "20", "30", "40", "50"})
        Me.cmbbTimeZoneBBM.Location = New System.Drawing.Point(187, 13)
        Me.cmbbTimeZoneBBM.Name = "cmbbTimeZoneBBM"
        Me.cmbbTimeZoneBBM.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBBM.TabIndex = 14
        '
        'cmbbTimeZoneBDH
        '
        Me.cmbbTimeZoneBDH.FormattingEnabled = True
        Me.cmbbTimeZoneBDH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbbTimeZoneBDH.Location = New System.Drawing.Point(123, 89)
        Me.cmbbTimeZoneBDH.Name = "cmbbTimeZoneBDH"
        Me.cmbbTimeZoneBDH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBDH.TabIndex = 21
        '
        'cmbbTimeZoneBBH
        '
        Me.cmbbTimeZoneBBH.FormattingEnabled = True
        Me.cmbbTimeZoneBBH.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbbTimeZoneBBH.Location = New System.Drawing.Point(123, 13)
        Me.cmbbTimeZoneBBH.Name = "cmbbTimeZoneBBH"
        Me.cmbbTimeZoneBBH.Size = New System.Drawing.Size(38, 20)
        Me.cmbbTimeZoneBBH.TabIndex = 13
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label84.ForeColor = System.Drawing.Color.White
        Me.Label84.Location = New System.Drawing.Point(11, 150)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(66, 18)
        Me.Label84.TabIndex = 0
        Me.Label84.Text = "Nighttime"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label83.ForeColor = System.Drawing.Color.White
        Me.Label83.Location = New System.Drawing.Point(10, 132)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(71, 18)
        Me.Label83.TabIndex = 0
        Me.Label83.Text = "Before bed"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label82.ForeColor = System.Drawing.Color.White
        Me.Label82.Location = New System.Drawing.Point(10, 113)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(77, 18)
        Me.Label82.TabIndex = 0
        Me.Label82.Text = "After dinner"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label81.ForeColor = System.Drawing.Color.White
        Me.Label81.Location = New System.Drawing.Point(10, 92)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(86, 18)
        Me.Label81.TabIndex = 0
        Me.Label81.Text = "Before dinner"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label80.ForeColor = System.Drawing.Color.White
        Me.Label80.Location = New System.Drawing.Point(10, 74)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(71, 18)
        Me.Label80.TabIndex = 0
        Me.Label80.Text = "After lunch"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label79.ForeColor = System.Drawing.Color.White
        Me.Label79.Location = New System.Drawing.Point(10, 56)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(80, 18)
        Me.Label79.TabIndex = 0
        Me.Label79.Text = "Before lunch"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label90.ForeColor = System.Drawing.Color.White
        Me.Label90.Location = New System.Drawing.Point(164, 150)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(20, 18)
        Me.Label90.TabIndex = 0
        Me.Label90.Text = ":"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label78.ForeColor = System.Drawing.Color.White
        Me.Label78.Location = New System.Drawing.Point(10, 37)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(96, 18)
        Me.Label78.TabIndex = 0
        Me.Label78.Text = "After breakfast"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label89.ForeColor = System.Drawing.Color.White
        Me.Label89.Location = New System.Drawing.Point(164, 132)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(20, 18)
        Me.Label89.TabIndex = 0
        Me.Label89.Text = ":"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label88.ForeColor = System.Drawing.Color.White
        Me.Label88.Location = New System.Drawing.Point(164, 74)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(20, 18)
        Me.Label88.TabIndex = 0
        Me.Label88.Text = ":"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label69.ForeColor = System.Drawing.Color.White
        Me.Label69.Location = New System.Drawing.Point(164, 113)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(20, 18)
        Me.Label69.TabIndex = 0
        Me.Label69.Text = ":"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label87.ForeColor = System.Drawing.Color.White
        Me.Label87.Location = New System.Drawing.Point(164, 56)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(20, 18)
        Me.Label87.TabIndex = 0
        Me.Label87.Text = ":"
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label67.ForeColor = System.Drawing.Color.White
        Me.Label67.Location = New System.Drawing.Point(164, 95)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(20, 18)
        Me.Label67.TabIndex = 0
        Me.Label67.Text = ":"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label86.ForeColor = System.Drawing.Color.White
        Me.Label86.Location = New System.Drawing.Point(164, 37)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(20, 18)
        Me.Label86.TabIndex = 0
        Me.Label86.Text = ":"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label85.ForeColor = System.Drawing.Color.White
        Me.Label85.Location = New System.Drawing.Point(164, 19)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(20, 18)
        Me.Label85.TabIndex = 0
        Me.Label85.Text = ":"
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label77.ForeColor = System.Drawing.Color.White
        Me.Label77.Location = New System.Drawing.Point(10, 19)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(105, 18)
        Me.Label77.TabIndex = 0
        Me.Label77.Text = "Before breakfast"
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(12, 161)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 18)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Meas. time zone"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(14, 352)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 18)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Low value"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(14, 327)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 18)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "High value"
        '
        'nudThresholdLow
        '
        Me.nudThresholdLow.Location = New System.Drawing.Point(137, 362)
        Me.nudThresholdLow.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudThresholdLow.Name = "nudThresholdLow"
        Me.nudThresholdLow.Size = New System.Drawing.Size(83, 19)
        Me.nudThresholdLow.TabIndex = 7
        Me.nudThresholdLow.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        'nudThresholdHigh
        '
        Me.nudThresholdHigh.Location = New System.Drawing.Point(138, 338)
        Me.nudThresholdHigh.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.nudThresholdHigh.Minimum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudThresholdHigh.Name = "nudThresholdHigh"
        Me.nudThresholdHigh.Size = New System.Drawing.Size(83, 19)
        Me.nudThresholdHigh.TabIndex = 7
        Me.nudThresholdHigh.Value = New Decimal(New Integer() {180, 0, 0, 0})
        '
        'btnWrite
        '
        Me.btnWrite.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnWrite.Location = New System.Drawing.Point(218, 406)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(127, 40)
        Me.btnWrite.TabIndex = 8
        Me.btnWrite.Text = "Write"
        Me.btnWrite.UseVisualStyleBackColor = True
        '
        'btnRead
        '
        Me.btnRead.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRead.Location = New System.Drawing.Point(80, 406)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(127, 40)
        Me.btnRead.TabIndex = 8
        Me.btnRead.Text = "Read"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'MSSubFormEditPatientInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(386, 458)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.btnWrite)
        Me.Controls.Add(Me.nudThresholdHigh)
        Me.Controls.Add(Me.nudThresholdLow)
        Me.Controls.Add(Me.GroupBox22)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbDispPName)
        Me.Controls.Add(Me.txtPatientName)
        Me.Controls.Add(Me.txtPatientID)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.nudNumber)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MSSubFormEditPatientInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Patient information"
        Me.TopMost = True
        CType(Me.nudNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        CType(Me.nudThresholdLow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudThresholdHigh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPatientID As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPatientName As System.Windows.Forms.TextBox
    Friend WithEvents cbDispPName As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnIDTypeOrder As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnIDTypePatient As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbbTimeZoneMNH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneALH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBSH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBLH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneADH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneABH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneMNM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneALM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBSM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBLM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneADM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneABM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBDM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBBM As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBDH As System.Windows.Forms.ComboBox
    Friend WithEvents cmbbTimeZoneBBH As System.Windows.Forms.ComboBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents nudThresholdLow As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudThresholdHigh As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnWrite As System.Windows.Forms.Button
    Friend WithEvents btnRead As System.Windows.Forms.Button
End Class
