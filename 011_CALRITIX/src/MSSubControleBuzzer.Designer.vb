<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubControleBuzzer
    Inherits CALRITIX.MSSubFormTemplate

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubControleBuzzer))
        Me.nudVolume = New System.Windows.Forms.NumericUpDown
        Me.cmbbPatern = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnGoBuzzer = New System.Windows.Forms.Button
        CType(Me.nudVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nudVolume
        '
        Me.nudVolume.Location = New System.Drawing.Point(76, 27)
        Me.nudVolume.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudVolume.Name = "nudVolume"
        Me.nudVolume.Size = New System.Drawing.Size(63, 19)
        Me.nudVolume.TabIndex = 0
        Me.nudVolume.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudVolume.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'cmbbPatern
        '
        Me.cmbbPatern.FormattingEnabled = True
        Me.cmbbPatern.Items.AddRange(New Object() {"P sound", "Picobico sound", "Phi-sound", "Long vowel sounds", "Rope sound"})
        Me.cmbbPatern.Location = New System.Drawing.Point(76, 64)
        Me.cmbbPatern.Name = "cmbbPatern"
        Me.cmbbPatern.Size = New System.Drawing.Size(102, 20)
        Me.cmbbPatern.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(25, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 18)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Volume"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(24, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "pattern"
        '
        'btnGoBuzzer
        '
        Me.btnGoBuzzer.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGoBuzzer.Location = New System.Drawing.Point(76, 100)
        Me.btnGoBuzzer.Name = "btnGoBuzzer"
        Me.btnGoBuzzer.Size = New System.Drawing.Size(102, 39)
        Me.btnGoBuzzer.TabIndex = 3
        Me.btnGoBuzzer.Text = "Rumbling"
        Me.btnGoBuzzer.UseVisualStyleBackColor = True
        '
        'MSSubControleBuzzer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(231, 171)
        Me.Controls.Add(Me.btnGoBuzzer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbbPatern)
        Me.Controls.Add(Me.nudVolume)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MSSubControleBuzzer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Buzzer sound"
        Me.TopMost = True
        CType(Me.nudVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nudVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbbPatern As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnGoBuzzer As System.Windows.Forms.Button

End Class
