<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubSearchPatient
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubSearchPatient))
        Me.txtPatientId = New System.Windows.Forms.TextBox()
        Me.lblPatientId = New System.Windows.Forms.Label()
        Me.txtPatientKana = New System.Windows.Forms.TextBox()
        Me.txtByoto = New System.Windows.Forms.TextBox()
        Me.txtRoom = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.rdoSVDb = New System.Windows.Forms.RadioButton()
        Me.rdoKarteDb = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rdoBelongingPatient = New System.Windows.Forms.RadioButton()
        Me.rdoAllPatient = New System.Windows.Forms.RadioButton()
        Me.btnClear = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPatientId
        '
        Me.txtPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPatientId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPatientId.Location = New System.Drawing.Point(143, 114)
        Me.txtPatientId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPatientId.MaxLength = 15
        Me.txtPatientId.Name = "txtPatientId"
        Me.txtPatientId.Size = New System.Drawing.Size(287, 27)
        Me.txtPatientId.TabIndex = 2
        '
        'lblPatientId
        '
        Me.lblPatientId.AutoSize = True
        Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientId.ForeColor = System.Drawing.Color.White
        Me.lblPatientId.Location = New System.Drawing.Point(24, 121)
        Me.lblPatientId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientId.Name = "lblPatientId"
        Me.lblPatientId.Size = New System.Drawing.Size(93, 20)
        Me.lblPatientId.TabIndex = 27
        Me.lblPatientId.Text = "By Patient ID"
        '
        'txtPatientKana
        '
        Me.txtPatientKana.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPatientKana.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPatientKana.Location = New System.Drawing.Point(143, 151)
        Me.txtPatientKana.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPatientKana.MaxLength = 50
        Me.txtPatientKana.Name = "txtPatientKana"
        Me.txtPatientKana.Size = New System.Drawing.Size(500, 27)
        Me.txtPatientKana.TabIndex = 3
        '
        'txtByoto
        '
        Me.txtByoto.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtByoto.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtByoto.Location = New System.Drawing.Point(143, 188)
        Me.txtByoto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtByoto.MaxLength = 30
        Me.txtByoto.Name = "txtByoto"
        Me.txtByoto.Size = New System.Drawing.Size(500, 27)
        Me.txtByoto.TabIndex = 4
        '
        'txtRoom
        '
        Me.txtRoom.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRoom.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRoom.Location = New System.Drawing.Point(143, 226)
        Me.txtRoom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtRoom.MaxLength = 30
        Me.txtRoom.Name = "txtRoom"
        Me.txtRoom.Size = New System.Drawing.Size(500, 27)
        Me.txtRoom.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(24, 157)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 20)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "By Patient name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(24, 194)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 20)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "By Ward"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(24, 229)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 20)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "By Room No."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(24, 32)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 20)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Database"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(24, 81)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(113, 20)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "Search category"
        '
        'rdoSVDb
        '
        Me.rdoSVDb.AutoSize = True
        Me.rdoSVDb.Checked = True
        Me.rdoSVDb.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.rdoSVDb.ForeColor = System.Drawing.Color.White
        Me.rdoSVDb.Location = New System.Drawing.Point(4, 7)
        Me.rdoSVDb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoSVDb.Name = "rdoSVDb"
        Me.rdoSVDb.Size = New System.Drawing.Size(63, 24)
        Me.rdoSVDb.TabIndex = 37
        Me.rdoSVDb.TabStop = True
        Me.rdoSVDb.Text = "SVDB"
        Me.rdoSVDb.UseVisualStyleBackColor = True
        '
        'rdoKarteDb
        '
        Me.rdoKarteDb.AutoSize = True
        Me.rdoKarteDb.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.rdoKarteDb.ForeColor = System.Drawing.Color.White
        Me.rdoKarteDb.Location = New System.Drawing.Point(235, 8)
        Me.rdoKarteDb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoKarteDb.Name = "rdoKarteDb"
        Me.rdoKarteDb.Size = New System.Drawing.Size(102, 24)
        Me.rdoKarteDb.TabIndex = 38
        Me.rdoKarteDb.Text = "EHR link DB"
        Me.rdoKarteDb.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdoKarteDb)
        Me.Panel1.Controls.Add(Me.rdoSVDb)
        Me.Panel1.Location = New System.Drawing.Point(143, 17)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(409, 40)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdoBelongingPatient)
        Me.Panel2.Controls.Add(Me.rdoAllPatient)
        Me.Panel2.Location = New System.Drawing.Point(143, 68)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(409, 40)
        Me.Panel2.TabIndex = 1
        '
        'rdoBelongingPatient
        '
        Me.rdoBelongingPatient.AutoSize = True
        Me.rdoBelongingPatient.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.rdoBelongingPatient.ForeColor = System.Drawing.Color.White
        Me.rdoBelongingPatient.Location = New System.Drawing.Point(235, 9)
        Me.rdoBelongingPatient.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoBelongingPatient.Name = "rdoBelongingPatient"
        Me.rdoBelongingPatient.Size = New System.Drawing.Size(80, 24)
        Me.rdoBelongingPatient.TabIndex = 38
        Me.rdoBelongingPatient.Text = "By Ward"
        Me.rdoBelongingPatient.UseVisualStyleBackColor = True
        '
        'rdoAllPatient
        '
        Me.rdoAllPatient.AutoSize = True
        Me.rdoAllPatient.Checked = True
        Me.rdoAllPatient.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.rdoAllPatient.ForeColor = System.Drawing.Color.White
        Me.rdoAllPatient.Location = New System.Drawing.Point(4, 8)
        Me.rdoAllPatient.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoAllPatient.Name = "rdoAllPatient"
        Me.rdoAllPatient.Size = New System.Drawing.Size(97, 24)
        Me.rdoAllPatient.TabIndex = 37
        Me.rdoAllPatient.TabStop = True
        Me.rdoAllPatient.Text = "All patients"
        Me.rdoAllPatient.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(160, 281)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 7
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
        Me.btnSearch.Location = New System.Drawing.Point(18, 281)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(123, 38)
        Me.btnSearch.TabIndex = 8
        Me.btnSearch.Text = "OK"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(520, 281)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 38)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormSubSearchPatient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(664, 333)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRoom)
        Me.Controls.Add(Me.txtByoto)
        Me.Controls.Add(Me.txtPatientKana)
        Me.Controls.Add(Me.txtPatientId)
        Me.Controls.Add(Me.lblPatientId)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSubSearchPatient"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Patient search"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents txtPatientId As System.Windows.Forms.TextBox
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents txtPatientKana As System.Windows.Forms.TextBox
    Friend WithEvents txtByoto As System.Windows.Forms.TextBox
    Friend WithEvents txtRoom As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rdoSVDb As System.Windows.Forms.RadioButton
    Friend WithEvents rdoKarteDb As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rdoBelongingPatient As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAllPatient As System.Windows.Forms.RadioButton
End Class
