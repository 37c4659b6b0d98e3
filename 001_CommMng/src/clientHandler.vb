' Wraps one accepted socket and turns its incoming bytes into text passed to the owning server.
' After construction, StartRead is called once; each OnReadComplete copies the bytes just
' received, decodes them as UTF-8, calls SetCommand and then issues the next read, so reading runs
' as a chain of callbacks. A zero-byte read or any exception removes the handler from the server
' and closes the stream and socket. WriteString sends asynchronously. Send failures are shown in a
' single reusable error form on the UI thread.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class clientHandler

    ''' <summary>
    ''' Every read reuses this buffer; New Byte(100) gives 101 bytes, so one read yields at most 101
    ''' bytes.
    ''' </summary>
    Private buffer As Byte()
    Private _socket As Socket
    Private _networkStream As NetworkStream
    Private callbackRead As AsyncCallback
    Private callbackWrite As AsyncCallback
    Private _server As server = Nothing
    ''' <summary>
    ''' Holds the one open error form, so repeated errors update it instead of opening more windows.
    ''' </summary>
    Private emf As ErrMessageForm = Nothing

    Public Property netWorkStream() As NetworkStream
        Get
            Return Me._networkStream
        End Get
        Set(ByVal value As NetworkStream)
            Me._networkStream = value
        End Set
    End Property

    Public Sub New(ByVal prmConnectClient As Socket, ByVal prmServer As server)
        _socket = prmConnectClient
        Me.buffer = New Byte(100) {}

        _server = prmServer

        Me.netWorkStream = New NetworkStream(prmConnectClient)

        ' Both delegates are created once here and reused by every BeginRead and BeginWrite call.
        Me.callbackRead = New AsyncCallback(AddressOf Me.OnReadComplete)
        Me.callbackWrite = New AsyncCallback(AddressOf Me.OnWriteComplete)
    End Sub

    Public ReadOnly Property Socket() As Socket
        Get
            Return _socket
        End Get
    End Property
    Public ReadOnly Property ClientHandle() As IntPtr
        Get
            ' After a close, _socket is Nothing, so this throws NullReferenceException.
            Return Me.Socket.Handle
        End Get
    End Property

    ''' <summary>
    ''' Call this only once, because OnReadComplete issues each later read; a second call would
    ''' start two reads into the same buffer.
    ''' </summary>
    Public Sub StartRead()
        Me.netWorkStream.BeginRead(Me.buffer, 0, Me.buffer.Length, Me.callbackRead, Nothing)
    End Sub
    Private Sub OnReadComplete(ByVal ar As IAsyncResult)
        Try

            ' The close paths set the stream to Nothing, so a callback that runs late exits here.
            If Me.netWorkStream Is Nothing Then
                Exit Sub
            End If
            ' A count of zero means the remote side closed the connection.
            Dim bytesRead As Integer = Me.netWorkStream.EndRead(ar)

            If bytesRead > 0 Then
                Dim readBytes As Byte()
                ' Copying exactly bytesRead bytes keeps leftover bytes from an earlier, longer
                ' read out of the text. For example, 9 bytes read gives readBytes(0..8).
                ReDim readBytes(bytesRead - 1)
                For t As Integer = 0 To bytesRead - 1
                    readBytes(t) = Me.buffer(t)
                Next t
                Dim command As String = Encoding.UTF8.GetString(readBytes)
                ' Chunks follow network reads, not message ends, so a 150-byte message can arrive
                ' as 101 bytes and then 49.
                _server.SetCommand(command, Me)
                ' The next read starts only after SetCommand returns, so this client's chunks are
                ' handled one at a time.
                Me.netWorkStream.BeginRead(Me.buffer, 0, Me.buffer.Length, Me.callbackRead, Nothing)

            Else
                _server.deleteClient(Me)
                Me.netWorkStream.Close()
                Me.Socket.Close()
                Me.netWorkStream = Nothing
                System.Threading.Thread.Sleep(20)
                _socket = Nothing
            End If

        Catch ex As SocketException
            CloseClient()
        Catch ex As IOException
            CloseClient()
        Catch ex As Exception
            CloseClient()
        End Try
    End Sub

    ''' <summary>
    ''' Errors during removal or closing are ignored; the fields are always cleared afterwards so
    ''' that later callbacks stop at their Nothing checks.
    ''' </summary>
    Private Sub CloseClient()
        Try
            _server.deleteClient(Me)
            If Me.netWorkStream IsNot Nothing Then Me.netWorkStream.Close()
            If _socket IsNot Nothing Then _socket.Close()
        Catch
        End Try
        Me.netWorkStream = Nothing
        _socket = Nothing
    End Sub

    ''' <summary>
    ''' The caller's array goes to the stream directly, so it must stay unchanged until the write
    ''' completes.
    ''' </summary>
    Public Sub WriteString(ByVal buffer As Byte())
        Me.netWorkStream.BeginWrite(buffer, 0, buffer.Length, Me.callbackWrite, Nothing)
    End Sub

    Private Sub OnWriteComplete(ByVal ar As IAsyncResult)
        Try
            If Me.netWorkStream Is Nothing Then
                Exit Sub
            End If

            Me.netWorkStream.EndWrite(ar)
        Catch ex As Exception
            ShowErrMessage("OnWriteComplete Error(ClientHandle):" & ex.Message)
        End Try
    End Sub

    Private Sub ShowErrMessage(ByVal errMsg As String)
        ' Callbacks run off the UI thread, so the call is re-posted to the first open form's
        ' thread. If no form is open, it runs on the current thread.
        Dim owner As Form = If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
        If owner IsNot Nothing AndAlso owner.InvokeRequired Then
            owner.BeginInvoke(New Action(Of String)(AddressOf ShowErrMessage), errMsg)
            Exit Sub
        End If
        'フォーム表示
        If emf Is Nothing Then
            emf = New ErrMessageForm(errMsg)
            emf.Show()
            emf.TopMost = True
            emf.Activate()
            emf.Focus()

            ' Clearing emf on close lets the next error create a new form.
            AddHandler emf.FormClosed, AddressOf emf_FormClosed
        Else
            emf.ReSetMsg(errMsg, "")
            emf.Activate()
            emf.Focus()
        End If
    End Sub

    Private Sub emf_FormClosed()
        emf = Nothing
    End Sub

End Class
