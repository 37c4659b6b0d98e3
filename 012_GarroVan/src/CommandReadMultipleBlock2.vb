''' <summary>
''' Requests a run of blocks. The start block and block count are set either in bytes or in blocks.
''' SendByteDt then packs the flag, 23, the block number low byte first, and the count minus one
''' through SetSendByteDt.
''' </summary>
Public Class CommandReadMultipleBlock2
    Inherits CommandCardAccess2

    Private mBlockNo As Integer
    Private mBlockSuu As Byte

    Public WriteOnly Property ByteIndex() As Integer
        Set(ByVal Value As Integer)
            ' VB's / operator yields a Double, which is rounded to even on assignment rather than
            ' truncated. Byte offsets 6 (1.5) and 10 (2.5) both become block 2.
            mBlockNo = Value / 4
        End Set
    End Property
    Public WriteOnly Property ByteSuu() As Byte
        Set(ByVal Value As Byte)
            mBlockSuu = Value / 4
        End Set
    End Property

    Public WriteOnly Property BlockNo() As Integer
        Set(ByVal Value As Integer)
            mBlockNo = Value
        End Set
    End Property

    Public WriteOnly Property BlockSuu() As Byte
        Set(ByVal Value As Byte)
            mBlockSuu = Value
        End Set
    End Property

    Public Sub New()
        mFlg = &HA
        mCardCommand = &H23
        mTxLen = 5
    End Sub

    Public Function SendByteDt() As Byte()
        Dim aryByteDt(4) As Byte
        Try
            aryByteDt(0) = mFlg
            aryByteDt(1) = &H23
            aryByteDt(2) = (mBlockNo And &HFF)
            ' Only the low 16 bits of the block number are sent.
            aryByteDt(3) = (mBlockNo >> 8) And &HFF
            ' A count of 0 makes this -1, which overflows the Byte. The exception is caught and
            ' Nothing is returned.
            aryByteDt(4) = mBlockSuu - 1
            Return SetSendByteDt(aryByteDt)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
