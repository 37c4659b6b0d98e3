''' <summary>
''' Exits with an error form if another process with this name is running; otherwise shows
''' commMngForm and runs a message loop. Error messages go through one shared form field that is
''' reused while open and cleared on close.
''' </summary>
Module StartUp
    Private emf As ErrMessageForm = Nothing
    Public Sub main()
        Try
            If Not CheckProcess() Then
                ShowErrMessage("It is already running. Exit the software.")
                ' Runs the message loop on the error form so the process stays up until the user
                ' closes it, then returns and the program ends.
                Application.Run(emf)
                Return
            End If
            Dim CF As commMngForm = New commMngForm
            CF.Show()
            ' Runs a message loop with no main form, so closing the shown form by itself does not
            ' end the loop.
            Application.Run()
        Catch ex As Exception
            ShowErrMessage("Start Up Error :" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' プロセス重起動チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckProcess() As Boolean
        Dim fileName As String = System.Diagnostics.Process.GetCurrentProcess.ProcessName
        Dim p() As Process = System.Diagnostics.Process.GetProcessesByName(fileName)
        ' GetProcessesByName includes this process, so UBound is 0 when it is the only copy; with
        ' one other copy running the array has two entries and UBound is 1.
        Dim CheckNum As Integer = UBound(p)
        If CheckNum = 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' エラーメッセージの表示
    ''' </summary>
    ''' <param name="errMsg"></param>
    ''' <remarks></remarks>
    Private Sub ShowErrMessage(ByVal errMsg As String)
        If emf Is Nothing Then 'すでに表示されている場合は上書き
            emf = New ErrMessageForm(errMsg)
            emf.Show()
            emf.TopMost = True
            emf.Activate()
            emf.Focus()
            AddHandler emf.FormClosed, AddressOf emf_FormClosed
        Else
            emf.ReSetMsg(errMsg, "")
            emf.Activate()
            emf.Focus()
        End If
    End Sub
    ''' <summary>
    ''' エラーメッセージが閉じられた時に入る
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub emf_FormClosed()
        emf = Nothing
        Return
    End Sub
End Module
