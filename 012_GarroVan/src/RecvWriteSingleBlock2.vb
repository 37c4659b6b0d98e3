''' <summary>
''' Parses the write reply: on an OK response, status and flag come from mDt(0) and mDt(1), which
''' RecvDataBlock2 fills from dt(6) and dt(7).
''' </summary>
Public Class RecvWriteSingleBlock2
    Inherits RecvDataBlock2
    Private mStatus As Integer
    Private mFlg As Integer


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
