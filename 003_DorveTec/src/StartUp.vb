''' <summary>
''' Starts only when no other same-named process runs, creating frmMain and then running a message
''' loop that has no main form.
''' </summary>
Module StartUp

    <STAThread()> _
    Public Sub main()
        Try
            If Not CheckProcess() Then
                Application.Exit()
                Exit Sub
            End If
            Dim frmMain As frmMain = New frmMain()
            Application.Run()
            'now we enter the Application.Run loop 
        Catch ex As Exception
            MessageBox.Show("main error ")
        End Try
    End Sub

    Private Function CheckProcess() As Boolean
        Dim sameProcess As Process()
        Dim ProcessNum As Integer

        sameProcess = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        ' UBound is 0 when the list holds only this process, so any other same-named process makes
        ' the check fail.
        ProcessNum = UBound(sameProcess)
        If ProcessNum = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
