''' <summary>
''' WriteSingleBloc
''' </summary>
''' <remarks></remarks>
Public Class CommandWriteSingleBlock2
    Inherits CommandCardAccess2
    Private mBlockNo As Integer
    Private mWriteData(3) As Byte
    ''' <summary>
    ''' These fields follow the base pattern, yet SendByteDt writes the flag &amp;HA and the command
    ''' code into its own body directly.
    ''' </summary>
    Sub New()
        mFlg = &HA
        mCardCommand = ComDefGL.CMD_WRITE_SINGLE_BLOCK
        mTxLen = 8
    End Sub

    Public WriteOnly Property BlockNo() As Integer
        Set(ByVal value As Integer)
            mBlockNo = value
        End Set
    End Property

    Public WriteOnly Property WriteData() As Byte()
        Set(ByVal value As Byte())
            Array.Copy(value, 0, mWriteData, 0, mWriteData.Length)
        End Set
    End Property

    Function SendByteDt() As Byte()
        ' Eight-byte body: flag, command, block number low then high, then the four data bytes.
        Dim dt(7) As Byte
        Try
            dt(0) = &HA
            dt(1) = ComDefGL.CMD_WRITE_SINGLE_BLOCK
            dt(2) = CByte(mBlockNo And &HFF)
            dt(3) = CByte((mBlockNo >> 8) And &HFF)
            dt(4) = mWriteData(0)
            dt(5) = mWriteData(1)
            dt(6) = mWriteData(2)
            dt(7) = mWriteData(3)
            ' Framing is left to the base SetSendByteDt, whose result is returned unchanged; an
            ' exception here yields Nothing.
            Return SetSendByteDt(dt)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
