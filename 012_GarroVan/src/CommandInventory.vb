''' <summary>
''' Builds the inventory command frame: the constructor fixes its flags, command code and lengths,
''' and SendByteDt fills the send buffer, zeroes byte 8 and then computes the CRC.
''' </summary>
Public Class CommandInventory
    Inherits CommandCardAccess

    Public Sub New()
        Dim flg As New CommandFlg

        flg.SetBitOn(CommandFlg.EmIndex.DATA_RATE_FLAG)
        flg.SetBitOn(CommandFlg.EmIndex.INVENTORY_FLAG)
        flg.SetBitOn(CommandFlg.EmIndex.ADDRESS_FLAG)

        mFlg = flg.GetFlg

        mCardCommand = ComDefGL.CMD_INVENTORY
        mTxLen = 3
        mRxLen = 10
    End Sub

    Public Function SendByteDt() As Byte()
        Try

            SetSendByteDt()

            'CRCエラー時導出タイミング Byte
            mSendByteDt(8) = 0

            CalculateCRC()

            Return mSendByteDt
        Catch ex As Exception
            ' Any exception while building the frame or computing the CRC yields Nothing, so
            ' callers must check the result before sending.
            Return Nothing
        End Try
    End Function


End Class
