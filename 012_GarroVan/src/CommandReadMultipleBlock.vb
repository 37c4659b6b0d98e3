''' <summary>
''' Builds the READ_MULTIPLE_BLOCK frame: header, a two-byte block number low byte first, the block
''' count minus one, then the CRC.
''' </summary>
Public Class CommandReadMultipleBlock
    Inherits CommandCardAccess
    Private mBlockNo As Integer
    Private mBlockSuu As Byte
    ''' <summary>
    ''' mByteIndex = 0xFFFF  mByteSuu = 250
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    WriteOnly Property ByteIndex() As Integer
        Set(ByVal value As Integer)
            ' CInt rounds half to even rather than truncating, so byte offset 6 gives block 2 and
            ' offset 10 also gives block 2.
            mBlockNo = CInt(value / 4)
        End Set
    End Property
    WriteOnly Property ByteSuu() As Byte
        Set(ByVal value As Byte)
            ' 250 bytes gives 62.5, which CByte rounds to 62 blocks.
            mBlockSuu = CByte(value / 4)
        End Set
    End Property

    WriteOnly Property BlockNo() As Integer
        Set(ByVal value As Integer)
            mBlockNo = value
        End Set
    End Property

    WriteOnly Property BlockSuu() As Byte
        Set(ByVal value As Byte)
            mBlockSuu = value
        End Set
    End Property

    Public Sub New()
        mFlg = &HA
        mCardCommand = ComDefGL.CMD_READ_MULTIPLE_BLOCK
        mTxLen = 5

    End Sub


    Public Function SendByteDt() As Byte()
        Try

            SetSendByteDt()

            mSendByteDt(8) = CByte(mBlockNo And &HFF)
            mSendByteDt(9) = CByte((mBlockNo >> 8) And &HFF)
            ' A count of 0 makes CByte(-1) throw, so SendByteDt returns Nothing.
            mSendByteDt(10) = CByte(mBlockSuu - 1)
            CalculateCRC()


            Return mSendByteDt

        Catch ex As Exception
            Return Nothing
        End Try


    End Function


End Class
