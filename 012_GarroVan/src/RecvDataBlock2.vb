''' <summary>
'''  PGFID 仕様　Ver3.6 受信データブロックの基本構成
''' </summary>
''' <remarks></remarks>
Public Class RecvDataBlock2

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
    ''' <summary>
    ''' Three bytes; SetRecvData does not write it.
    ''' </summary>
    Protected mCRC(2) As Byte 'CRCチェック 2Byte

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

    Public Overridable Sub SetRecvData(ByVal dt As Byte())
        Try
            mRenBan = dt(0)
            mCommandStatus = dt(1)
            ' The length comes from dt(9) plus 7, not from bytes 2–3; e.g. dt(9) = 3 gives 10.
            mDataLength = CInt(dt(9) + 7)

            ' With length 10 the buffer has 11 bytes and receives the 9 bytes dt(6)…dt(14). So
            ' mDt(k) equals dt(6+k) and its last two bytes stay 0; no DLE pairs are collapsed
            ' here.
            Dim w_dt As Byte() = New Byte(mDataLength) {}
            ' The source must hold at least dt(9)+12 bytes, or this copy throws and the Catch
            ' leaves ResponseFlg as it was.
            Array.Copy(dt, 6, w_dt, 0, mDataLength - 1)
            Dim arrList As New ArrayList(w_dt)
            mDt = arrList.ToArray(GetType(Byte))

            ' The error kind is chosen by dt(9) itself, while status, flag and code are read from
            ' dt(4)–dt(6); any other value leaves ResponseFlg as it was.
            Select Case CInt(dt(9))
                Case 1
                    mResponseFlg = False
                    mErrType = em_ErrType.CONNECT_ERR_TYPE
                    mErrStatus = dt(4)
                Case 3
                    mResponseFlg = False
                    mErrType = em_ErrType.RETURN_CODE_TYPE
                    mErrStatus = dt(4)
                    mErrFlg = dt(5)
                    mErrCode = dt(6)
            End Select

        Catch ex As Exception

        End Try
    End Sub

End Class
