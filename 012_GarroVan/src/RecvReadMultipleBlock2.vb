''' <summary>
''' Parses a multiple-block read reply in the RecvDataBlock2 layout. An OK response takes status
''' from mDt(9) and flag from mDt(10), i.e. dt(15) and dt(16), plus BlockSuu*4 bytes of block data.
''' </summary>
Public Class RecvReadMultipleBlock2
    Inherits RecvDataBlock2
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
                mStatus = mDt(9)
                mFlg = mDt(10)
                ' The copy starts at mDt(10), so the flag byte is also ReadData(0).
                Array.Copy(mDt, 10, mReadData, 0, mBlockSuu * 4)
            End If


        Catch ex As Exception

        End Try
    End Sub


End Class
