' Hosts a loopback TCP server on a system-chosen port and exchanges commands with whichever client
' connected last. The constructor starts the listener and a background thread that accepts sockets
' in a loop. Each accepted socket is wrapped in a clientHandler, becomes TargetClient and sets
' IsConnect, and those setters raise events on that thread. Incoming commands arrive through
' SetCommand, are stored in ReciveData and announced by DataRecived, while outgoing bytes go to
' TargetClient through SendMessage. Errors appear in one reusable error form, marshalled to the UI
' thread when needed.
Imports System.Net
Imports System.Net.Sockets


Public Class server
    '===========================================
    '管理サイド
    Private _TargetName As String   'コマンドを受ける際のターゲットレジストリ名
    Public Property TargetName() As String
        Get
            Return _TargetName
        End Get
        Set(ByVal value As String)
            _TargetName = value
        End Set
    End Property
    '-------------------------------------------
    '相手先サイド
    Private _port As Integer
    Public ReadOnly Property Port()
        Get
            Return _port
        End Get
    End Property
    '-------------------------------------------
    '管理サイド-コマンドを受け取った時
    Public Event DataRecived(ByVal sender As Object, ByVal e As System.EventArgs)
    Private _reciveData As String   'コマンドを受け取った時の値
    Public Property ReciveData() As String
        Get
            Return _reciveData
        End Get
        Set(ByVal value As String)
            _reciveData = value
        End Set
    End Property
    '-------------------------------------------
    '管理サイド-コマンドを送る相手が切り替わった時
    Public Event TargetChenged(ByVal sender As Object, ByVal e As System.EventArgs)
    Private _targetClient As clientHandler  'クライアントごとのクラスがセット
    Public Property TargetClient() As clientHandler
        Get
            Return _targetClient
        End Get
        Set(ByVal value As clientHandler)
            _targetClient = value
            ' Raised on every assignment, even when the same handler is set again, and on the
            ' listener thread when ServerListen sets it.
            RaiseEvent TargetChenged(Me, New System.EventArgs)
        End Set
    End Property
    '-------------------------------------------
    'クライアントから接続された時
    Public Event ClientConnected(ByVal sender As Object, ByVal e As System.EventArgs)
    'クライアントが切断された時
    Public Event ClientDisConnected(ByVal sender As Object, ByVal e As System.EventArgs)
    Private _listener As TcpListener    'リスナー
    Private _threadListener As System.Threading.Thread  'リスナースレッド

    Private _isConnect As Boolean = False
    Public Property IsConnect() As Boolean
        Get
            Return _isConnect
        End Get
        Set(ByVal value As Boolean)
            _isConnect = value
            ' Each assignment raises one of the two events, so setting False twice raises
            ' ClientDisConnected twice.
            If IsConnect Then
                RaiseEvent ClientConnected(Me, New System.EventArgs)
            Else
                RaiseEvent ClientDisConnected(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Sub New()
        StartListener()
    End Sub
    ''' <summary>
    ''' クライアントからのコマンド待ちスレッドを開始する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartListener()
        Try
            Const LocalHost As String = "localhost"
            Dim ipHostInfo As IPHostEntry = Dns.Resolve(LocalHost)
            Dim localAddr As IPAddress = ipHostInfo.AddressList(0)
            ' Port 0 makes the system pick a free port on the loopback address.
            Dim localEndPoint As IPEndPoint = New IPEndPoint(IPAddress.Loopback, 0)  '自動的に切り替わる

            Me._listener = New TcpListener(localEndPoint)
            Me._listener.Start()
            Me._threadListener = New System.Threading.Thread(AddressOf ServerListen)
            Me._threadListener.Start()
            ' Read after Start, because the listener is bound there and LocalEndpoint then reports
            ' the assigned port instead of 0.
            Me._port = pfIntGetServerPort()
        Catch ex As Exception
            ShowErrMessage("StartLisner Error:" & ex.Message)
        End Try
    End Sub
    Private emf As ErrMessageForm = Nothing
    ''' <summary>
    ''' サーバーのポート番号を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pfIntGetServerPort() As Integer
        Dim localEndPoint As IPEndPoint
        ' Needs a started listener; after CloseServer sets _listener to Nothing this call throws a
        ' NullReferenceException.
        localEndPoint = Me._listener.LocalEndpoint
        Return localEndPoint.Port
    End Function
    ''' <summary>
    ''' サーバーを閉じる
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseServer()
        Try
            If Not Me._listener Is Nothing Then
                ' Stopping the listener makes the blocking AcceptSocket in ServerListen throw,
                ' which ends its loop through the empty Catch before the thread is aborted.
                Me._listener.Stop()
                Me._listener = Nothing
            End If
            If Not Me._threadListener Is Nothing Then
                Me._threadListener.Abort()
                Me._threadListener = Nothing
            End If
        Catch ex As Exception
            ShowErrMessage("CloseServer Error:" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' クライアントの接続を待つスレッド
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ServerListen()
        Try

            While True
                ' Blocks until a client connects. A new connection replaces the previous
                ' TargetClient rather than being added to a list, so SendMessage writes only to
                ' the latest client.
                Dim sock As Socket = Me._listener.AcceptSocket()
                Dim ch As clientHandler = New clientHandler(sock, Me)
                Me.TargetClient = ch
                Me.IsConnect = True
                ' TargetClient and IsConnect are set before reading starts, so ClientConnected
                ' handlers already see the new client.
                ch.StartRead()
            End While
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 相手先が存在するかどうかを返す（【0】が対象）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsArrive() As Boolean
        Dim ret As Boolean = True
        Try
            ' Socket.Connected reflects the state as of the last I/O operation, so a peer that
            ' vanished without closing can still read as connected here.
            If IsNothing(TargetClient) Then Return False
            If IsNothing(TargetClient.Socket) Then Return False
            If Not TargetClient.Socket.Connected Then Return False
            Return ret
        Catch ex As Exception
            'object disposeで落ちる場合
            Return False
        End Try
    End Function
    ''' <summary>
    ''' クライアントの削除（switch使わない限りnothing）
    ''' </summary>
    ''' <param name="prmClientHandle"></param>
    ''' <remarks></remarks>
    Public Sub deleteClient(ByVal prmClientHandle As clientHandler)
        ' Only clears IsConnect, which raises ClientDisConnected. TargetClient keeps the old
        ' handler, so IsArrive then depends on that handler's socket.
        Me.IsConnect = False
    End Sub
    ''' <summary>
    ''' クライアント側からのコマンドの受付
    ''' </summary>
    ''' <param name="prmCommand"></param>
    ''' <param name="prmClientHandle"></param>
    ''' <remarks></remarks>
    Public Sub SetCommand(ByVal prmCommand As String, ByVal prmClientHandle As clientHandler)
        ' ReciveData holds only the latest command. Events run synchronously on the caller's
        ' thread, so DataRecived handlers must read the value before the next SetCommand
        ' overwrites it.
        Me.ReciveData = prmCommand
        RaiseEvent DataRecived(Me, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' コマンドの送信
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <remarks></remarks>
    Public Sub SendMessage(ByVal Cmd() As Byte)
        WriteClientMessage(Cmd)
    End Sub
    ''' <summary>
    ''' メッセージの書き込み
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <remarks></remarks>
    Private Sub WriteClientMessage(ByVal Cmd() As Byte)
        Try
            ' With no client connected, _targetClient is Nothing. The resulting exception is
            ' caught and shown in the error form instead of reaching the caller.
            _targetClient.WriteString(Cmd)
        Catch ex As Exception
            ShowErrMessage("WriteClientMessage Error:" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' エラーメッセージの表示
    ''' </summary>
    ''' <param name="errMsg"></param>
    ''' <remarks></remarks>
    Private Sub ShowErrMessage(ByVal errMsg As String)
        ' The first open form is used only to reach the UI thread. From the listener thread the
        ' message is re-posted there with BeginInvoke, and that second call finds InvokeRequired
        ' False and shows the form. If no form is open, the error form is created on the calling
        ' thread.
        Dim owner As Form = If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
        If owner IsNot Nothing AndAlso owner.InvokeRequired Then
            owner.BeginInvoke(New Action(Of String)(AddressOf ShowErrMessage), errMsg)
            Exit Sub
        End If
        ' This field is separate from the one in StartUp, so each server instance keeps its own
        ' error form.
        If Me.emf Is Nothing Then 'すでに表示されている場合は上書き
            Me.emf = New ErrMessageForm(errMsg)
            Me.emf.Show()
            Me.emf.TopMost = True
            Me.emf.Activate()
            Me.emf.Focus()
            AddHandler Me.emf.FormClosed, AddressOf emf_FormClosed
        Else
            Me.emf.ReSetMsg(errMsg, "")
            Me.emf.Activate()
            Me.emf.Focus()
        End If
        Return
    End Sub
    ''' <summary>
    ''' エラーメッセージが閉じられた時に入る
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub emf_FormClosed()
        ' Clearing the field lets the next error create a new form instead of updating a closed
        ' one.
        Me.emf = Nothing
    End Sub
End Class
