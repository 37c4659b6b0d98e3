''' <summary>
''' Builds the PRESENT_PASSWORD frame: base header, password number in bytes 8 and 9, the four
''' PASS_CODE bytes in 10–13, then the CRC from CommandCardAccess. mTxLen 8 sizes the buffer to
''' exactly 14 bytes before the CRC.
''' </summary>
Public Class CommandPresentPassword
    Inherits CommandCardAccess
    Private Const PASSWORD_NO As Byte = CByte(&H2)                           'パスワード番号
    Private PASSWORD1 As Byte = PASS_CODE(0)
    Private PASSWORD2 As Byte = PASS_CODE(1)
    Private PASSWORD3 As Byte = PASS_CODE(2)
    Private PASSWORD4 As Byte = PASS_CODE(3)

    Public Sub New()
        mFlg = &H2
        mCardCommand = ComDefGL.CMD_PRESENT_PASSWORD
        mTxLen = 8

    End Sub

    Public Function SendByteDt() As Byte()
        Try

            SetSendByteDt()


            mSendByteDt(8) = PASSWORD_NO
            mSendByteDt(9) = PASSWORD_NO
            mSendByteDt(10) = PASSWORD1
            mSendByteDt(11) = PASSWORD2
            mSendByteDt(12) = PASSWORD3
            mSendByteDt(13) = PASSWORD4
            CalculateCRC()


            Return mSendByteDt

        Catch ex As Exception
            ' Any exception yields Nothing.
            Return Nothing

        End Try
    End Function
End Class
