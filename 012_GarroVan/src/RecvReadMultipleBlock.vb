''' <summary>
''' Parses a multiple-block read reply into a buffer sized by the block count: an OK response takes
''' status and flag from mDt(0) and mDt(1) and 4 bytes per block from mDt(2).
''' </summary>
Public Class RecvReadMultipleBlock
    Inherits RecvDataBlock
    Protected mStatus As Integer = 0
    Protected mFlg As Integer = 0
    Protected mReadData() As Byte
    Protected mBlockSuu As Integer
    ReadOnly Property ReadData() As Byte()
        Get
            Return mReadData
        End Get
    End Property

    Public Sub New(ByVal BlockSuu As Integer)
        Try
            mBlockSuu = BlockSuu
            ReDim mReadData(mBlockSuu * 4 - 1)
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub SetRecvData(ByVal dt As Byte())
        Try

            MyBase.SetRecvData(dt)


            If mResponseFlg Then
                mStatus = mDt(0)
                mFlg = mDt(1)
                ' If mDt is too short the copy throws and ReadData keeps its zeros.
                Array.Copy(mDt, 2, mReadData, 0, mBlockSuu * 4)
            End If


        Catch ex As Exception

        End Try
    End Sub


End Class
