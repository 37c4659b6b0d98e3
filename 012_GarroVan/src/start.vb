''' <summary>
''' Entry point that blocks a second running instance, then reads ReaderMode from the RfidSetting
''' configuration and runs one main form. The value "1" opens frmMainTakaya, "2" opens frmMainGL2,
''' and "0" or any other value opens frmMainGL.
''' </summary>
Public Class Start
    ' *************************************************************************************
    '' 二重起動の禁止
    '' 起動項目設定でのメインオブジェクトをMainに変更する必要有
    ' *************************************************************************************
    <STAThread()> _
    Public Shared Sub Main()
        If CheckProcess() = False Then
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        Dim ReaderMode As String = PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "ReaderMode")

        If ReaderMode = "0" Then
            System.Windows.Forms.Application.Run(New frmMainGL)
        ElseIf ReaderMode = "2" Then
            System.Windows.Forms.Application.Run(New frmMainGL2)
        ElseIf ReaderMode = "1" Then
            System.Windows.Forms.Application.Run(New frmMainTakaya)
        Else
            System.Windows.Forms.Application.Run(New frmMainGL)

        End If
    End Sub

    ''二重起動チェック
    ''OUT:True起動続行、False終了する
    Private Shared Function CheckProcess() As Boolean

        ' The returned array includes the current process. UBound 0 means exactly one instance is
        ' running; with two running, UBound is 1 and startup stops.
        If UBound(System.Diagnostics.Process.GetProcessesByName(
        System.Diagnostics.Process.GetCurrentProcess.ProcessName)) <> 0 Then
            Return False
        End If
        Return True
    End Function
End Class
