Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblStateMach1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblStateMach2 = New System.Windows.Forms.Label
        Me.lblStateMach3 = New System.Windows.Forms.Label
        Me.lblStateMach4 = New System.Windows.Forms.Label
        Me.lblStateMach5 = New System.Windows.Forms.Label
        Me.lblStateMach6 = New System.Windows.Forms.Label
        Me.lblStateMach7 = New System.Windows.Forms.Label
        Me.lblStateMach8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.lblProdNameM1 = New System.Windows.Forms.Label
        Me.lblProdNameM2 = New System.Windows.Forms.Label
        Me.lblProdNameM3 = New System.Windows.Forms.Label
        Me.lblProdNameM4 = New System.Windows.Forms.Label
        Me.lblProdNameM5 = New System.Windows.Forms.Label
        Me.lblProdNameM6 = New System.Windows.Forms.Label
        Me.lblProdNameM7 = New System.Windows.Forms.Label
        Me.lblProdNameM8 = New System.Windows.Forms.Label
        Me.lblSerialNoM1 = New System.Windows.Forms.Label
        Me.lblSerialNoM2 = New System.Windows.Forms.Label
        Me.lblSerialNoM3 = New System.Windows.Forms.Label
        Me.lblSerialNoM4 = New System.Windows.Forms.Label
        Me.lblSerialNoM5 = New System.Windows.Forms.Label
        Me.lblSerialNoM6 = New System.Windows.Forms.Label
        Me.lblSerialNoM7 = New System.Windows.Forms.Label
        Me.lblSerialNoM8 = New System.Windows.Forms.Label
        Me.lblSoftVerM1 = New System.Windows.Forms.Label
        Me.lblSoftVerM2 = New System.Windows.Forms.Label
        Me.lblSoftVerM3 = New System.Windows.Forms.Label
        Me.lblSoftVerM4 = New System.Windows.Forms.Label
        Me.lblSoftVerM5 = New System.Windows.Forms.Label
        Me.lblSoftVerM6 = New System.Windows.Forms.Label
        Me.lblSoftVerM7 = New System.Windows.Forms.Label
        Me.lblSoftVerM8 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM1 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM2 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM3 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM4 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM5 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM6 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM7 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM8 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblStateChargeM8 = New System.Windows.Forms.Label
        Me.lblStateChargeM7 = New System.Windows.Forms.Label
        Me.lblStateChargeM6 = New System.Windows.Forms.Label
        Me.lblStateChargeM5 = New System.Windows.Forms.Label
        Me.lblStateChargeM4 = New System.Windows.Forms.Label
        Me.lblStateChargeM3 = New System.Windows.Forms.Label
        Me.lblStateChargeM2 = New System.Windows.Forms.Label
        Me.lblStateChargeM1 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblStateMach9 = New System.Windows.Forms.Label
        Me.lblProdNameM9 = New System.Windows.Forms.Label
        Me.lblSerialNoM9 = New System.Windows.Forms.Label
        Me.lblSoftVerM9 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM9 = New System.Windows.Forms.Label
        Me.lblStateChargeM9 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblStateMach10 = New System.Windows.Forms.Label
        Me.lblProdNameM10 = New System.Windows.Forms.Label
        Me.lblSerialNoM10 = New System.Windows.Forms.Label
        Me.lblSoftVerM10 = New System.Windows.Forms.Label
        Me.lblStateDataRcvM10 = New System.Windows.Forms.Label
        Me.lblStateChargeM10 = New System.Windows.Forms.Label
        Me.pbgDataRcv01 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv02 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv03 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv04 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv05 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv06 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv07 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv08 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv09 = New System.Windows.Forms.ProgressBar
        Me.pbgDataRcv10 = New System.Windows.Forms.ProgressBar
        Me.Label16 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel6 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel7 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel8 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel9 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel10 = New System.Windows.Forms.FlowLayoutPanel
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblMachineNameM01 = New System.Windows.Forms.Label
        Me.lblMachineNameM02 = New System.Windows.Forms.Label
        Me.lblMachineNameM03 = New System.Windows.Forms.Label
        Me.lblMachineNameM04 = New System.Windows.Forms.Label
        Me.lblMachineNameM05 = New System.Windows.Forms.Label
        Me.lblMachineNameM06 = New System.Windows.Forms.Label
        Me.lblMachineNameM07 = New System.Windows.Forms.Label
        Me.lblMachineNameM08 = New System.Windows.Forms.Label
        Me.lblMachineNameM09 = New System.Windows.Forms.Label
        Me.lblMachineNameM10 = New System.Windows.Forms.Label
        Me.lblBtnEndSetting = New System.Windows.Forms.Label
        Me.lblBtnSetting = New System.Windows.Forms.Label
        Me.lblBtnMeasMaster = New System.Windows.Forms.Label
        Me.lblBtnMeasResult = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblByotoName = New System.Windows.Forms.Label
        Me.lblByotoTitle = New System.Windows.Forms.Label
        Me.lblBtnMeterList = New System.Windows.Forms.Label
        Me.FlowLayoutPanel11 = New System.Windows.Forms.FlowLayoutPanel
        Me.MyBtnGetMeterErrorLog = New CALRITIX.MyButton
        Me.lblBtnUnregist = New System.Windows.Forms.Label
        Me.lblBtnOrder = New System.Windows.Forms.Label
        Me.NotifyIcon_Dummy = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.FlowLayoutPanel4.SuspendLayout()
        Me.FlowLayoutPanel5.SuspendLayout()
        Me.FlowLayoutPanel6.SuspendLayout()
        Me.FlowLayoutPanel7.SuspendLayout()
        Me.FlowLayoutPanel8.SuspendLayout()
        Me.FlowLayoutPanel9.SuspendLayout()
        Me.FlowLayoutPanel10.SuspendLayout()
        Me.FlowLayoutPanel11.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(1, 31)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 50)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(1, 1)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 29)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "No."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(90, 1)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 29)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Status"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach1
        '
        Me.lblStateMach1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach1.Location = New System.Drawing.Point(90, 31)
        Me.lblStateMach1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach1.Name = "lblStateMach1"
        Me.lblStateMach1.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach1.TabIndex = 2
        Me.lblStateMach1.Text = "Not connected"
        Me.lblStateMach1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(1, 82)
        Me.Label6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 50)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "2"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(1, 184)
        Me.Label8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 50)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "4"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(1, 235)
        Me.Label9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 50)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "5"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(1, 286)
        Me.Label10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 50)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "6"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label11.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(1, 337)
        Me.Label11.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 50)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "7"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label12.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(1, 388)
        Me.Label12.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 50)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "8"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach2
        '
        Me.lblStateMach2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach2.Location = New System.Drawing.Point(90, 82)
        Me.lblStateMach2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach2.Name = "lblStateMach2"
        Me.lblStateMach2.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach2.TabIndex = 2
        Me.lblStateMach2.Text = "Not connected"
        Me.lblStateMach2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach3
        '
        Me.lblStateMach3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach3.Location = New System.Drawing.Point(90, 133)
        Me.lblStateMach3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach3.Name = "lblStateMach3"
        Me.lblStateMach3.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach3.TabIndex = 2
        Me.lblStateMach3.Text = "Not connected"
        Me.lblStateMach3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach4
        '
        Me.lblStateMach4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach4.Location = New System.Drawing.Point(90, 184)
        Me.lblStateMach4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach4.Name = "lblStateMach4"
        Me.lblStateMach4.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach4.TabIndex = 2
        Me.lblStateMach4.Text = "Not connected"
        Me.lblStateMach4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach5
        '
        Me.lblStateMach5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach5.Location = New System.Drawing.Point(90, 235)
        Me.lblStateMach5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach5.Name = "lblStateMach5"
        Me.lblStateMach5.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach5.TabIndex = 2
        Me.lblStateMach5.Text = "Not connected"
        Me.lblStateMach5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach6
        '
        Me.lblStateMach6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach6.Location = New System.Drawing.Point(90, 286)
        Me.lblStateMach6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach6.Name = "lblStateMach6"
        Me.lblStateMach6.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach6.TabIndex = 2
        Me.lblStateMach6.Text = "Not connected"
        Me.lblStateMach6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach7
        '
        Me.lblStateMach7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach7.Location = New System.Drawing.Point(90, 337)
        Me.lblStateMach7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach7.Name = "lblStateMach7"
        Me.lblStateMach7.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach7.TabIndex = 2
        Me.lblStateMach7.Text = "Not connected"
        Me.lblStateMach7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach8
        '
        Me.lblStateMach8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach8.Location = New System.Drawing.Point(90, 388)
        Me.lblStateMach8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach8.Name = "lblStateMach8"
        Me.lblStateMach8.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach8.TabIndex = 2
        Me.lblStateMach8.Text = "Not connected"
        Me.lblStateMach8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(1, 133)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 50)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "3"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(213, 1)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 29)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Product code"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label21.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.Location = New System.Drawing.Point(343, 1)
        Me.Label21.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(184, 29)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Serial number"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label22.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(528, 1)
        Me.Label22.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(97, 29)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = "Version"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM1
        '
        Me.lblProdNameM1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM1.Location = New System.Drawing.Point(213, 31)
        Me.lblProdNameM1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM1.Name = "lblProdNameM1"
        Me.lblProdNameM1.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM1.TabIndex = 2
        Me.lblProdNameM1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM2
        '
        Me.lblProdNameM2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM2.Location = New System.Drawing.Point(213, 82)
        Me.lblProdNameM2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM2.Name = "lblProdNameM2"
        Me.lblProdNameM2.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM2.TabIndex = 2
        Me.lblProdNameM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM3
        '
        Me.lblProdNameM3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM3.Location = New System.Drawing.Point(213, 133)
        Me.lblProdNameM3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM3.Name = "lblProdNameM3"
        Me.lblProdNameM3.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM3.TabIndex = 2
        Me.lblProdNameM3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM4
        '
        Me.lblProdNameM4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM4.Location = New System.Drawing.Point(213, 184)
        Me.lblProdNameM4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM4.Name = "lblProdNameM4"
        Me.lblProdNameM4.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM4.TabIndex = 2
        Me.lblProdNameM4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM5
        '
        Me.lblProdNameM5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM5.Location = New System.Drawing.Point(213, 235)
        Me.lblProdNameM5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM5.Name = "lblProdNameM5"
        Me.lblProdNameM5.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM5.TabIndex = 2
        Me.lblProdNameM5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM6
        '
        Me.lblProdNameM6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM6.Location = New System.Drawing.Point(213, 286)
        Me.lblProdNameM6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM6.Name = "lblProdNameM6"
        Me.lblProdNameM6.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM6.TabIndex = 2
        Me.lblProdNameM6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM7
        '
        Me.lblProdNameM7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM7.Location = New System.Drawing.Point(213, 337)
        Me.lblProdNameM7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM7.Name = "lblProdNameM7"
        Me.lblProdNameM7.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM7.TabIndex = 2
        Me.lblProdNameM7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM8
        '
        Me.lblProdNameM8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM8.Location = New System.Drawing.Point(213, 388)
        Me.lblProdNameM8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM8.Name = "lblProdNameM8"
        Me.lblProdNameM8.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM8.TabIndex = 2
        Me.lblProdNameM8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM1
        '
        Me.lblSerialNoM1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM1.Location = New System.Drawing.Point(343, 31)
        Me.lblSerialNoM1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM1.Name = "lblSerialNoM1"
        Me.lblSerialNoM1.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM1.TabIndex = 2
        Me.lblSerialNoM1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM2
        '
        Me.lblSerialNoM2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM2.Location = New System.Drawing.Point(343, 82)
        Me.lblSerialNoM2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM2.Name = "lblSerialNoM2"
        Me.lblSerialNoM2.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM2.TabIndex = 2
        Me.lblSerialNoM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM3
        '
        Me.lblSerialNoM3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM3.Location = New System.Drawing.Point(343, 133)
        Me.lblSerialNoM3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM3.Name = "lblSerialNoM3"
        Me.lblSerialNoM3.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM3.TabIndex = 2
        Me.lblSerialNoM3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM4
        '
        Me.lblSerialNoM4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM4.Location = New System.Drawing.Point(343, 184)
        Me.lblSerialNoM4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM4.Name = "lblSerialNoM4"
        Me.lblSerialNoM4.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM4.TabIndex = 2
        Me.lblSerialNoM4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM5
        '
        Me.lblSerialNoM5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM5.Location = New System.Drawing.Point(343, 235)
        Me.lblSerialNoM5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM5.Name = "lblSerialNoM5"
        Me.lblSerialNoM5.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM5.TabIndex = 2
        Me.lblSerialNoM5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM6
        '
        Me.lblSerialNoM6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM6.Location = New System.Drawing.Point(343, 286)
        Me.lblSerialNoM6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM6.Name = "lblSerialNoM6"
        Me.lblSerialNoM6.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM6.TabIndex = 2
        Me.lblSerialNoM6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM7
        '
        Me.lblSerialNoM7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM7.Location = New System.Drawing.Point(343, 337)
        Me.lblSerialNoM7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM7.Name = "lblSerialNoM7"
        Me.lblSerialNoM7.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM7.TabIndex = 2
        Me.lblSerialNoM7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM8
        '
        Me.lblSerialNoM8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM8.Location = New System.Drawing.Point(343, 388)
        Me.lblSerialNoM8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM8.Name = "lblSerialNoM8"
        Me.lblSerialNoM8.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM8.TabIndex = 2
        Me.lblSerialNoM8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM1
        '
        Me.lblSoftVerM1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM1.Location = New System.Drawing.Point(528, 31)
        Me.lblSoftVerM1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM1.Name = "lblSoftVerM1"
        Me.lblSoftVerM1.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM1.TabIndex = 2
        Me.lblSoftVerM1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM2
        '
        Me.lblSoftVerM2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM2.Location = New System.Drawing.Point(528, 82)
        Me.lblSoftVerM2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM2.Name = "lblSoftVerM2"
        Me.lblSoftVerM2.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM2.TabIndex = 2
        Me.lblSoftVerM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM3
        '
        Me.lblSoftVerM3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM3.Location = New System.Drawing.Point(528, 133)
        Me.lblSoftVerM3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM3.Name = "lblSoftVerM3"
        Me.lblSoftVerM3.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM3.TabIndex = 2
        Me.lblSoftVerM3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM4
        '
        Me.lblSoftVerM4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM4.Location = New System.Drawing.Point(528, 184)
        Me.lblSoftVerM4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM4.Name = "lblSoftVerM4"
        Me.lblSoftVerM4.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM4.TabIndex = 2
        Me.lblSoftVerM4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM5
        '
        Me.lblSoftVerM5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM5.Location = New System.Drawing.Point(528, 235)
        Me.lblSoftVerM5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM5.Name = "lblSoftVerM5"
        Me.lblSoftVerM5.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM5.TabIndex = 2
        Me.lblSoftVerM5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM6
        '
        Me.lblSoftVerM6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM6.Location = New System.Drawing.Point(528, 286)
        Me.lblSoftVerM6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM6.Name = "lblSoftVerM6"
        Me.lblSoftVerM6.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM6.TabIndex = 2
        Me.lblSoftVerM6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM7
        '
        Me.lblSoftVerM7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM7.Location = New System.Drawing.Point(528, 337)
        Me.lblSoftVerM7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM7.Name = "lblSoftVerM7"
        Me.lblSoftVerM7.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM7.TabIndex = 2
        Me.lblSoftVerM7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM8
        '
        Me.lblSoftVerM8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM8.Location = New System.Drawing.Point(528, 388)
        Me.lblSoftVerM8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM8.Name = "lblSoftVerM8"
        Me.lblSoftVerM8.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM8.TabIndex = 2
        Me.lblSoftVerM8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(817, 1)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(166, 29)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Communication status"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM1
        '
        Me.lblStateDataRcvM1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM1.Location = New System.Drawing.Point(817, 31)
        Me.lblStateDataRcvM1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM1.Name = "lblStateDataRcvM1"
        Me.lblStateDataRcvM1.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM1.TabIndex = 2
        Me.lblStateDataRcvM1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM2
        '
        Me.lblStateDataRcvM2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM2.Location = New System.Drawing.Point(817, 82)
        Me.lblStateDataRcvM2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM2.Name = "lblStateDataRcvM2"
        Me.lblStateDataRcvM2.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM2.TabIndex = 2
        Me.lblStateDataRcvM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM3
        '
        Me.lblStateDataRcvM3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM3.Location = New System.Drawing.Point(817, 133)
        Me.lblStateDataRcvM3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM3.Name = "lblStateDataRcvM3"
        Me.lblStateDataRcvM3.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM3.TabIndex = 2
        Me.lblStateDataRcvM3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM4
        '
        Me.lblStateDataRcvM4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM4.Location = New System.Drawing.Point(817, 184)
        Me.lblStateDataRcvM4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM4.Name = "lblStateDataRcvM4"
        Me.lblStateDataRcvM4.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM4.TabIndex = 2
        Me.lblStateDataRcvM4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM5
        '
        Me.lblStateDataRcvM5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM5.Location = New System.Drawing.Point(817, 235)
        Me.lblStateDataRcvM5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM5.Name = "lblStateDataRcvM5"
        Me.lblStateDataRcvM5.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM5.TabIndex = 2
        Me.lblStateDataRcvM5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM6
        '
        Me.lblStateDataRcvM6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM6.Location = New System.Drawing.Point(817, 286)
        Me.lblStateDataRcvM6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM6.Name = "lblStateDataRcvM6"
        Me.lblStateDataRcvM6.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM6.TabIndex = 2
        Me.lblStateDataRcvM6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM7
        '
        Me.lblStateDataRcvM7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM7.Location = New System.Drawing.Point(817, 337)
        Me.lblStateDataRcvM7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM7.Name = "lblStateDataRcvM7"
        Me.lblStateDataRcvM7.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM7.TabIndex = 2
        Me.lblStateDataRcvM7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM8
        '
        Me.lblStateDataRcvM8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM8.Location = New System.Drawing.Point(817, 388)
        Me.lblStateDataRcvM8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM8.Name = "lblStateDataRcvM8"
        Me.lblStateDataRcvM8.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM8.TabIndex = 2
        Me.lblStateDataRcvM8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label13.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(1123, 1)
        Me.Label13.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(116, 29)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Charge status"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM8
        '
        Me.lblStateChargeM8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM8.Location = New System.Drawing.Point(1123, 388)
        Me.lblStateChargeM8.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM8.Name = "lblStateChargeM8"
        Me.lblStateChargeM8.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM8.TabIndex = 2
        Me.lblStateChargeM8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM7
        '
        Me.lblStateChargeM7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM7.Location = New System.Drawing.Point(1123, 337)
        Me.lblStateChargeM7.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM7.Name = "lblStateChargeM7"
        Me.lblStateChargeM7.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM7.TabIndex = 2
        Me.lblStateChargeM7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM6
        '
        Me.lblStateChargeM6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM6.Location = New System.Drawing.Point(1123, 286)
        Me.lblStateChargeM6.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM6.Name = "lblStateChargeM6"
        Me.lblStateChargeM6.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM6.TabIndex = 2
        Me.lblStateChargeM6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM5
        '
        Me.lblStateChargeM5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM5.Location = New System.Drawing.Point(1123, 235)
        Me.lblStateChargeM5.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM5.Name = "lblStateChargeM5"
        Me.lblStateChargeM5.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM5.TabIndex = 2
        Me.lblStateChargeM5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM4
        '
        Me.lblStateChargeM4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM4.Location = New System.Drawing.Point(1123, 184)
        Me.lblStateChargeM4.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM4.Name = "lblStateChargeM4"
        Me.lblStateChargeM4.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM4.TabIndex = 2
        Me.lblStateChargeM4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM3
        '
        Me.lblStateChargeM3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM3.Location = New System.Drawing.Point(1123, 133)
        Me.lblStateChargeM3.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM3.Name = "lblStateChargeM3"
        Me.lblStateChargeM3.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM3.TabIndex = 2
        Me.lblStateChargeM3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM2
        '
        Me.lblStateChargeM2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM2.Location = New System.Drawing.Point(1123, 82)
        Me.lblStateChargeM2.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM2.Name = "lblStateChargeM2"
        Me.lblStateChargeM2.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM2.TabIndex = 2
        Me.lblStateChargeM2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM1
        '
        Me.lblStateChargeM1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM1.Location = New System.Drawing.Point(1123, 31)
        Me.lblStateChargeM1.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM1.Name = "lblStateChargeM1"
        Me.lblStateChargeM1.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM1.TabIndex = 2
        Me.lblStateChargeM1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label14.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(1, 439)
        Me.Label14.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 50)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "9"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach9
        '
        Me.lblStateMach9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach9.Location = New System.Drawing.Point(90, 439)
        Me.lblStateMach9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateMach9.Name = "lblStateMach9"
        Me.lblStateMach9.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach9.TabIndex = 2
        Me.lblStateMach9.Text = "Not connected"
        Me.lblStateMach9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM9
        '
        Me.lblProdNameM9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM9.Location = New System.Drawing.Point(213, 439)
        Me.lblProdNameM9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblProdNameM9.Name = "lblProdNameM9"
        Me.lblProdNameM9.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM9.TabIndex = 2
        Me.lblProdNameM9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM9
        '
        Me.lblSerialNoM9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM9.Location = New System.Drawing.Point(343, 439)
        Me.lblSerialNoM9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSerialNoM9.Name = "lblSerialNoM9"
        Me.lblSerialNoM9.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM9.TabIndex = 2
        Me.lblSerialNoM9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM9
        '
        Me.lblSoftVerM9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM9.Location = New System.Drawing.Point(528, 439)
        Me.lblSoftVerM9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblSoftVerM9.Name = "lblSoftVerM9"
        Me.lblSoftVerM9.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM9.TabIndex = 2
        Me.lblSoftVerM9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM9
        '
        Me.lblStateDataRcvM9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM9.Location = New System.Drawing.Point(817, 439)
        Me.lblStateDataRcvM9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblStateDataRcvM9.Name = "lblStateDataRcvM9"
        Me.lblStateDataRcvM9.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM9.TabIndex = 2
        Me.lblStateDataRcvM9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM9
        '
        Me.lblStateChargeM9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM9.Location = New System.Drawing.Point(1123, 439)
        Me.lblStateChargeM9.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.lblStateChargeM9.Name = "lblStateChargeM9"
        Me.lblStateChargeM9.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM9.TabIndex = 2
        Me.lblStateChargeM9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label15.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(1, 490)
        Me.Label15.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 50)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "10"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateMach10
        '
        Me.lblStateMach10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateMach10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateMach10.Location = New System.Drawing.Point(90, 490)
        Me.lblStateMach10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblStateMach10.Name = "lblStateMach10"
        Me.lblStateMach10.Size = New System.Drawing.Size(122, 50)
        Me.lblStateMach10.TabIndex = 2
        Me.lblStateMach10.Text = "Not connected"
        Me.lblStateMach10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProdNameM10
        '
        Me.lblProdNameM10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblProdNameM10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProdNameM10.Location = New System.Drawing.Point(213, 490)
        Me.lblProdNameM10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblProdNameM10.Name = "lblProdNameM10"
        Me.lblProdNameM10.Size = New System.Drawing.Size(129, 50)
        Me.lblProdNameM10.TabIndex = 2
        Me.lblProdNameM10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSerialNoM10
        '
        Me.lblSerialNoM10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSerialNoM10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSerialNoM10.Location = New System.Drawing.Point(343, 490)
        Me.lblSerialNoM10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblSerialNoM10.Name = "lblSerialNoM10"
        Me.lblSerialNoM10.Size = New System.Drawing.Size(184, 50)
        Me.lblSerialNoM10.TabIndex = 2
        Me.lblSerialNoM10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoftVerM10
        '
        Me.lblSoftVerM10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSoftVerM10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSoftVerM10.Location = New System.Drawing.Point(528, 490)
        Me.lblSoftVerM10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblSoftVerM10.Name = "lblSoftVerM10"
        Me.lblSoftVerM10.Size = New System.Drawing.Size(97, 50)
        Me.lblSoftVerM10.TabIndex = 2
        Me.lblSoftVerM10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateDataRcvM10
        '
        Me.lblStateDataRcvM10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateDataRcvM10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateDataRcvM10.Location = New System.Drawing.Point(817, 490)
        Me.lblStateDataRcvM10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblStateDataRcvM10.Name = "lblStateDataRcvM10"
        Me.lblStateDataRcvM10.Size = New System.Drawing.Size(166, 50)
        Me.lblStateDataRcvM10.TabIndex = 2
        Me.lblStateDataRcvM10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStateChargeM10
        '
        Me.lblStateChargeM10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStateChargeM10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStateChargeM10.Location = New System.Drawing.Point(1123, 490)
        Me.lblStateChargeM10.Margin = New System.Windows.Forms.Padding(1)
        Me.lblStateChargeM10.Name = "lblStateChargeM10"
        Me.lblStateChargeM10.Size = New System.Drawing.Size(116, 50)
        Me.lblStateChargeM10.TabIndex = 2
        Me.lblStateChargeM10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbgDataRcv01
        '
        Me.pbgDataRcv01.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv01.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv01.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv01.Name = "pbgDataRcv01"
        Me.pbgDataRcv01.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv01.TabIndex = 5
        '
        'pbgDataRcv02
        '
        Me.pbgDataRcv02.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv02.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv02.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv02.Name = "pbgDataRcv02"
        Me.pbgDataRcv02.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv02.TabIndex = 5
        '
        'pbgDataRcv03
        '
        Me.pbgDataRcv03.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv03.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv03.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv03.Name = "pbgDataRcv03"
        Me.pbgDataRcv03.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv03.TabIndex = 5
        '
        'pbgDataRcv04
        '
        Me.pbgDataRcv04.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv04.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv04.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv04.Name = "pbgDataRcv04"
        Me.pbgDataRcv04.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv04.TabIndex = 5
        '
        'pbgDataRcv05
        '
        Me.pbgDataRcv05.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv05.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv05.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv05.Name = "pbgDataRcv05"
        Me.pbgDataRcv05.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv05.TabIndex = 5
        '
        'pbgDataRcv06
        '
        Me.pbgDataRcv06.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv06.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv06.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv06.Name = "pbgDataRcv06"
        Me.pbgDataRcv06.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv06.TabIndex = 5
        '
        'pbgDataRcv07
        '
        Me.pbgDataRcv07.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv07.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv07.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv07.Name = "pbgDataRcv07"
        Me.pbgDataRcv07.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv07.TabIndex = 5
        '
        'pbgDataRcv08
        '
        Me.pbgDataRcv08.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv08.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv08.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv08.Name = "pbgDataRcv08"
        Me.pbgDataRcv08.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv08.TabIndex = 5
        '
        'pbgDataRcv09
        '
        Me.pbgDataRcv09.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv09.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv09.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv09.Name = "pbgDataRcv09"
        Me.pbgDataRcv09.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv09.TabIndex = 5
        '
        'pbgDataRcv10
        '
        Me.pbgDataRcv10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pbgDataRcv10.Location = New System.Drawing.Point(6, 5)
        Me.pbgDataRcv10.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.pbgDataRcv10.Name = "pbgDataRcv10"
        Me.pbgDataRcv10.Size = New System.Drawing.Size(126, 39)
        Me.pbgDataRcv10.TabIndex = 5
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label16.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(984, 1)
        Me.Label16.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(138, 29)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Progress"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel1.ColumnCount = 9
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 7, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM10, 8, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label21, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label22, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM10, 6, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM9, 8, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM10, 4, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM10, 3, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM10, 2, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach10, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM8, 8, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label15, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM9, 6, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label16, 7, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM9, 4, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM9, 3, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM8, 6, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM9, 2, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach9, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM8, 4, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label14, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM1, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM1, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM8, 3, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM1, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM1, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM8, 2, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM1, 8, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach8, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM2, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM2, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM2, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM2, 6, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM7, 8, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM2, 8, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM7, 6, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM7, 4, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM7, 3, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM7, 2, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach7, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach3, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM3, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM3, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM3, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM3, 6, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM3, 8, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM6, 8, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach4, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM4, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM6, 6, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM6, 4, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM6, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM6, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach6, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM4, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM4, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM4, 6, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM4, 8, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateMach5, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProdNameM5, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateChargeM5, 8, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSerialNoM5, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSoftVerM5, 4, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStateDataRcvM5, 6, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel2, 7, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel3, 7, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel4, 7, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel5, 7, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel6, 7, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel7, 7, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel8, 7, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel9, 7, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel10, 7, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label13, 8, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label17, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM01, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM02, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM03, 5, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM04, 5, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM05, 5, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM06, 5, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM07, 5, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM08, 5, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM09, 5, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMachineNameM10, 5, 10)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(MEvtEndDBAccNG, 68)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = MEvtEndDBAccOK
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1240, 541)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel1.Controls.Add(Me.pbgDataRcv01)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(984, 31)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel1.TabIndex = 6
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel2.Controls.Add(Me.pbgDataRcv02)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(984, 82)
        Me.FlowLayoutPanel2.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel2.TabIndex = 6
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel3.Controls.Add(Me.pbgDataRcv03)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(984, 133)
        Me.FlowLayoutPanel3.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel3.TabIndex = 6
        '
        'FlowLayoutPanel4
        '
        Me.FlowLayoutPanel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel4.Controls.Add(Me.pbgDataRcv04)
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(984, 184)
        Me.FlowLayoutPanel4.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel4.TabIndex = 6
        '
        'FlowLayoutPanel5
        '
        Me.FlowLayoutPanel5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel5.Controls.Add(Me.pbgDataRcv05)
        Me.FlowLayoutPanel5.Location = New System.Drawing.Point(984, 235)
        Me.FlowLayoutPanel5.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
        Me.FlowLayoutPanel5.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel5.TabIndex = 6
        '
        'FlowLayoutPanel6
        '
        Me.FlowLayoutPanel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel6.Controls.Add(Me.pbgDataRcv06)
        Me.FlowLayoutPanel6.Location = New System.Drawing.Point(984, 286)
        Me.FlowLayoutPanel6.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel6.Name = "FlowLayoutPanel6"
        Me.FlowLayoutPanel6.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel6.TabIndex = 6
        '
        'FlowLayoutPanel7
        '
        Me.FlowLayoutPanel7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel7.Controls.Add(Me.pbgDataRcv07)
        Me.FlowLayoutPanel7.Location = New System.Drawing.Point(984, 337)
        Me.FlowLayoutPanel7.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel7.Name = "FlowLayoutPanel7"
        Me.FlowLayoutPanel7.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel7.TabIndex = 6
        '
        'FlowLayoutPanel8
        '
        Me.FlowLayoutPanel8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel8.Controls.Add(Me.pbgDataRcv08)
        Me.FlowLayoutPanel8.Location = New System.Drawing.Point(984, 388)
        Me.FlowLayoutPanel8.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel8.Name = "FlowLayoutPanel8"
        Me.FlowLayoutPanel8.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel8.TabIndex = 6
        '
        'FlowLayoutPanel9
        '
        Me.FlowLayoutPanel9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel9.Controls.Add(Me.pbgDataRcv09)
        Me.FlowLayoutPanel9.Location = New System.Drawing.Point(984, 439)
        Me.FlowLayoutPanel9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.FlowLayoutPanel9.Name = "FlowLayoutPanel9"
        Me.FlowLayoutPanel9.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel9.TabIndex = 6
        '
        'FlowLayoutPanel10
        '
        Me.FlowLayoutPanel10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FlowLayoutPanel10.Controls.Add(Me.pbgDataRcv10)
        Me.FlowLayoutPanel10.Location = New System.Drawing.Point(984, 490)
        Me.FlowLayoutPanel10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.FlowLayoutPanel10.Name = "FlowLayoutPanel10"
        Me.FlowLayoutPanel10.Size = New System.Drawing.Size(138, 50)
        Me.FlowLayoutPanel10.TabIndex = 6
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label17.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(626, 1)
        Me.Label17.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(190, 29)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Meter name"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM01
        '
        Me.lblMachineNameM01.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM01.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM01.Location = New System.Drawing.Point(626, 31)
        Me.lblMachineNameM01.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM01.Name = "lblMachineNameM01"
        Me.lblMachineNameM01.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM01.TabIndex = 2
        Me.lblMachineNameM01.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM02
        '
        Me.lblMachineNameM02.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM02.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM02.Location = New System.Drawing.Point(626, 82)
        Me.lblMachineNameM02.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM02.Name = "lblMachineNameM02"
        Me.lblMachineNameM02.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM02.TabIndex = 2
        Me.lblMachineNameM02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM03
        '
        Me.lblMachineNameM03.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM03.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM03.Location = New System.Drawing.Point(626, 133)
        Me.lblMachineNameM03.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM03.Name = "lblMachineNameM03"
        Me.lblMachineNameM03.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM03.TabIndex = 2
        Me.lblMachineNameM03.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM04
        '
        Me.lblMachineNameM04.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM04.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM04.Location = New System.Drawing.Point(626, 184)
        Me.lblMachineNameM04.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM04.Name = "lblMachineNameM04"
        Me.lblMachineNameM04.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM04.TabIndex = 2
        Me.lblMachineNameM04.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM05
        '
        Me.lblMachineNameM05.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM05.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM05.Location = New System.Drawing.Point(626, 235)
        Me.lblMachineNameM05.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM05.Name = "lblMachineNameM05"
        Me.lblMachineNameM05.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM05.TabIndex = 2
        Me.lblMachineNameM05.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM06
        '
        Me.lblMachineNameM06.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM06.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM06.Location = New System.Drawing.Point(626, 286)
        Me.lblMachineNameM06.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM06.Name = "lblMachineNameM06"
        Me.lblMachineNameM06.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM06.TabIndex = 2
        Me.lblMachineNameM06.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM07
        '
        Me.lblMachineNameM07.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM07.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM07.Location = New System.Drawing.Point(626, 337)
        Me.lblMachineNameM07.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM07.Name = "lblMachineNameM07"
        Me.lblMachineNameM07.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM07.TabIndex = 2
        Me.lblMachineNameM07.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM08
        '
        Me.lblMachineNameM08.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM08.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM08.Location = New System.Drawing.Point(626, 388)
        Me.lblMachineNameM08.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM08.Name = "lblMachineNameM08"
        Me.lblMachineNameM08.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM08.TabIndex = 2
        Me.lblMachineNameM08.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM09
        '
        Me.lblMachineNameM09.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM09.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM09.Location = New System.Drawing.Point(626, 439)
        Me.lblMachineNameM09.Margin = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.lblMachineNameM09.Name = "lblMachineNameM09"
        Me.lblMachineNameM09.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM09.TabIndex = 2
        Me.lblMachineNameM09.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMachineNameM10
        '
        Me.lblMachineNameM10.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMachineNameM10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMachineNameM10.Location = New System.Drawing.Point(626, 490)
        Me.lblMachineNameM10.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblMachineNameM10.Name = "lblMachineNameM10"
        Me.lblMachineNameM10.Size = New System.Drawing.Size(190, 50)
        Me.lblMachineNameM10.TabIndex = 2
        Me.lblMachineNameM10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnEndSetting
        '
        Me.lblBtnEndSetting.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnEndSetting.ForeColor = System.Drawing.Color.White
        Me.lblBtnEndSetting.Image = My.Resources.Resources.btnNormal
        Me.lblBtnEndSetting.Location = New System.Drawing.Point(1001, 3)
        Me.lblBtnEndSetting.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnEndSetting.Name = "lblBtnEndSetting"
        Me.lblBtnEndSetting.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnEndSetting.TabIndex = 7
        Me.lblBtnEndSetting.Text = "Close"
        Me.lblBtnEndSetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnSetting
        '
        Me.lblBtnSetting.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnSetting.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnSetting.ForeColor = System.Drawing.Color.White
        Me.lblBtnSetting.Image = My.Resources.Resources.btnNormal
        Me.lblBtnSetting.Location = New System.Drawing.Point(865, 3)
        Me.lblBtnSetting.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnSetting.Name = "lblBtnSetting"
        Me.lblBtnSetting.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnSetting.TabIndex = 6
        Me.lblBtnSetting.Text = "Settings"
        Me.lblBtnSetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnMeasMaster
        '
        Me.lblBtnMeasMaster.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnMeasMaster.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnMeasMaster.ForeColor = System.Drawing.Color.White
        Me.lblBtnMeasMaster.Image = My.Resources.Resources.btnNormal
        Me.lblBtnMeasMaster.Location = New System.Drawing.Point(457, 3)
        Me.lblBtnMeasMaster.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnMeasMaster.Name = "lblBtnMeasMaster"
        Me.lblBtnMeasMaster.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnMeasMaster.TabIndex = 3
        Me.lblBtnMeasMaster.Text = "HCP list"
        Me.lblBtnMeasMaster.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnMeasResult
        '
        Me.lblBtnMeasResult.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnMeasResult.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnMeasResult.ForeColor = System.Drawing.Color.White
        Me.lblBtnMeasResult.Image = My.Resources.Resources.btnNormal
        Me.lblBtnMeasResult.Location = New System.Drawing.Point(321, 3)
        Me.lblBtnMeasResult.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnMeasResult.Name = "lblBtnMeasResult"
        Me.lblBtnMeasResult.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnMeasResult.TabIndex = 2
        Me.lblBtnMeasResult.Text = "Blood glucose " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "data list"
        Me.lblBtnMeasResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Black
        Me.btnClose.Location = New System.Drawing.Point(0, -60)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(83, 26)
        Me.btnClose.TabIndex = 31
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblByotoName
        '
        Me.lblByotoName.AutoSize = True
        Me.lblByotoName.Font = New System.Drawing.Font("メイリオ", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblByotoName.ForeColor = System.Drawing.Color.White
        Me.lblByotoName.Location = New System.Drawing.Point(63, 25)
        Me.lblByotoName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblByotoName.Name = "lblByotoName"
        Me.lblByotoName.Size = New System.Drawing.Size(31, 23)
        Me.lblByotoName.TabIndex = 33
        Me.lblByotoName.Text = "---"
        Me.lblByotoName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblByotoTitle
        '
        Me.lblByotoTitle.AutoSize = True
        Me.lblByotoTitle.Font = New System.Drawing.Font("メイリオ", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblByotoTitle.ForeColor = System.Drawing.Color.White
        Me.lblByotoTitle.Location = New System.Drawing.Point(13, 25)
        Me.lblByotoTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lblByotoTitle.Name = "lblByotoTitle"
        Me.lblByotoTitle.Size = New System.Drawing.Size(57, 23)
        Me.lblByotoTitle.TabIndex = 32
        Me.lblByotoTitle.Text = "Ward:"
        Me.lblByotoTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBtnMeterList
        '
        Me.lblBtnMeterList.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnMeterList.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnMeterList.ForeColor = System.Drawing.Color.White
        Me.lblBtnMeterList.Image = My.Resources.Resources.btnNormal
        Me.lblBtnMeterList.Location = New System.Drawing.Point(593, 3)
        Me.lblBtnMeterList.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnMeterList.Name = "lblBtnMeterList"
        Me.lblBtnMeterList.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnMeterList.TabIndex = 4
        Me.lblBtnMeterList.Text = "Meter list"
        Me.lblBtnMeterList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FlowLayoutPanel11
        '
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnEndSetting)
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnSetting)
        Me.FlowLayoutPanel11.Controls.Add(Me.MyBtnGetMeterErrorLog)
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnMeterList)
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnMeasMaster)
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnMeasResult)
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnUnregist)
        Me.FlowLayoutPanel11.Controls.Add(Me.lblBtnOrder)
        Me.FlowLayoutPanel11.Location = New System.Drawing.Point(127, 15)
        Me.FlowLayoutPanel11.Name = "FlowLayoutPanel11"
        Me.FlowLayoutPanel11.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.FlowLayoutPanel11.Size = New System.Drawing.Size(1127, 49)
        Me.FlowLayoutPanel11.TabIndex = 36
        '
        'MyBtnGetMeterErrorLog
        '
        Me.MyBtnGetMeterErrorLog.ButtonName = "Meter error log"
        Me.MyBtnGetMeterErrorLog.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MyBtnGetMeterErrorLog.Location = New System.Drawing.Point(729, 3)
        Me.MyBtnGetMeterErrorLog.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.MyBtnGetMeterErrorLog.Name = "MyBtnGetMeterErrorLog"
        Me.MyBtnGetMeterErrorLog.Size = New System.Drawing.Size(123, 38)
        Me.MyBtnGetMeterErrorLog.TabIndex = 5
        '
        'lblBtnUnregist
        '
        Me.lblBtnUnregist.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnUnregist.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnUnregist.ForeColor = System.Drawing.Color.White
        Me.lblBtnUnregist.Image = My.Resources.Resources.btnNormal
        Me.lblBtnUnregist.Location = New System.Drawing.Point(185, 3)
        Me.lblBtnUnregist.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnUnregist.Name = "lblBtnUnregist"
        Me.lblBtnUnregist.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnUnregist.TabIndex = 1
        Me.lblBtnUnregist.Text = "List of non-registered data"
        Me.lblBtnUnregist.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBtnOrder
        '
        Me.lblBtnOrder.BackColor = System.Drawing.Color.Transparent
        Me.lblBtnOrder.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBtnOrder.ForeColor = System.Drawing.Color.White
        Me.lblBtnOrder.Image = My.Resources.Resources.btnNormal
        Me.lblBtnOrder.Location = New System.Drawing.Point(49, 3)
        Me.lblBtnOrder.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.lblBtnOrder.Name = "lblBtnOrder"
        Me.lblBtnOrder.Size = New System.Drawing.Size(123, 38)
        Me.lblBtnOrder.TabIndex = 0
        Me.lblBtnOrder.Text = "List of request data"
        Me.lblBtnOrder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NotifyIcon_Dummy
        '
        Me.NotifyIcon_Dummy.Icon = CType(resources.GetObject("NotifyIcon_Dummy.Icon"), System.Drawing.Icon)
        Me.NotifyIcon_Dummy.Text = "NotifyIcon_Dummy"
        '
        'lblDisplay
        '
        Me.lblDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDisplay.Font = New System.Drawing.Font("メイリオ", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDisplay.ForeColor = System.Drawing.Color.White
        Me.lblDisplay.Location = New System.Drawing.Point(0, 0)
        Me.lblDisplay.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(1264, 15)
        Me.lblDisplay.TabIndex = 37
        Me.lblDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DimGray
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(1264, 681)
        Me.Controls.Add(Me.lblByotoName)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.FlowLayoutPanel11)
        Me.Controls.Add(Me.lblByotoTitle)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = CLASS_NAME
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meter ID list"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel5.ResumeLayout(False)
        Me.FlowLayoutPanel6.ResumeLayout(False)
        Me.FlowLayoutPanel7.ResumeLayout(False)
        Me.FlowLayoutPanel8.ResumeLayout(False)
        Me.FlowLayoutPanel9.ResumeLayout(False)
        Me.FlowLayoutPanel10.ResumeLayout(False)
        Me.FlowLayoutPanel11.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
