Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' ホストからのコマンドをUDPで受け取るクラス（NORVOZO52UPPER）
''' 受信したコマンドはキューに貯め、CommandReceivedEventで知らせる
''' </summary>
Public Class ClsUDP

    ''' <summary>コマンド受信（受信スレッドから発生する）</summary>
    Public Event CommandReceivedEvent()

    ''' <summary>
    ''' mPort is read only when ReceiveUDPLoop binds the client.
    ''' </summary>
    Private mPort As Integer
    Private mUdpClient As UdpClient
    Private mReceiveThread As Thread
    ''' <summary>
    ''' Shared between the receive thread and GetUDPCommand callers, and every access to it is done
    ''' under a lock on the queue itself.
    ''' </summary>
    Private mCommandQueue As New Queue(Of String)

    Public Sub New(ByVal Port As Integer)
        mPort = Port
    End Sub

    ''' <summary>
    ''' 受信待ちを開始する（受信は別スレッド）
    ''' </summary>
    Public Sub ReceiveUDPLoop()
        ' The port is bound here, so a port already in use throws from this call, on the caller's
        ' thread.
        mUdpClient = New UdpClient(mPort)
        mReceiveThread = New Thread(AddressOf ReceiveLoop)
        ' As a background thread it does not keep the process alive once the foreground threads
        ' end.
        mReceiveThread.IsBackground = True
        mReceiveThread.Start()
    End Sub

    Private Sub ReceiveLoop()
        Dim remoteEP As IPEndPoint = Nothing
        Try
            Do
                ' Receive blocks until a datagram arrives; each datagram becomes exactly one
                ' queued string.
                Dim bytRecv As Byte() = mUdpClient.Receive(remoteEP)
                Dim strCmd As String = System.Text.Encoding.GetEncoding("shift_jis").GetString(bytRecv)
                SyncLock mCommandQueue
                    ' Trailing CR, LF and NUL characters are stripped, so a datagram "AB" & vbCrLf
                    ' is queued as "AB".
                    mCommandQueue.Enqueue(strCmd.TrimEnd(ControlChars.Cr, ControlChars.Lf, ControlChars.NullChar))
                End SyncLock
                ' Raised on the receive thread after the lock is released, so a handler that
                ' touches controls must marshal to the UI thread.
                RaiseEvent CommandReceivedEvent()
            Loop
        Catch ex As Exception
            'UnLoadUDPでクローズされた
        End Try
    End Sub

    ''' <summary>
    ''' 受信したコマンドを１件取り出す
    ''' </summary>
    ''' <returns>コマンド（無い場合は""）</returns>
    Public Function GetUDPCommand() As String
        SyncLock mCommandQueue
            ' The count check and the Dequeue happen under the same lock, so an empty queue gives
            ' "" instead of throwing.
            If mCommandQueue.Count = 0 Then
                Return ""
            End If
            Return mCommandQueue.Dequeue()
        End SyncLock
    End Function

    ''' <summary>
    ''' 受信を終了する
    ''' </summary>
    Public Sub UnLoadUDP()
        Try
            ' Closing makes the blocked Receive throw, which ends ReceiveLoop; if ReceiveUDPLoop
            ' was never called the client is Nothing and that exception is swallowed too.
            mUdpClient.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
