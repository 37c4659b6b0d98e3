' Builds read commands for a range of device memory and collects the reply bytes. When the range
' crosses a 128-byte boundary, the read is split into two requests. mRecvDtIndex drives the
' sequence: while it is 0, MemByteSize and SetBaseCmd describe the first part, and once
' AddRecvData has appended that part they describe the second. Callers therefore alternate
' SetBaseCmd, sending and AddRecvData until isGetFullData reports that MemByteSizeAll bytes have
' arrived. The decoding functions work as in MemBase on the accumulated buffer.
Option Strict On

Public MustInherit Class MemBaseOld


    Public MustOverride Function MemByteAddress() As Integer

    '読込空間の設定(分割読み込みができない)
    Public MustOverride Function MemByteSizeAll() As Integer
    ''' <summary>
    ''' Address 120 with 16 bytes gives 120 + 16 = 136 &gt; 128, so the read is split; address 96
    ''' with 32 bytes gives exactly 128 and is not.
    ''' </summary>
    Private Function IsReadBunkatsu() As Boolean
        '分割データの設定
        If ((MemByteAddress() Mod 128) + MemByteSizeAll()) > 128 Then
            Return True
        Else
            Return False
        End If
    End Function
    '分割した場合の、メモリアドレスの設定
    Private Function MemByteAddress01() As Integer
        Return MemByteAddress()
    End Function
    Private Function MemByteAddress02() As Integer
        If IsReadBunkatsu() Then
            ' Rounds down to the boundary and moves to the next one: address 120 gives 0 + 128 =
            ' 128.
            Return (MemByteAddress() - (MemByteAddress() Mod 128)) + 128
        Else
            Return MemByteAddress()
        End If
    End Function
    Public Function MemByteSize() As Integer
        Try
            If Not IsReadBunkatsu() Then
                Return MemByteSizeAll()
            End If
            ' Only a zero index counts as the first part; any later index selects the remainder.
            If mRecvDtIndex = 0 Then
                Return MemByteSize01()
            Else
                Return MemByteSize02()
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function
    Private Function MemByteSize01() As Integer
        If IsReadBunkatsu() Then
            ' Bytes left before the boundary: address 120 gives 8, so MemByteSize02 is 16 - 8 = 8.
            Return 128 - (MemByteAddress() Mod 128)
        Else
            Return MemByteSizeAll()
        End If

    End Function
    Private Function MemByteSize02() As Integer
        If IsReadBunkatsu() Then
            Return (MemByteSizeAll() - MemByteSize01())
        Else
            Return MemByteSizeAll()
        End If
    End Function
    Private Function StartBlockNo() As Integer
        ' Block numbers count 4-byte units: address 120 gives block 30, and 128 gives block 32.
        Return CInt(MemByteAddress() / 4)

    End Function
    Private Function StartBlockNo01() As Integer
        Return CInt(MemByteAddress01() / 4)

    End Function
    Private Function StartBlockNo02() As Integer
        Return CInt(MemByteAddress02() / 4)

    End Function
    Private Function BlockSuuAll() As Integer
        Return CInt(MemByteSizeAll() / 4)
    End Function
    Private Function BlockSuu01() As Integer
        Return CInt(MemByteSize01() / 4)
    End Function
    Private Function BlockSuu02() As Integer
        Return CInt(MemByteSize02() / 4)
    End Function

    Protected mBytRecvData() As Byte
    Protected mRecvDtIndex As Integer
    Public Sub New(ByVal DtSize As Integer)
        ReDim mBytRecvData(DtSize - 1)
        mRecvDtIndex = 0
    End Sub
    Public Function isGetFullData() As Boolean
        If mRecvDtIndex >= MemByteSizeAll() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes at mRecvDtIndex, so the constructor's DtSize must be at least MemByteSizeAll for both
    ''' parts to fit; Array.Copy throws otherwise, and nothing here catches it.
    ''' </summary>
    Public Sub AddRecvData(ByVal value() As Byte, ByVal StartIndex As Integer, ByVal Length As Integer)
        Array.Copy(value, StartIndex, mBytRecvData, mRecvDtIndex, Length)
        mRecvDtIndex += Length
    End Sub
    Public Function GetAsciiString(ByVal ByteIndex As Integer, ByVal ByteLength As Integer) As String
        Dim result As String
        Try
            result = ""
            For i As Integer = ByteIndex To ByteIndex + ByteLength - 1
                ' Unlike the MemBase version, zero bytes are kept and become NUL characters in the
                ' text.
                result += CStr(Chr(mBytRecvData(i)))
            Next
            Return result
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Function GetByteDisp(ByVal ByteIndex As Integer, ByVal ByteLength As Integer) As String
        Dim result As String
        Try
            result = ""
            For i As Integer = ByteIndex To ByteIndex + ByteLength - 1
                result += Hex(mBytRecvData(i)).PadLeft(2, CChar("0")) + " "
            Next
            Return result
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function GetIntValue(ByVal ByteIndex As Integer, ByVal ByteLength As Integer) As Integer
        Dim index01 As Integer
        Dim result As Integer
        Try
            index01 = 0
            result = 0
            For i As Integer = ByteIndex To ByteIndex + ByteLength - 1
                ' Little-endian as in MemBase: the first byte is least significant, and an
                ' overflow or bad index returns -1.
                result = CInt(result + mBytRecvData(i) * (256 ^ index01))
                index01 += 1
            Next
            Return result
        Catch ex As Exception
            Return -1
        End Try
    End Function
    Public Function GetIntValue(ByVal ByteIndex As Integer, ByVal BitIndex As Integer, ByVal BitLength As Integer) As Integer
        Try
            Dim baseData As Integer = GetIntValue(ByteIndex, 1)
            Dim mask As String = "00000000"
            ' Bits count from the most significant bit, so BitIndex 0 with BitLength 1 selects
            ' &H80 and shifts it down by 7.
            Mid(mask, BitIndex + 1, BitLength) = New String("1"c, BitLength)
            Dim maskDemical As Integer = Convert.ToInt32(mask, 2)
            baseData = (baseData And maskDemical) >> (8 - (BitIndex + BitLength))
            Return baseData
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for an unsplit read, 1 for the first part and 2 for the second, or -1 on an
    ''' exception; the caller's SendCommand is replaced with a new BaseCmd.
    ''' </summary>
    Public Function SetBaseCmd(ByRef SendCommand As BaseCmd) As Integer
        Try
            If Not IsReadBunkatsu() Then
                SetBaseCmdAll(SendCommand)
                Return 0
            End If
            If mRecvDtIndex = 0 Then
                SetBaseCmd01(SendCommand)
                Return 1
            Else
                SetBaseCmd02(SendCommand)
                Return 2
            End If
        Catch ex As Exception
            Return -1
        End Try

    End Function
    Private Sub SetBaseCmdAll(ByRef SendCommand As BaseCmd)
        Try
            SetBaseCmdCalled(SendCommand, StartBlockNo(), BlockSuuAll())
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetBaseCmd01(ByRef SendCommand As BaseCmd)
        Try
            SetBaseCmdCalled(SendCommand, StartBlockNo01(), BlockSuu01())
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetBaseCmd02(ByRef SendCommand As BaseCmd)
        Try
            SetBaseCmdCalled(SendCommand, StartBlockNo02(), BlockSuu02())
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetBaseCmdCalled(ByRef SendCommand As BaseCmd, ByVal StartBlockNo As Integer, ByVal BlockSuu As Integer)
        Try
            ' The caller's variable is replaced before the fields are filled, so if a later
            ' conversion throws, the swallowed exception leaves a BaseCmd whose Data is not
            ' assigned.
            SendCommand = New BaseCmd()

            SendCommand.Address = 0
            SendCommand.Command = 120
            SendCommand.DataLength = 8
            Dim data(SendCommand.DataLength - 1) As Byte
            data(0) = 255 ' 0xFF,
            data(1) = 129 ' 0x81,
            ' Byte 2 is four times the block count plus 3, e.g. 2 blocks give 11; above 63 blocks,
            ' CByte throws.
            data(2) = CByte(BlockSuu * 4 + 3)
            data(3) = 11 ' 0x0B,
            data(4) = 35 '0x23,
            ' The start block number goes into bytes 5 and 6 through ComFunc.LowerValue and
            ' ComFunc.UpperValue.
            data(5) = ComFunc.LowerValue(StartBlockNo)
            data(6) = ComFunc.UpperValue(StartBlockNo)
            ' Byte 7 holds the block count minus one, e.g. 1 for 2 blocks; a count of 0 makes
            ' CByte throw.
            data(7) = CByte(BlockSuu - 1)
            SendCommand.Data = data
        Catch ex As Exception
        End Try
    End Sub

End Class
