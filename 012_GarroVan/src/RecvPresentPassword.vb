''' <summary>
''' Parses the password reply: after the base parse, an OK response stores the status and flag from
''' the first two payload bytes. ReadData is allocated at 1024 bytes but never filled.
''' </summary>
Public Class RecvPresentPassword
    Inherits RecvDataBlock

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
                mStatus = mDt(0)
                mFlg = mDt(1)
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
