<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSubSearchUser
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSubSearchUser))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUserKana = New System.Windows.Forms.TextBox()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.lblPatientId = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rdoKarteDb = New System.Windows.Forms.RadioButton()
        Me.rdoSVDb = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(18, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 20)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Database"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(18, 100)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 20)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "By HCP name"
        '
        'txtUserKana
        '
        Me.txtUserKana.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserKana.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserKana.Location = New System.Drawing.Point(118, 94)
        Me.txtUserKana.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUserKana.MaxLength = 50
        Me.txtUserKana.Name = "txtUserKana"
        Me.txtUserKana.Size = New System.Drawing.Size(509, 27)
        Me.txtUserKana.TabIndex = 3
        '
        'txtUserId
        '
        Me.txtUserId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserId.Location = New System.Drawing.Point(118, 56)
        Me.txtUserId.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUserId.MaxLength = 15
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(287, 27)
        Me.txtUserId.TabIndex = 2
        '
        'lblPatientId
        '
        Me.lblPatientId.AutoSize = True
        Me.lblPatientId.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPatientId.ForeColor = System.Drawing.Color.White
        Me.lblPatientId.Location = New System.Drawing.Point(18, 62)
        Me.lblPatientId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPatientId.Name = "lblPatientId"
        Me.lblPatientId.Size = New System.Drawing.Size(75, 20)
        Me.lblPatientId.TabIndex = 46
        Me.lblPatientId.Text = "By HCP ID"
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Image = My.Resources.Resources.btnNormal
        Me.btnClear.Location = New System.Drawing.Point(160, 153)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(123, 38)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
        Me.btnSearch.Location = New System.Drawing.Point(18, 153)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(123, 38)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "OK"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = My.Resources.Resources.btnNormal
        Me.btnClose.Location = New System.Drawing.Point(497, 153)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(123, 38)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdoKarteDb)
        Me.Panel1.Controls.Add(Me.rdoSVDb)
        Me.Panel1.Location = New System.Drawing.Point(116, 13)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(409, 33)
        Me.Panel1.TabIndex = 52
        '
        'rdoKarteDb
        '
        Me.rdoKarteDb.AutoSize = True
        Me.rdoKarteDb.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.rdoKarteDb.ForeColor = System.Drawing.Color.White
        Me.rdoKarteDb.Location = New System.Drawing.Point(235, 3)
        Me.rdoKarteDb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoKarteDb.Name = "rdoKarteDb"
        Me.rdoKarteDb.Size = New System.Drawing.Size(102, 24)
        Me.rdoKarteDb.TabIndex = 38
        Me.rdoKarteDb.Text = "EHR link DB"
        Me.rdoKarteDb.UseVisualStyleBackColor = True
        '
        'rdoSVDb
        '
        Me.rdoSVDb.AutoSize = True
        Me.rdoSVDb.Checked = True
        Me.rdoSVDb.Font = New System.Drawing.Font("メイリオ", 9.75!)
        Me.rdoSVDb.ForeColor = System.Drawing.Color.White
        Me.rdoSVDb.Location = New System.Drawing.Point(4, 2)
        Me.rdoSVDb.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoSVDb.Name = "rdoSVDb"
        Me.rdoSVDb.Size = New System.Drawing.Size(63, 24)
        Me.rdoSVDb.TabIndex = 37
        Me.rdoSVDb.TabStop = True
        Me.rdoSVDb.Text = "SVDB"
        Me.rdoSVDb.UseVisualStyleBackColor = True
        '
        'FormSubSearchUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(634, 211)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUserKana)
        Me.Controls.Add(Me.txtUserId)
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
        Me.Name = "FormSubSearchUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HCP search"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUserKana As System.Windows.Forms.TextBox
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rdoKarteDb As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSVDb As System.Windows.Forms.RadioButton
End Class
