''' <summary>
''' Parses an inventory reply laid out for RecvDataBlock2. The base parse runs first, then dt(9) is
''' checked again and its error fields overwrite the base's. So for dt(9) of 1 or 3, ErrStatus ends
''' as dt(9) rather than dt(4), with flag and code from dt(10) and dt(11). On an OK response the tag
''' fields come from mDt(15) onward, which is dt(21) onward.
''' </summary>
Public Class RecvInventory2
    Inherits RecvDataBlock2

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
            ReDim mReadData(1023)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The base parser is called first. The error kind comes from dt(9), and the error fields come
    ''' from dt(9) to dt(11).
    ''' </summary>
    Public Overrides Sub SetRecvData(ByVal dt As Byte())
        Try
            MyBase.SetRecvData(dt)

            Select Case dt(9)
                Case 1
                    mResponseFlg = False
                    mErrType = em_ErrType.CONNECT_ERR_TYPE
                    mErrStatus = dt(9)
                Case 3
                    mResponseFlg = False
                    mErrType = em_ErrType.RETURN_CODE_TYPE
                    mErrStatus = dt(9)
                    mErrFlg = dt(10)
                    mErrCode = dt(11)
            End Select

            If mResponseFlg Then
                ' mDt holds dt(9)+8 bytes, so reaching mDt(25) needs dt(9) of at least 18, and the
                ' UID is fully copied from the reply only when dt(9) is 20 or more.
                mStatus = mDt(15)
                mCollPos = mDt(16)
                mDSFID = mDt(17)
                ReDim mUID(7)
                Array.Copy(mDt, 18, mUID, 0, mUID.Length)

            End If

        Catch ex As Exception

        End Try
    End Sub

    Function FormatUID() As String
        Try
            Dim w_str As String = ""
            For i As Integer = 0 To mUID.Length - 1
                w_str &= " " & Hex(mUID(i)).PadLeft(2, "0")
            Next

            Return Trim(w_str)
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
