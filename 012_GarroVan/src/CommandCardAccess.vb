''' <summary>
'''  PGFID 仕様　Ver3.6 コマンド基本フォーマットで使用するサブクラス
''' </summary>
''' <remarks></remarks>
Public Class CommandCardAccess

    ''' <summary>
    ''' Always written as the first frame byte; 100 equals ComDefGL.COMMAND_RENBAN, the value
    ''' isDataBlockFmtCheck expects at the start of replies.
    ''' </summary>
    Protected mRenBan As Integer = 100 '連番 1Byte 0～255
    Protected mCommand As Integer = &HFF 'コマンドコード 2Byte
    Protected mTxLen As Integer '送信データレングス 2Byte
    Protected mRxLen As Integer = 0 '受信データレングス 2Byte
    Protected mFlg As Byte 'フラグ　1Byte
    Protected mCardCommand As Byte 'コマンドコード　1Byte
    Protected mSendByteDt As Byte() '送信データ ?Byte
    Public Sub New()
    End Sub
    ''' <summary>
    ''' 送信コマンドのフォーマットをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetSendByteDt()
        Try

            ' Upper bound mTxLen+5 gives mTxLen+6 bytes: eight header bytes plus room for the
            ' subclass body. Subclasses therefore set mTxLen in their constructor before calling
            ' this; e.g. mTxLen 8 leaves indexes 8–13 free.
            ReDim mSendByteDt(mTxLen + 5)
            mSendByteDt(0) = mRenBan
            mSendByteDt(1) = mCommand
            ' Bytes 2–3 hold mTxLen+2 low byte first, e.g. 8 gives 0A 00. Byte 4 needs mTxLen
            ' under 256; otherwise CByte throws and the swallowed exception leaves the rest of the
            ' header zero.
            mSendByteDt(2) = CByte((mTxLen + 2) And &HFF)
            mSendByteDt(3) = CByte(((mTxLen + 2) >> 8) And &HFF)
            mSendByteDt(4) = CByte(mTxLen)
            mSendByteDt(5) = CByte(mRxLen)
            mSendByteDt(6) = mFlg
            mSendByteDt(7) = mCardCommand

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' PGFIDから渡されているコマンドフォーマットの各項目にCRC値を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CalculateCRC()
        Try
            Dim v_Crc As Long
            Dim v_Crc_L As Byte
            Dim v_Crc_U As Byte
            ' The CRC covers every byte of the buffer, header included, and is appended low byte
            ' first.
            v_Crc = ComFuncGL.CalculateCRC(mSendByteDt)
            v_Crc_U = (v_Crc >> 8) And &HFF
            v_Crc_L = v_Crc And &HFF
            ' Any CRC byte equal to DLE is sent twice; e.g. CRC 0x1034 appends 34 10 10, while
            ' 0x1010 appends four bytes of 10.
            If v_Crc_U = ComDefGL.DLE AndAlso v_Crc_L = ComDefGL.DLE Then
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 3)
                mSendByteDt(mSendByteDt.Length - 4) = v_Crc_L
                mSendByteDt(mSendByteDt.Length - 3) = v_Crc_L
                mSendByteDt(mSendByteDt.Length - 2) = v_Crc_U
                mSendByteDt(mSendByteDt.Length - 1) = v_Crc_U
            ElseIf v_Crc_U = ComDefGL.DLE Then
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 2)
                mSendByteDt(mSendByteDt.Length - 3) = v_Crc_L
                mSendByteDt(mSendByteDt.Length - 2) = v_Crc_U
                mSendByteDt(mSendByteDt.Length - 1) = v_Crc_U
            ElseIf v_Crc_L = ComDefGL.DLE Then
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 2)
                mSendByteDt(mSendByteDt.Length - 3) = v_Crc_L
                mSendByteDt(mSendByteDt.Length - 2) = v_Crc_L
                mSendByteDt(mSendByteDt.Length - 1) = v_Crc_U
            Else
                ' ReDim Preserve to an upper bound of Length+1 adds exactly two slots.
                ReDim Preserve mSendByteDt(mSendByteDt.Length + 1)
                mSendByteDt(mSendByteDt.Length - 2) = v_Crc_L
                mSendByteDt(mSendByteDt.Length - 1) = v_Crc_U
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
