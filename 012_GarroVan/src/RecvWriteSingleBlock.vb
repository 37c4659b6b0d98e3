''' <summary>
''' Parses the write reply: after the base parse, an OK response stores status and flag from mDt(0)
''' and mDt(1).
''' </summary>
Public Class RecvWriteSingleBlock
    Inherits RecvDataBlock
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
