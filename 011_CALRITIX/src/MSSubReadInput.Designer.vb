<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSubReadInput
    Inherits MSSubFormTemplate

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSSubReadInput))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblButtonLeft = New System.Windows.Forms.Label()
        Me.lblButtonMiddle = New System.Windows.Forms.Label()
        Me.lblButtonRight = New System.Windows.Forms.Label()
        Me.lblButtonBarCode = New System.Windows.Forms.Label()
        Me.lblSensorIn = New System.Windows.Forms.Label()
        Me.lblFNo2 = New System.Windows.Forms.Label()
        Me.lblFNo1 = New System.Windows.Forms.Label()
        Me.lblUSBIn = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(24, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Button left"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(24, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Button in the Middle"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(24, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 18)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Right button"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(272, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 18)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Sensor insert"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(24, 135)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(111, 18)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Button (bar code)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(272, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 18)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "F-No.１"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(272, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 18)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "F-No. 2"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(272, 137)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 18)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "USB insert"
        '
        'lblButtonLeft
        '
        Me.lblButtonLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblButtonLeft.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonLeft.ForeColor = System.Drawing.Color.White
        Me.lblButtonLeft.Location = New System.Drawing.Point(140, 30)
        Me.lblButtonLeft.Name = "lblButtonLeft"
        Me.lblButtonLeft.Size = New System.Drawing.Size(83, 23)
        Me.lblButtonLeft.TabIndex = 1
        Me.lblButtonLeft.Text = "Label9"
        Me.lblButtonLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblButtonMiddle
        '
        Me.lblButtonMiddle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblButtonMiddle.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonMiddle.ForeColor = System.Drawing.Color.White
        Me.lblButtonMiddle.Location = New System.Drawing.Point(140, 62)
        Me.lblButtonMiddle.Name = "lblButtonMiddle"
        Me.lblButtonMiddle.Size = New System.Drawing.Size(83, 23)
        Me.lblButtonMiddle.TabIndex = 1
        Me.lblButtonMiddle.Text = "Label9"
        Me.lblButtonMiddle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblButtonRight
        '
        Me.lblButtonRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblButtonRight.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonRight.ForeColor = System.Drawing.Color.White
        Me.lblButtonRight.Location = New System.Drawing.Point(140, 97)
        Me.lblButtonRight.Name = "lblButtonRight"
        Me.lblButtonRight.Size = New System.Drawing.Size(83, 23)
        Me.lblButtonRight.TabIndex = 1
        Me.lblButtonRight.Text = "Label9"
        Me.lblButtonRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblButtonBarCode
        '
        Me.lblButtonBarCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblButtonBarCode.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonBarCode.ForeColor = System.Drawing.Color.White
        Me.lblButtonBarCode.Location = New System.Drawing.Point(140, 132)
        Me.lblButtonBarCode.Name = "lblButtonBarCode"
        Me.lblButtonBarCode.Size = New System.Drawing.Size(83, 23)
        Me.lblButtonBarCode.TabIndex = 1
        Me.lblButtonBarCode.Text = "Label9"
        Me.lblButtonBarCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSensorIn
        '
        Me.lblSensorIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSensorIn.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSensorIn.ForeColor = System.Drawing.Color.White
        Me.lblSensorIn.Location = New System.Drawing.Point(362, 34)
        Me.lblSensorIn.Name = "lblSensorIn"
        Me.lblSensorIn.Size = New System.Drawing.Size(83, 23)
        Me.lblSensorIn.TabIndex = 1
        Me.lblSensorIn.Text = "Label9"
        Me.lblSensorIn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFNo2
        '
        Me.lblFNo2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFNo2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFNo2.ForeColor = System.Drawing.Color.White
        Me.lblFNo2.Location = New System.Drawing.Point(362, 66)
        Me.lblFNo2.Name = "lblFNo2"
        Me.lblFNo2.Size = New System.Drawing.Size(83, 23)
        Me.lblFNo2.TabIndex = 1
        Me.lblFNo2.Text = "Label9"
        Me.lblFNo2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFNo1
        '
        Me.lblFNo1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFNo1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFNo1.ForeColor = System.Drawing.Color.White
        Me.lblFNo1.Location = New System.Drawing.Point(362, 101)
        Me.lblFNo1.Name = "lblFNo1"
        Me.lblFNo1.Size = New System.Drawing.Size(83, 23)
        Me.lblFNo1.TabIndex = 1
        Me.lblFNo1.Text = "Label9"
        Me.lblFNo1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUSBIn
        '
        Me.lblUSBIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUSBIn.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUSBIn.ForeColor = System.Drawing.Color.White
        Me.lblUSBIn.Location = New System.Drawing.Point(362, 136)
        Me.lblUSBIn.Name = "lblUSBIn"
        Me.lblUSBIn.Size = New System.Drawing.Size(83, 23)
        Me.lblUSBIn.TabIndex = 1
        Me.lblUSBIn.Text = "Label9"
        Me.lblUSBIn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        '
        'MSSubReadInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(466, 179)
        Me.Controls.Add(Me.lblUSBIn)
        Me.Controls.Add(Me.lblButtonBarCode)
        Me.Controls.Add(Me.lblFNo1)
        Me.Controls.Add(Me.lblButtonRight)
        Me.Controls.Add(Me.lblFNo2)
        Me.Controls.Add(Me.lblButtonMiddle)
        Me.Controls.Add(Me.lblSensorIn)
        Me.Controls.Add(Me.lblButtonLeft)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MSSubReadInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Read input status"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblButtonLeft As System.Windows.Forms.Label
    Friend WithEvents lblButtonMiddle As System.Windows.Forms.Label
    Friend WithEvents lblButtonRight As System.Windows.Forms.Label
    Friend WithEvents lblButtonBarCode As System.Windows.Forms.Label
    Friend WithEvents lblSensorIn As System.Windows.Forms.Label
    Friend WithEvents lblFNo2 As System.Windows.Forms.Label
    Friend WithEvents lblFNo1 As System.Windows.Forms.Label
    Friend WithEvents lblUSBIn As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
