' Clears data on the meter on a worker thread. The constructor binds the thread to
' ClearSettingProcess, and ClearStart stores the clear type and starts it. The worker gets the
' header, sends COMMAND and then W101|, waits one second and powers the meter off. It advances the
' shared progress count after each step and ends with the exec flag at 0 and the error flag at 0
' or -1.
Imports SVHIDCS

Public Class ClearData
    Inherits BaseProcess
    Private HeaderStr As String            'ヘッダ-文字列

    Public Property Message As String
        Get
            Return mMessage
        End Get
        Set(ByVal value As String)
            mMessage = value
        End Set
    End Property

    Enum clearType
        MeasData
        SettingData
    End Enum
    Public Sub SetClearType(cleartype As Integer)
        mClearType = cleartype
    End Sub

    Private mMessage As String
    Private mClearType As Integer
    Private reciveStr As String '受信結果
    Dim bBuffer As Byte() = Nothing '受信バッファ
    Dim result As Boolean '送信結果

    Public Sub New(frm As frmMain, ByRef clSVHID As SVHID)
        MyBase.New(clSVHID)
        AddHandler AddComent, AddressOf WriteBaseFromLog

        _frm = frm
        ' A thread can start only once, so a second ClearStart on the same instance throws inside
        ' Start, and the empty handler discards that exception.
        _Process = New Threading.Thread(New Threading.ThreadStart(AddressOf Me.ClearSettingProcess))

    End Sub

    Public Sub ClearStart(cleartype As Integer)

        Try
            mClearType = cleartype
            _Process.Start()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' データクリア処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearSettingProcess()

        Try
            Dim nCount As Integer = 0

            HeaderStr = GetHeaderStr()
            ' With no header the clear ends in error, as a download does.
            If HeaderStr = "" Then
                'ヘッダー取得出来ないので終了
                _ErrFlg = -1
                _ExecFlg = 0
                Exit Sub
            End If

            setMode()

            ' The shared progress count goes 1, 2, 3 after the mode, clear and power-off steps.
            nCount = nCount + 1
            BaseProcess.SetProcessCount(nCount)

            SetClear()

            nCount = nCount + 1
            BaseProcess.SetProcessCount(nCount)

            Threading.Thread.Sleep(1000)

            SetPowerOff()


            nCount = nCount + 1
            BaseProcess.SetProcessCount(nCount)


            _ErrFlg = 0
            _ExecFlg = 0

        Catch ex As Exception
            ' Shows the exception text while the connection flag is set, and the disconnect
            ' message otherwise.
            If BaseProcess.GetHidConnFlg() Then
                Message = ex.Message

            Else
                Message = "Cannot receive normally because cable has been disconnected from the blood sugar."
            End If

            _ErrFlg = -1
            _ExecFlg = 0

        End Try
    End Sub

    Private Sub setMode()
        reciveStr = ""
        bBuffer = Nothing
        result = Send("COMMAND")
        If Not result Then
            Throw New Exception("Failed to send the command to the meter.")
        End If
        reciveStr = Read(bBuffer)
        ' Only a reply containing NAK counts as a refusal; an empty reply from a failed read does
        ' not throw.
        If reciveStr.IndexOf("NAK") <> -1 Then
            Throw New Exception("The meter refused the command.")
        End If

    End Sub

    Private Sub SetClear()
        reciveStr = ""
        bBuffer = Nothing
        result = Send("W101|")
        If Not result Then
            Throw New Exception("Failed to send the clear request to the meter.")
        End If
        reciveStr = Read(bBuffer)
        If reciveStr.IndexOf("NAK") <> -1 Then
            Throw New Exception("The meter refused the clear request.")
        End If
    End Sub


    Public Sub AddLogInfo(ByVal p1 As String, ByVal p2 As String)
        ' BeginInvoke queues addLog on the form's UI thread without waiting, because this runs on
        ' the worker thread.
        _frm.BeginInvoke(New AddLog(AddressOf _frm.addLog), p1, p2)

    End Sub

    Delegate Sub AddLog(ByVal p1 As String, ByVal p2 As String)


    ''' <summary>
    ''' Forwards the strings the base class stored before raising AddComent.
    ''' </summary>
    Private Sub WriteBaseFromLog(sender As Object, e As EventArgs)
        AddLogInfo(LogMessage1, LogMessage2)
    End Sub
End Class
