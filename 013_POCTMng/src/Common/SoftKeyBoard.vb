Namespace Common

''' <summary>
''' SoftKeyboard 制御 クラス
''' </summary>
Public Class SoftKeyBoard

    ''' <summary>
    ''' Open SoftKeyBoard
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Open()
        System.Diagnostics.Process.Start("C:\Program Files\Common Files\microsoft shared\ink\TabTip.exe")
    End Sub

    ''' <summary>
    ''' Close SoftKeyBoard
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Close()
        ' Kills every process named TabTip, not only one started by Open.
        Dim ps As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("TabTip")
        For Each p As System.Diagnostics.Process In ps
            p.Kill()
        Next
    End Sub

End Class

End Namespace
