Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    Friend WithEvents lblStateMach1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach2 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach3 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach4 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach5 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach6 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach7 As System.Windows.Forms.Label
    Friend WithEvents lblStateMach8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM1 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM2 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM3 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM4 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM5 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM6 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM7 As System.Windows.Forms.Label
    Friend WithEvents lblProdNameM8 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM1 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM2 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM3 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM4 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM5 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM6 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM7 As System.Windows.Forms.Label
    Friend WithEvents lblSerialNoM8 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM1 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM2 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM3 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM4 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM5 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM6 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM7 As System.Windows.Forms.Label
    Friend WithEvents lblSoftVerM8 As System.Windows.Forms.Label

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM1 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM2 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM3 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM4 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM5 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM6 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM7 As System.Windows.Forms.Label
    Friend WithEvents lblStateDataRcvM8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM8 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM7 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM6 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM5 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM4 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM3 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM2 As System.Windows.Forms.Label
    Friend WithEvents lblStateChargeM1 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label

    Friend WithEvents lblStateMach9 As System.Windows.Forms.Label

    Friend WithEvents lblProdNameM9 As System.Windows.Forms.Label

    Friend WithEvents lblSerialNoM9 As System.Windows.Forms.Label

    Friend WithEvents lblSoftVerM9 As System.Windows.Forms.Label

    Friend WithEvents lblStateDataRcvM9 As System.Windows.Forms.Label

    Friend WithEvents lblStateChargeM9 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label

    Friend WithEvents lblStateMach10 As System.Windows.Forms.Label

    Friend WithEvents lblProdNameM10 As System.Windows.Forms.Label

    Friend WithEvents lblSerialNoM10 As System.Windows.Forms.Label

    Friend WithEvents lblSoftVerM10 As System.Windows.Forms.Label

    Friend WithEvents lblStateDataRcvM10 As System.Windows.Forms.Label

    Friend WithEvents lblStateChargeM10 As System.Windows.Forms.Label

    Friend WithEvents pbgDataRcv01 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv02 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv03 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv04 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv05 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv06 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv07 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv08 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv09 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbgDataRcv10 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblBtnEndSetting As System.Windows.Forms.Label
    Friend WithEvents lblBtnSetting As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel

End Class
