''' <summary>
''' Returns a new fixed eight-byte frame on each call: 00 00 FF, length 01 and its complement FF,
''' command 7A, checksum 86 (7A + 86 = 0x100), then 00.
''' </summary>
Public Class CommandAttention

    Public Function SendByteDt() As Byte()
        Dim aryByteDt(7) As Byte
        Try
            aryByteDt(0) = &H0
            aryByteDt(1) = &H0
            aryByteDt(2) = &HFF
            aryByteDt(3) = &H1 'サイズ
            aryByteDt(4) = &HFF 'サイズチェックサム
            aryByteDt(5) = &H7A 'コマンド番号
            aryByteDt(6) = &H86 'チェックサム
            aryByteDt(7) = &H0
            Return aryByteDt
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
