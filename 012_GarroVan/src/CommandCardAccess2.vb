''' <summary>
''' Base for card-access requests. SetSendByteDt wraps card command bytes in a packet that carries a
''' length, a length checksum and a data checksum, and returns it. CalculateCRC instead extends the
''' mSendByteDt buffer held by the instance, appending CRC bytes and doubling any 0x10. The two
''' helpers do not call each other. CommandInventory2 and CommandReadMultipleBlock2 build their
''' frames through SetSendByteDt.
''' </summary>
Public Class CommandCardAccess2
    Protected mSTR As Integer = 0     'Byte STR
    Protected mCD1 As Integer = &H0    'Byte CD1
    Protected mCD2 As Integer = &HFF   'Byte CD2
    Protected mCommand As Integer     'カードアクセスコマンド
    Protected mTxLen As Integer = &H0  'Byte LEN
    Protected mCardLen As Integer     'カードコマンドのバイト数
    Protected mRxLen As Integer       '返信バイト数
    Protected mFlg As Byte            'Flg
    Protected mCardCommand As Byte    'カードコマンド
    Protected mSendByteDt() As Byte   'コマンド

    ''' <summary>
    ''' For n command bytes it returns 10 + n bytes: 00 00 FF, the length n+3, its complement, 4C,
    ''' 00, n, the data, a checksum and 00. n above 252 makes the length overflow a Byte.
    ''' </summary>
    Protected Function SetSendByteDt(ByVal cardCmd() As Byte)
        Dim aryByteCmd(9) As Byte
        Dim intIndex As Integer

        intIndex = 8
        ReDim aryByteCmd(aryByteCmd.Length + cardCmd.Length - 1)

        aryByteCmd(0) = &H0
        aryByteCmd(1) = &H0
        aryByteCmd(2) = &HFF
        aryByteCmd(3) = cardCmd.Length + 3
        Dim SumCheck As Byte
        ' This is the two's complement of the length. For n = 3 the length 06 gives F9 + 1 = FA,
        ' so the two bytes sum to 0x100.
        aryByteCmd(4) = (Not aryByteCmd(3)) + 1
        aryByteCmd(5) = &H4C
        aryByteCmd(6) = &H0
        aryByteCmd(7) = cardCmd.Length

        For j As Integer = 0 To cardCmd.Length - 1
            aryByteCmd(intIndex) = cardCmd(j)
            intIndex = intIndex + 1
        Next

        ' Sums indices 5 through n+8: the bytes that the length counts, plus the checksum slot,
        ' which is still zero and adds nothing. And &HFF keeps the running total inside a Byte.
        For i As Integer = 5 To aryByteCmd(3) + 5
            SumCheck = CByte((CInt(SumCheck) + aryByteCmd(i)) And &HFF)
        Next
        ' For data 26 01 00, the sum 4C+00+03+26+01+00 = 76 gives a checksum of 8A.
        aryByteCmd(intIndex) = CByte((CInt(Not SumCheck) + 1) And &HFF)
        intIndex = intIndex + 1
        aryByteCmd(intIndex) = &H0
        Return aryByteCmd
    End Function

    ''' <summary>
    ''' Appends the CRC to mSendByteDt, low byte first, and writes any byte equal to 0x10 twice; a
    ''' CRC of 0x1034 adds 34 10 10. Exceptions are swallowed. A failure in ComFuncGL.CalculateCRC
    ''' leaves the buffer unchanged.
    ''' </summary>
    Protected Sub CalculateCRC()
        Try
            Dim crcLow, crcHigh As Byte
            Dim long_crc As Long = ComFuncGL.CalculateCRC(mSendByteDt)
            ' Only bits 0 to 15 of the returned Long are used; any higher bits are dropped.
            crcHigh = (long_crc >> 8) And &HFF
            crcLow = long_crc And &HFF

            ' When both bytes are 0x10, the buffer grows by four slots: low, low, high, high.
            If crcHigh = &H10 And crcLow = &H10 Then
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 3)
                mSendByteDt(mSendByteDt.Length - 4) = crcLow
                mSendByteDt(mSendByteDt.Length - 3) = crcLow
                mSendByteDt(mSendByteDt.Length - 2) = crcHigh
                mSendByteDt(mSendByteDt.Length - 1) = crcHigh

            ElseIf crcHigh = &H10 Then
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 2)
                mSendByteDt(mSendByteDt.Length - 3) = crcLow
                mSendByteDt(mSendByteDt.Length - 2) = crcHigh
                mSendByteDt(mSendByteDt.Length - 1) = crcHigh

            ElseIf crcLow = &H10 Then
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 2)
                mSendByteDt(mSendByteDt.Length - 3) = crcLow
                mSendByteDt(mSendByteDt.Length - 2) = crcLow
                mSendByteDt(mSendByteDt.Length - 1) = crcHigh
            Else
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 1)
                mSendByteDt(mSendByteDt.Length - 2) = crcLow
                mSendByteDt(mSendByteDt.Length - 1) = crcHigh
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
