' Code-behind for the MeterSetting XAML, which only loads its markup components.
Partial Public Class MeterSetting

#Region "*** コンストラクータ ***"

    Sub New()
        InitializeComponent()
    End Sub

#End Region

End Class
