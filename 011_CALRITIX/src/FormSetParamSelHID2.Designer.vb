<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetParamSelHID2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSetParamSelHID2))
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSerialNoM06 = New System.Windows.Forms.Label
        Me.lblSerialNoM10 = New System.Windows.Forms.Label
        Me.lblSerialNoM09 = New System.Windows.Forms.Label
        Me.lblSerialNoM08 = New System.Windows.Forms.Label
        Me.lblSerialNoM07 = New System.Windows.Forms.Label
        Me.lblSerialNoM05 = New System.Windows.Forms.Label
        Me.lblSerialNoM04 = New System.Windows.Forms.Label
        Me.lblSerialNoM03 = New System.Windows.Forms.Label
        Me.lblSerialNoM02 = New System.Windows.Forms.Label
        Me.lblSerialNoM01 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbMNo01 = New System.Windows.Forms.CheckBox
        Me.cbMNo02 = New System.Windows.Forms.CheckBox
        Me.cbMNo03 = New System.Windows.Forms.CheckBox
        Me.cbMNo04 = New System.Windows.Forms.CheckBox
        Me.cbMNo05 = New System.Windows.Forms.CheckBox
        Me.cbMNo06 = New System.Windows.Forms.CheckBox
        Me.cbMNo07 = New System.Windows.Forms.CheckBox
        Me.cbMNo08 = New System.Windows.Forms.CheckBox
        Me.cbMNo09 = New System.Windows.Forms.CheckBox
        Me.cbMNo10 = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblMachineNameM06 = New System.Windows.Forms.Label
        Me.lblMachineNameM10 = New System.Windows.Forms.Label
        Me.lblMachineNameM09 = New System.Windows.Forms.Label
        Me.lblMachineNameM08 = New System.Windows.Forms.Label
        Me.lblMachineNameM07 = New System.Windows.Forms.Label
        Me.lblMachineNameM05 = New System.Windows.Forms.Label
        Me.lblMachineNameM04 = New System.Windows.Forms.Label
        Me.lblMachineNameM03 = New System.Windows.Forms.Label
        Me.lblMachineNameM02 = New System.Windows.Forms.Label
        Me.lblMachineNameM01 = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(133, 51)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 18)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Serial number"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(33, 51)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "No meter."
        '
        'lblSerialNoM06
        '
        Me.lblSerialNoM06.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM06.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM06.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM06.Location = New System.Drawing.Point(137, 268)
        Me.lblSerialNoM06.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM06.Name = "lblSerialNoM06"
        Me.lblSerialNoM06.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM06.TabIndex = 0
        Me.lblSerialNoM06.Text = "????"
        '
        'lblSerialNoM10
        '
        Me.lblSerialNoM10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM10.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM10.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM10.Location = New System.Drawing.Point(137, 412)
        Me.lblSerialNoM10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM10.Name = "lblSerialNoM10"
        Me.lblSerialNoM10.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM10.TabIndex = 0
        Me.lblSerialNoM10.Text = "????"
        '
        'lblSerialNoM09
        '
        Me.lblSerialNoM09.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM09.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM09.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM09.Location = New System.Drawing.Point(137, 376)
        Me.lblSerialNoM09.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM09.Name = "lblSerialNoM09"
        Me.lblSerialNoM09.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM09.TabIndex = 0
        Me.lblSerialNoM09.Text = "????"
        '
        'lblSerialNoM08
        '
        Me.lblSerialNoM08.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM08.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM08.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM08.Location = New System.Drawing.Point(137, 340)
        Me.lblSerialNoM08.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM08.Name = "lblSerialNoM08"
        Me.lblSerialNoM08.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM08.TabIndex = 0
        Me.lblSerialNoM08.Text = "????"
        '
        'lblSerialNoM07
        '
        Me.lblSerialNoM07.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM07.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM07.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM07.Location = New System.Drawing.Point(137, 304)
        Me.lblSerialNoM07.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM07.Name = "lblSerialNoM07"
        Me.lblSerialNoM07.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM07.TabIndex = 0
        Me.lblSerialNoM07.Text = "????"
        '
        'lblSerialNoM05
        '
        Me.lblSerialNoM05.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM05.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM05.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM05.Location = New System.Drawing.Point(137, 232)
        Me.lblSerialNoM05.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM05.Name = "lblSerialNoM05"
        Me.lblSerialNoM05.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM05.TabIndex = 0
        Me.lblSerialNoM05.Text = "????"
        '
        'lblSerialNoM04
        '
        Me.lblSerialNoM04.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM04.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM04.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM04.Location = New System.Drawing.Point(137, 196)
        Me.lblSerialNoM04.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM04.Name = "lblSerialNoM04"
        Me.lblSerialNoM04.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM04.TabIndex = 0
        Me.lblSerialNoM04.Text = "????"
        '
        'lblSerialNoM03
        '
        Me.lblSerialNoM03.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM03.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM03.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM03.Location = New System.Drawing.Point(137, 160)
        Me.lblSerialNoM03.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM03.Name = "lblSerialNoM03"
        Me.lblSerialNoM03.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM03.TabIndex = 0
        Me.lblSerialNoM03.Text = "????"
        '
        'lblSerialNoM02
        '
        Me.lblSerialNoM02.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM02.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM02.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM02.Location = New System.Drawing.Point(137, 124)
        Me.lblSerialNoM02.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM02.Name = "lblSerialNoM02"
        Me.lblSerialNoM02.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM02.TabIndex = 0
        Me.lblSerialNoM02.Text = "????"
        '
        'lblSerialNoM01
        '
        Me.lblSerialNoM01.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSerialNoM01.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM01.ForeColor = System.Drawing.Color.White
        Me.lblSerialNoM01.Location = New System.Drawing.Point(137, 88)
        Me.lblSerialNoM01.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerialNoM01.Name = "lblSerialNoM01"
        Me.lblSerialNoM01.Size = New System.Drawing.Size(196, 30)
        Me.lblSerialNoM01.TabIndex = 0
        Me.lblSerialNoM01.Text = "????"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(16, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select the meter. "
        '
        'cbMNo01
        '
        Me.cbMNo01.AutoSize = True
        Me.cbMNo01.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo01.ForeColor = System.Drawing.Color.White
        Me.cbMNo01.Location = New System.Drawing.Point(24, 88)
        Me.cbMNo01.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo01.Name = "cbMNo01"
        Me.cbMNo01.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo01.TabIndex = 1
        Me.cbMNo01.Text = "Meter1"
        Me.cbMNo01.UseVisualStyleBackColor = True
        '
        'cbMNo02
        '
        Me.cbMNo02.AutoSize = True
        Me.cbMNo02.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo02.ForeColor = System.Drawing.Color.White
        Me.cbMNo02.Location = New System.Drawing.Point(24, 124)
        Me.cbMNo02.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo02.Name = "cbMNo02"
        Me.cbMNo02.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo02.TabIndex = 2
        Me.cbMNo02.Text = "Meter2"
        Me.cbMNo02.UseVisualStyleBackColor = True
        '
        'cbMNo03
        '
        Me.cbMNo03.AutoSize = True
        Me.cbMNo03.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo03.ForeColor = System.Drawing.Color.White
        Me.cbMNo03.Location = New System.Drawing.Point(24, 160)
        Me.cbMNo03.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo03.Name = "cbMNo03"
        Me.cbMNo03.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo03.TabIndex = 3
        Me.cbMNo03.Text = "Meter3"
        Me.cbMNo03.UseVisualStyleBackColor = True
        '
        'cbMNo04
        '
        Me.cbMNo04.AutoSize = True
        Me.cbMNo04.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo04.ForeColor = System.Drawing.Color.White
        Me.cbMNo04.Location = New System.Drawing.Point(24, 196)
        Me.cbMNo04.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo04.Name = "cbMNo04"
        Me.cbMNo04.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo04.TabIndex = 4
        Me.cbMNo04.Text = "Meter4"
        Me.cbMNo04.UseVisualStyleBackColor = True
        '
        'cbMNo05
        '
        Me.cbMNo05.AutoSize = True
        Me.cbMNo05.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo05.ForeColor = System.Drawing.Color.White
        Me.cbMNo05.Location = New System.Drawing.Point(24, 232)
        Me.cbMNo05.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo05.Name = "cbMNo05"
        Me.cbMNo05.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo05.TabIndex = 5
        Me.cbMNo05.Text = "Meter5"
        Me.cbMNo05.UseVisualStyleBackColor = True
        '
        'cbMNo06
        '
        Me.cbMNo06.AutoSize = True
        Me.cbMNo06.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo06.ForeColor = System.Drawing.Color.White
        Me.cbMNo06.Location = New System.Drawing.Point(24, 268)
        Me.cbMNo06.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo06.Name = "cbMNo06"
        Me.cbMNo06.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo06.TabIndex = 6
        Me.cbMNo06.Text = "Meter6"
        Me.cbMNo06.UseVisualStyleBackColor = True
        '
        'cbMNo07
        '
        Me.cbMNo07.AutoSize = True
        Me.cbMNo07.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo07.ForeColor = System.Drawing.Color.White
        Me.cbMNo07.Location = New System.Drawing.Point(24, 304)
        Me.cbMNo07.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo07.Name = "cbMNo07"
        Me.cbMNo07.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo07.TabIndex = 7
        Me.cbMNo07.Text = "Meter7"
        Me.cbMNo07.UseVisualStyleBackColor = True
        '
        'cbMNo08
        '
        Me.cbMNo08.AutoSize = True
        Me.cbMNo08.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo08.ForeColor = System.Drawing.Color.White
        Me.cbMNo08.Location = New System.Drawing.Point(24, 340)
        Me.cbMNo08.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo08.Name = "cbMNo08"
        Me.cbMNo08.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo08.TabIndex = 8
        Me.cbMNo08.Text = "Meter8"
        Me.cbMNo08.UseVisualStyleBackColor = True
        '
        'cbMNo09
        '
        Me.cbMNo09.AutoSize = True
        Me.cbMNo09.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo09.ForeColor = System.Drawing.Color.White
        Me.cbMNo09.Location = New System.Drawing.Point(24, 376)
        Me.cbMNo09.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo09.Name = "cbMNo09"
        Me.cbMNo09.Size = New System.Drawing.Size(68, 22)
        Me.cbMNo09.TabIndex = 9
        Me.cbMNo09.Text = "Meter9"
        Me.cbMNo09.UseVisualStyleBackColor = True
        '
        'cbMNo10
        '
        Me.cbMNo10.AutoSize = True
        Me.cbMNo10.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbMNo10.ForeColor = System.Drawing.Color.White
        Me.cbMNo10.Location = New System.Drawing.Point(24, 412)
        Me.cbMNo10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbMNo10.Name = "cbMNo10"
        Me.cbMNo10.Size = New System.Drawing.Size(75, 22)
        Me.cbMNo10.TabIndex = 10
        Me.cbMNo10.Text = "Meter10"
        Me.cbMNo10.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(339, 51)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 18)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Meter name"
        '
        'lblMachineNameM06
        '
        Me.lblMachineNameM06.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM06.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM06.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM06.Location = New System.Drawing.Point(343, 268)
        Me.lblMachineNameM06.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM06.Name = "lblMachineNameM06"
        Me.lblMachineNameM06.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM06.TabIndex = 25
        Me.lblMachineNameM06.Text = "????"
        '
        'lblMachineNameM10
        '
        Me.lblMachineNameM10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM10.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM10.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM10.Location = New System.Drawing.Point(343, 412)
        Me.lblMachineNameM10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM10.Name = "lblMachineNameM10"
        Me.lblMachineNameM10.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM10.TabIndex = 26
        Me.lblMachineNameM10.Text = "????"
        '
        'lblMachineNameM09
        '
        Me.lblMachineNameM09.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM09.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM09.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM09.Location = New System.Drawing.Point(343, 376)
        Me.lblMachineNameM09.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM09.Name = "lblMachineNameM09"
        Me.lblMachineNameM09.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM09.TabIndex = 27
        Me.lblMachineNameM09.Text = "????"
        '
        'lblMachineNameM08
        '
        Me.lblMachineNameM08.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM08.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM08.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM08.Location = New System.Drawing.Point(343, 340)
        Me.lblMachineNameM08.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM08.Name = "lblMachineNameM08"
        Me.lblMachineNameM08.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM08.TabIndex = 28
        Me.lblMachineNameM08.Text = "????"
        '
        'lblMachineNameM07
        '
        Me.lblMachineNameM07.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM07.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM07.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM07.Location = New System.Drawing.Point(343, 304)
        Me.lblMachineNameM07.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM07.Name = "lblMachineNameM07"
        Me.lblMachineNameM07.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM07.TabIndex = 29
        Me.lblMachineNameM07.Text = "????"
        '
        'lblMachineNameM05
        '
        Me.lblMachineNameM05.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM05.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM05.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM05.Location = New System.Drawing.Point(343, 232)
        Me.lblMachineNameM05.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM05.Name = "lblMachineNameM05"
        Me.lblMachineNameM05.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM05.TabIndex = 30
        Me.lblMachineNameM05.Text = "????"
        '
        'lblMachineNameM04
        '
        Me.lblMachineNameM04.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM04.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM04.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM04.Location = New System.Drawing.Point(343, 196)
        Me.lblMachineNameM04.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM04.Name = "lblMachineNameM04"
        Me.lblMachineNameM04.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM04.TabIndex = 31
        Me.lblMachineNameM04.Text = "????"
        '
        'lblMachineNameM03
        '
        Me.lblMachineNameM03.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM03.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM03.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM03.Location = New System.Drawing.Point(343, 160)
        Me.lblMachineNameM03.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM03.Name = "lblMachineNameM03"
        Me.lblMachineNameM03.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM03.TabIndex = 32
        Me.lblMachineNameM03.Text = "????"
        '
        'lblMachineNameM02
        '
        Me.lblMachineNameM02.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM02.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM02.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM02.Location = New System.Drawing.Point(343, 124)
        Me.lblMachineNameM02.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM02.Name = "lblMachineNameM02"
        Me.lblMachineNameM02.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM02.TabIndex = 33
        Me.lblMachineNameM02.Text = "????"
        '
        'lblMachineNameM01
        '
        Me.lblMachineNameM01.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineNameM01.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM01.ForeColor = System.Drawing.Color.White
        Me.lblMachineNameM01.Location = New System.Drawing.Point(343, 88)
        Me.lblMachineNameM01.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineNameM01.Name = "lblMachineNameM01"
        Me.lblMachineNameM01.Size = New System.Drawing.Size(272, 30)
        Me.lblMachineNameM01.TabIndex = 34
        Me.lblMachineNameM01.Text = "????"
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.btnOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DimGray
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Image = My.Resources.Resources.btnNormal
        Me.btnOk.Location = New System.Drawing.Point(623, 349)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(143, 43)
        Me.btnOk.TabIndex = 35
        Me.btnOk.TabStop = False
        Me.btnOk.Text = "Confirm"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DimGray
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Image = My.Resources.Resources.btnNormal
        Me.btnCancel.Location = New System.Drawing.Point(623, 402)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(143, 43)
        Me.btnCancel.TabIndex = 36
        Me.btnCancel.TabStop = False
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FormSetParamSelHID2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(774, 461)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblMachineNameM06)
        Me.Controls.Add(Me.lblMachineNameM10)
        Me.Controls.Add(Me.lblMachineNameM09)
        Me.Controls.Add(Me.lblMachineNameM08)
        Me.Controls.Add(Me.lblMachineNameM07)
        Me.Controls.Add(Me.lblMachineNameM05)
        Me.Controls.Add(Me.lblMachineNameM04)
        Me.Controls.Add(Me.lblMachineNameM03)
        Me.Controls.Add(Me.lblMachineNameM02)
        Me.Controls.Add(Me.lblMachineNameM01)
        Me.Controls.Add(Me.cbMNo10)
        Me.Controls.Add(Me.cbMNo09)
        Me.Controls.Add(Me.cbMNo08)
        Me.Controls.Add(Me.cbMNo07)
        Me.Controls.Add(Me.cbMNo06)
        Me.Controls.Add(Me.cbMNo05)
        Me.Controls.Add(Me.cbMNo04)
        Me.Controls.Add(Me.cbMNo03)
        Me.Controls.Add(Me.cbMNo02)
        Me.Controls.Add(Me.cbMNo01)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblSerialNoM06)
        Me.Controls.Add(Me.lblSerialNoM10)
        Me.Controls.Add(Me.lblSerialNoM09)
        Me.Controls.Add(Me.lblSerialNoM08)
        Me.Controls.Add(Me.lblSerialNoM07)
        Me.Controls.Add(Me.lblSerialNoM05)
        Me.Controls.Add(Me.lblSerialNoM04)
        Me.Controls.Add(Me.lblSerialNoM03)
        Me.Controls.Add(Me.lblSerialNoM02)
        Me.Controls.Add(Me.lblSerialNoM01)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSetParamSelHID2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meter selection"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM06 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM10 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM09 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM08 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM07 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM05 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM04 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM03 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM02 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM01 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbMNo01 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo02 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo03 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo04 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo05 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo06 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo07 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo08 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo09 As System.Windows.Forms.CheckBox
    Friend WithEvents cbMNo10 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM06 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM10 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM09 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM08 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM07 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM05 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM04 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM03 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM02 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM01 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
