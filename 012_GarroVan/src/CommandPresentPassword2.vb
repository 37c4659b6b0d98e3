''' <summary>
''' Builds a fixed 18-byte frame in the same layout that SetSendByteDt produces. Its eight data
''' bytes end with four code bytes read from ComFunc.PASS_CODE.
''' </summary>
Public Class CommandPresentPassword2
    Private Const PASSWORD_NO As Byte = &H2
    ''' <summary>
    ''' These initializers run when each instance is created. Later changes to ComFunc.PASS_CODE
    ''' therefore reach only objects created afterwards.
    ''' </summary>
    Private PASSWORD1 As Byte = ComFunc.PASS_CODE(0)
    Private PASSWORD2 As Byte = ComFunc.PASS_CODE(1)
    Private PASSWORD3 As Byte = ComFunc.PASS_CODE(2)
    Private PASSWORD4 As Byte = ComFunc.PASS_CODE(3)
    Public Function SendByteDt() As Byte()
        Dim aryByteCmd(17) As Byte
        Try
            aryByteCmd(0) = &H0
            aryByteCmd(1) = &H0
            aryByteCmd(2) = &HFF
            aryByteCmd(3) = &HB
            aryByteCmd(4) = &HF5
            aryByteCmd(5) = &H4C
            aryByteCmd(6) = &H0
            aryByteCmd(7) = &H8
            aryByteCmd(8) = &H2
            aryByteCmd(9) = &HB3
            aryByteCmd(10) = &H2
            aryByteCmd(11) = &H2
            aryByteCmd(12) = PASSWORD1
            aryByteCmd(13) = PASSWORD2
            aryByteCmd(14) = PASSWORD3
            aryByteCmd(15) = PASSWORD4
            Dim intSum As Integer = 0
            For i As Integer = 5 To 15
                intSum += aryByteCmd(i)
            Next
            ' Indices 5 to 15 are the 11 bytes that the length 0B counts. The low byte of their
            ' sum is negated, so a sum ending in 40 gives C0, and a multiple of 0x100 gives 00
            ' rather than overflowing.
            aryByteCmd(16) = CByte((&H100 - (intSum And &HFF)) And &HFF)
            aryByteCmd(17) = &H0
            Return aryByteCmd
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
