Imports System
Imports System.Net.Sockets
Imports System.Data.OleDb

''' <summary>
''' Callback shapes for received text; the server form also carries ComNo.
''' </summary>
Public Delegate Sub dlgClientRec(ByVal text As String, ByVal int As Integer)
Public Delegate Sub dlgServerRec(ByVal text As String, ByVal ComNo As Integer, ByVal int As Integer)

''' <summary>
''' ホストへ接続するTCPクライアント（NORVOZO51）
''' 受信した文字列は接続時に渡されたコールバックへ渡す
''' </summary>
Public Class clsSocket

    ''' <summary>
    ''' Called from the read-completion callback, so it can run on a thread other than the one that
    ''' connected.
    ''' </summary>
    Private mClientRec As dlgClientRec
    Private mClient As TcpClient
    ''' <summary>
    ''' A single read returns at most 1024 bytes. Longer data therefore reaches the callback over
    ''' several calls, and the buffer is reused by every read.
    ''' </summary>
    Private mRecvBuffer(1023) As Byte

    Public Sub New(ByVal ClientRec As dlgClientRec)
        mClientRec = ClientRec
    End Sub

    ''' <summary>
    ''' ホストへ接続し、受信を開始する
    ''' </summary>
    ''' <returns>True:接続成功、False:接続失敗</returns>
    Public Function pfBlnTcpClientInit(ByVal strHost As String, ByVal intPort As Integer) As Boolean
        Try
            mClient = New TcpClient()
            mClient.Connect(strHost, intPort)
            ' Starts the first asynchronous read. After that, ReceiveCallback starts each
            ' following read, which keeps receiving in a chain.
            mClient.GetStream().BeginRead(mRecvBuffer, 0, mRecvBuffer.Length, AddressOf ReceiveCallback, Nothing)
            Return True
        Catch ex As Exception
            ' Any failure to create, connect or start reading comes back only as False, and the
            ' exception is discarded.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 受信処理　受信した分をコールバックへ渡し、再び受信を開始する
    ''' </summary>
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Try
            Dim intLen As Integer = mClient.GetStream().EndRead(ar)
            '切断された
            If intLen <= 0 Then
                ' Zero bytes means the remote side closed. No new read is started, so the chain
                ' stops here.
                psClientClose()
                Exit Sub
            End If

            ' The second argument is the byte count, not the character count. For example, four
            ' bytes holding two double-byte characters pass a two-character string with 4.
            mClientRec(System.Text.Encoding.GetEncoding("shift_jis").GetString(mRecvBuffer, 0, intLen), intLen)

            ' The next read starts only after the delegate returns, so calls to it never overlap.
            mClient.GetStream().BeginRead(mRecvBuffer, 0, mRecvBuffer.Length, AddressOf ReceiveCallback, Nothing)
        Catch ex As Exception
            '切断後の受信完了
        End Try
    End Sub

    ''' <summary>
    ''' 接続状態
    ''' </summary>
    Public Function pfBlnGetClientState() As Boolean
        Return mClient IsNot Nothing AndAlso mClient.Connected
    End Function

    ''' <summary>
    ''' 切断
    ''' </summary>
    Public Sub psClientClose()
        Try
            ' If the client was never initialized, mClient is Nothing and the exception is
            ' swallowed here.
            mClient.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
