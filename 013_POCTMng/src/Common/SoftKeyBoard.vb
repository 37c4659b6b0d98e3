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
        Process.Start("C:\Program Files\Common Files\microsoft shared\ink\TabTip.exe")
    End Sub

    ''' <summary>
    ''' Close SoftKeyBoard
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Close()
        ' Kills every process named TabTip, not only one started by Open.
        Dim ps As Process() = Process.GetProcessesByName("TabTip")
        For Each p As Process In ps
            p.Kill()
        Next
    End Sub

End Class

End Namespace
