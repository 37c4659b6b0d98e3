''' <summary>
''' Parses the password reply in the RecvDataBlock2 layout, where mDt(k) is dt(6+k): an OK response
''' reads status from mDt(7) and flag from mDt(9), i.e. dt(13) and dt(15).
''' </summary>
Public Class RecvPresentPassword2
    Inherits RecvDataBlock2

    Private mReadData() As Byte
    Private mStatus As Integer = 0
    Private mFlg As Integer

    ReadOnly Property ReadData() As Byte()
        Get
            Return mReadData
        End Get
    End Property

    Sub New()
        Try
            ReDim mReadData(1023)
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub SetRecvData(ByVal dt As Byte())
        Try

            MyBase.SetRecvData(dt)

            If mResponseFlg Then
                mStatus = mDt(7)
                mFlg = mDt(9)
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
