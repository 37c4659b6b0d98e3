''' <summary>
''' Passes the three card-command bytes 26 01 00 through the inherited SetSendByteDt, which yields a
''' 13-byte frame. It returns Nothing if that call throws.
''' </summary>
Public Class CommandInventory2
    Inherits CommandCardAccess2

    Public Function SendByteDt() As Byte()
        Dim aryByteDt(2) As Byte
        Try
            aryByteDt(0) = &H26
            aryByteDt(1) = &H1
            aryByteDt(2) = &H0
            Return SetSendByteDt(aryByteDt)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
