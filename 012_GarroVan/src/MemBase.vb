' Holds a block of bytes received from device memory and decodes fields out of it. Subclasses
' supply the memory address and byte size through the two MustOverride functions, and the buffer
' size through the constructor. Received bytes arrive through SetRecvData, which replaces the
' buffer. The decoding functions then read ASCII text, hex dumps and little-endian integers at
' byte offsets within that buffer. Each decoder catches its own exceptions and returns an empty
' string or -1 instead of throwing.
Option Strict On

Public MustInherit Class MemBase


    Public MustOverride Function MemByteAddress() As Integer

    Public MustOverride Function MemByteSize() As Integer
    Private Function StartBlockNo() As Integer
        Return CInt(MemByteAddress() / 4)
    End Function
    Private Function BlockSuu() As Integer
        Return CInt(MemByteSize() / 4)
    End Function

    Protected mBytRecvData() As Byte
    ''' <summary>
    ''' Holds an independent clone of the same received bytes as mBytRecvData; SetRecvData always
    ''' writes both together.
    ''' </summary>
    Protected mBytRecvDataForCalcChecksum() As Byte
    Protected mRecvDtIndex As Integer
    ''' <summary>
    ''' Allocates zero-filled buffers of DtSize bytes; with mRecvDtIndex at 0, isGetFullData stays
    ''' False until data is set, unless DtSize is 0.
    ''' </summary>
    Public Sub New(ByVal DtSize As Integer)
        ReDim mBytRecvData(DtSize - 1)
        ReDim mBytRecvDataForCalcChecksum(DtSize - 1)
        mRecvDtIndex = 0
    End Sub
    ''' <summary>
    ''' Compares against the current buffer length, so after SetRecvData this always returns True.
    ''' </summary>
    Public Function isGetFullData() As Boolean
        If mRecvDtIndex >= mBytRecvData.Length Then
            Return True
        Else
            Return False
        End If
    End Function
    Protected Sub SetRecvData(ByVal value() As Byte)
        ' Both buffers are replaced by clones, so later changes to the caller's array do not reach
        ' them, and the constructor's size no longer applies.
        mBytRecvData = CType(value.Clone(), Byte())
        mBytRecvDataForCalcChecksum = CType(value.Clone(), Byte())
        mRecvDtIndex = value.Length
    End Sub

  
    Public Sub SetRecvData(ByVal valueFrom() As Byte, ByVal StartIndex As Integer, ByVal Length As Integer)
        ' Array.Copy below throws if StartIndex and Length run past valueFrom, and nothing here
        ' catches it.
        Dim value() As Byte = CType(Array.CreateInstance(GetType(Byte), Length), Byte())


        Array.Copy(valueFrom, StartIndex, value, 0, Length)
        SetRecvData(value)
    End Sub
    Public Function GetAsciiString(ByVal ByteIndex As Integer, ByVal ByteLength As Integer) As String
        Dim result As String
        Try
            result = ""
            For i As Integer = ByteIndex To ByteIndex + ByteLength - 1
                ' Zero bytes are skipped rather than ending the text, so NUL padding anywhere in
                ' the range is dropped.
                If mBytRecvData(i) <> 0 Then
                    result += CStr(Chr(mBytRecvData(i)))
                End If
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
                ' Each byte becomes two uppercase hex digits and a space, e.g. {&H0A, &HFF} gives
                ' "0A FF ".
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
                ' Little-endian: each byte is weighted by 256 to the power of its position, e.g.
                ' {&H34, &H12} gives &H34 + &H12 * 256 = 4660; four bytes with a top byte of &H80
                ' or more overflow CInt and return -1.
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
            ' Bits count from the most significant bit: BitIndex 2 with BitLength 3 gives mask
            ' "00111000" (56) and a shift of 8 - 5 = 3, so byte &HFF yields 7.
            Mid(mask, BitIndex + 1, BitLength) = New String("1"c, BitLength)
            Dim maskDemical As Integer = Convert.ToInt32(mask, 2)
            baseData = (baseData And maskDemical) >> (8 - (BitIndex + BitLength))
            Return baseData
        Catch ex As Exception
            Return -1
        End Try
    End Function

End Class
