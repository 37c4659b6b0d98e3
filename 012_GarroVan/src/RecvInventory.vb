''' <summary>
''' Parses an inventory reply. After RecvDataBlock has unescaped the payload, an OK response yields
''' status, collision position and DSFID from mDt(0)–mDt(2) and an 8-byte UID from mDt(3)–mDt(10).
''' </summary>
Public Class RecvInventory
    Inherits RecvDataBlock

    Private mReadData() As Byte
    Private mStatus As Integer = 0
    Private mCollPos As Byte
    Private mDSFID As Byte
    Private mUID() As Byte

    ReadOnly Property ReadData() As Byte()
        Get
            Return mReadData
        End Get
    End Property

    Sub New()
        Try
            ' ReadData is sized to 1024 bytes but this class never fills it.
            ReDim mReadData(1023)
        Catch ex As Exception

        End Try
    End Sub


    Public Overrides Sub SetRecvData(ByVal dt As Byte())
        Try

            MyBase.SetRecvData(dt)

            If mResponseFlg Then
                mStatus = mDt(0)
                mCollPos = mDt(1)
                mDSFID = mDt(2)
                ReDim mUID(7)
                Array.Copy(mDt, 3, mUID, 0, mUID.Length)

            End If

        Catch ex As Exception

        End Try
    End Sub

    Function FormatUID() As String
        Try
            Dim w_str As String = ""
            For i As Integer = 0 To mUID.Length - 1
                ' Each byte becomes two uppercase hex digits, space-separated; with mUID still
                ' Nothing the Catch returns an empty string.
                w_str &= " " & Hex(mUID(i)).PadLeft(2, "0")
            Next

            Return Trim(w_str)
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
