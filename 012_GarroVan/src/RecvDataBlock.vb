''' <summary>
'''  PGFID 仕様　Ver3.6 受信データブロックの基本構成
''' </summary>
''' <remarks></remarks>
Public Class RecvDataBlock

    Enum em_ErrStatus
        NO_CARD = 1
        CRC_ERROR = 2
        COLLISION_ERROR = 3
    End Enum

    Enum em_ErrType
        RETURN_CODE_TYPE = 0        '標準エラー
        CONNECT_ERR_TYPE = 1          '通信エラー
    End Enum

    Protected mRenBan As Integer '連番 1Byte 0～255
    Protected mCommandStatus As Integer 'コマンドステータス 2Byte
    Protected mDataLength As Integer 'データ長 2Byte
    Protected mDt As Byte()  '受信データ ?Byte
    Protected mCRC(1) As Byte 'CRCチェック 2Byte

    Protected mResponseFlg As Boolean = True  'レスポンスのＯＫ、ＮＧ　True OK; False NG

    Protected mErrType As em_ErrType  'エラータイプ　0:標準エラー  1:通信エラー



    Public Const DATA_LENGTH_IF_ERROR_CODE As Integer = 3
    Public Const DATA_LENGTH_IF_CONNECT_ERROR As Integer = 1

    '=================================== エラーコード ====================================

    Protected mErrStatus As Byte = 0      'BtStatus エラーステータス
    Protected mErrFlg As Byte             'Flg     エラーフラグ　仕様書によると処理結果不明と書いている
    Protected mErrCode As Byte            'コマンドステータスはタグ応答の場合はタグが応答した再の BtStatus を表し、それ以外の場合は全て0。

    '=========================================================================================

#Region " プロパティ項目 通信エラー  "
    ReadOnly Property ErrStatus() As Byte
        Get
            Return mErrStatus
        End Get
    End Property

    ReadOnly Property ResponseFlg() As Boolean
        Get
            Return mResponseFlg
        End Get
    End Property

    ReadOnly Property ErrType() As em_ErrType
        Get
            Return mErrType
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Reads dt(0) as the sequence number, dt(1) as the status, dt(2) and dt(3) as the data length,
    ''' and the payload from dt(4). Exceptions are swallowed, leave earlier field values and set ResponseFlg to False.
    ''' </summary>
    Public Overridable Sub SetRecvData(ByVal dt As Byte())
        Try
            mRenBan = dt(0)
            mCommandStatus = dt(1)
            mDataLength = dt(3) * 256 + dt(2)

            Dim w_dt As Byte() = New Byte(mDataLength * 2) {}
            Array.Copy(dt, 4, w_dt, 0, Math.Min(w_dt.Length, dt.Length - 4))
            Dim arrList As New ArrayList(w_dt)

            ' Each doubled DLE collapses to one. Because the index moves past a removal, a run of
            ' four DLE bytes becomes two.
            Dim w_RecCnt As Integer = 1
            Dim w_EscCnt As Integer = 0
            While w_RecCnt < (arrList.Count)
                If CByte(arrList(w_RecCnt)) = ComDefGL.DLE And CByte(arrList(w_RecCnt - 1)) = ComDefGL.DLE Then
                    arrList.RemoveAt(w_RecCnt)
                    If w_RecCnt <= mDataLength Then w_EscCnt += 1
                End If
                w_RecCnt += 1
            End While

            ReDim mDt(mDataLength * 2)
            mDt = arrList.ToArray(GetType(Byte))

            ' Only the first mDataLength unescaped bytes are kept as the payload.
            ReDim Preserve mDt(mDataLength - 1)

            ' A 1-byte payload is a communication error and a 3-byte payload is a standard error.
            ' mResponseFlg starts True and is never set back, so an instance keeps False after an
            ' error.
            Select Case mDataLength
                Case 1
                    mResponseFlg = False
                    mErrType = em_ErrType.CONNECT_ERR_TYPE
                    ' Error bytes come from the raw dt, not from the unescaped payload.
                    mErrStatus = dt(4)
                Case 3
                    mResponseFlg = False
                    mErrType = em_ErrType.RETURN_CODE_TYPE
                    mErrStatus = dt(4)
                    mErrFlg = dt(5)
                    mErrCode = dt(6)
            End Select


            Array.Copy(dt, 4 + mDataLength + w_EscCnt, mCRC, 0, mCRC.Length)

        Catch ex As Exception
            mResponseFlg = False
        End Try
    End Sub

End Class
