<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQCGraph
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQCGraph))
        Me.LblByotoName = New System.Windows.Forms.Label()
        Me.TxtByotoName = New System.Windows.Forms.Label()
        Me.LblSerialNo = New System.Windows.Forms.Label()
        Me.TxtSerialNo = New System.Windows.Forms.Label()
        Me.ChkGraphExp = New System.Windows.Forms.CheckBox()
        Me.lblBtnPrint = New System.Windows.Forms.Label()
        Me.lblBtnClose = New System.Windows.Forms.Label()
        Me.PnlGraph = New System.Windows.Forms.Panel()
        Me.PicGraph = New System.Windows.Forms.PictureBox()
        Me.PicGraphDisp = New System.Windows.Forms.PictureBox()
        Me.PnlGraph.SuspendLayout()
        CType(Me.PicGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicGraphDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblByotoName
        '
        Me.LblByotoName.AutoSize = True
        Me.LblByotoName.Location = New System.Drawing.Point(13, 18)
        Me.LblByotoName.Name = "LblByotoName"
        Me.LblByotoName.Size = New System.Drawing.Size(48, 20)
        Me.LblByotoName.TabIndex = 1
        Me.LblByotoName.Text = "Ward:"
        '
        'TxtByotoName
        '
        Me.TxtByotoName.AutoSize = True
        Me.TxtByotoName.Location = New System.Drawing.Point(90, 18)
        Me.TxtByotoName.Name = "TxtByotoName"
        Me.TxtByotoName.Size = New System.Drawing.Size(0, 20)
        Me.TxtByotoName.TabIndex = 2
        '
        'LblSerialNo
        '
        Me.LblSerialNo.AutoSize = True
        Me.LblSerialNo.Location = New System.Drawing.Point(330, 18)
        Me.LblSerialNo.Name = "LblSerialNo"
        Me.LblSerialNo.Size = New System.Drawing.Size(52, 20)
        Me.LblSerialNo.TabIndex = 3
        Me.LblSerialNo.Text = "Meter:"
        '
        'TxtSerialNo
        '
        Me.TxtSerialNo.AutoSize = True
        Me.TxtSerialNo.Location = New System.Drawing.Point(392, 18)
        Me.TxtSerialNo.Name = "TxtSerialNo"
        Me.TxtSerialNo.Size = New System.Drawing.Size(0, 20)
        Me.TxtSerialNo.TabIndex = 4
        '
        'ChkGraphExp
        '
        Me.ChkGraphExp.AutoSize = True
        Me.ChkGraphExp.Location = New System.Drawing.Point(17, 52)
        Me.ChkGraphExp.Name = "ChkGraphExp"
        Me.ChkGraphExp.Size = New System.Drawing.Size(150, 24)
        Me.ChkGraphExp.TabIndex = 5
        Me.ChkGraphExp.Text = "Expanded graph"
        Me.ChkGraphExp.UseVisualStyleBackColor = True
        '
        'lblBtnPrint
        '
        Me.lblBtnPrint.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnPrint.Image = My.Resources.Resources.btnNormal
        Me.lblBtnPrint.Location = New System.Drawing.Point(993, 9)
        Me.lblBtnPrint.Name = "lblBtnPrint"
        Me.lblBtnPrint.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnPrint.TabIndex = 6
        Me.lblBtnPrint.Text = "Print"
        Me.lblBtnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnClose
        '
        Me.lblBtnClose.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnClose.Image = My.Resources.Resources.btnNormal
        Me.lblBtnClose.Location = New System.Drawing.Point(1127, 9)
        Me.lblBtnClose.Name = "lblBtnClose"
        Me.lblBtnClose.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnClose.TabIndex = 7
        Me.lblBtnClose.Text = "Close"
        Me.lblBtnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PnlGraph
        '
        Me.PnlGraph.BackColor = System.Drawing.Color.White
        Me.PnlGraph.Controls.Add(Me.PicGraph)
        Me.PnlGraph.Location = New System.Drawing.Point(13, 90)
        Me.PnlGraph.Name = "PnlGraph"
        Me.PnlGraph.Size = New System.Drawing.Size(1238, 582)
        Me.PnlGraph.TabIndex = 8
        '
        'PicGraph
        '
        Me.PicGraph.Location = New System.Drawing.Point(0, 0)
        Me.PicGraph.Name = "PicGraph"
        Me.PicGraph.Size = New System.Drawing.Size(1238, 582)
        Me.PicGraph.TabIndex = 0
        Me.PicGraph.TabStop = False
        '
        'PicGraphDisp
        '
        Me.PicGraphDisp.BackColor = System.Drawing.Color.White
        Me.PicGraphDisp.Location = New System.Drawing.Point(13, 90)
        Me.PicGraphDisp.Name = "PicGraphDisp"
        Me.PicGraphDisp.Size = New System.Drawing.Size(1238, 582)
        Me.PicGraphDisp.TabIndex = 9
        Me.PicGraphDisp.TabStop = False
        Me.PicGraphDisp.Visible = False
        '
        'FrmQCGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.ClientSize = New System.Drawing.Size(1264, 682)
        Me.Controls.Add(Me.PicGraphDisp)
        Me.Controls.Add(Me.PnlGraph)
        Me.Controls.Add(Me.lblBtnClose)
        Me.Controls.Add(Me.lblBtnPrint)
        Me.Controls.Add(Me.ChkGraphExp)
        Me.Controls.Add(Me.TxtSerialNo)
        Me.Controls.Add(Me.LblSerialNo)
        Me.Controls.Add(Me.TxtByotoName)
        Me.Controls.Add(Me.LblByotoName)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQCGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quality control graph"
        Me.TopMost = True
        Me.PnlGraph.ResumeLayout(False)
        CType(Me.PicGraph, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicGraphDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblByotoName As System.Windows.Forms.Label
    Friend WithEvents LblSerialNo As System.Windows.Forms.Label
End Class
