Namespace Common
    ''' <summary>
    ''' メッセージボックス表示クラス
    ''' </summary>
    ''' <remarks>
    ''' The one copy for QC (WinForms) and the WPF parts POCTMng and TimezonePatternRegist, which link
    ''' this file; all of them show the Windows Forms message box. The WinForms screens pass their
    ''' owner (or Nothing), the WPF ones give the message only.
    ''' </remarks>
    Partial Public Class MSGB

        ''' <summary>
        ''' エラーメッセージを表示する
        ''' </summary>
        ''' <param name="prmMessage">メッセージ</param>
        ''' <param name="prmOwner">親画面(Nothingの場合は親なし)</param>
        Public Shared Sub ShowErrorMSGBox(ByVal prmMessage As String, Optional ByVal prmOwner As System.Windows.Forms.IWin32Window = Nothing)
            System.Windows.Forms.MessageBox.Show(prmOwner, prmMessage, System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Sub

        ''' <summary>
        ''' 情報メッセージを表示する
        ''' </summary>
        Public Shared Sub ShowInfoMSGBox(ByVal prmMessage As String, Optional ByVal prmOwner As System.Windows.Forms.IWin32Window = Nothing)
            System.Windows.Forms.MessageBox.Show(prmOwner, prmMessage, System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' 警告メッセージを表示する
        ''' </summary>
        Public Shared Sub ShowWarningMSGBox(ByVal prmMessage As String, Optional ByVal prmOwner As System.Windows.Forms.IWin32Window = Nothing)
            System.Windows.Forms.MessageBox.Show(prmOwner, prmMessage, System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End Sub

    End Class
End Namespace
