' Computes a 16-bit table-driven CRC with polynomial &H1021 over a string's character codes, and
' an 8-bit two's-complement checksum over a byte array. Init must fill the shared table before
' CRC16_Calculate reads it.
Imports System
''' <summary>
''' Class Variable Declaration
''' </summary>
''' <remarks>
''' ＳＶデータチェックサムクラス
''' </remarks>
Public Class SVHIDCheckSum

    '=================================================================================
    ' Module Variable
    '=================================================================================

#Region "Module Variable"

    Friend Shared CRC_CCITT_TABLE(255) As Integer
    Private Shared mInitFlg As Boolean = False
#End Region

    Public Shared Sub Init()
        Dim Code As Integer
        Dim I As Integer
        Dim J As Integer
        Dim nbyte As Integer
        If mInitFlg = False Then
            I = 1
            Do
                nbyte = (I - 1) * 256
                Code = 0
                J = 0
                Do
                    ' Compares the top CRC bit with the current data bit, which the doubling of
                    ' nbyte moves into bit 15. Worked case I=2: nbyte=256 reaches 32768 on the
                    ' eighth pass, so table(1) = &H1021.
                    If ((Code Xor nbyte) And 32768) = 32768 Then
                        Code = ((Code * 2) Xor &H1021S) And 65535
                    Else
                        Code = (Code * 2) And 65535
                    End If
                    nbyte = nbyte * 2
                    CRC_CCITT_TABLE(I - 1) = Code
                    J = J + 1
                Loop Until J > 7
                I = I + 1
            Loop Until I > 256
            mInitFlg = True
        End If
    End Sub

    Public Shared Function CRC16_Calculate(ByVal strData As String, Optional ByVal nStartValue As Integer = 0) As Integer
        Dim nCRC As Integer
        Dim nIndex As Integer
        Dim nLoop As Integer
        Dim nTmp1 As Integer
        Dim nTmp2 As Integer
        Dim strTmp As String

        nCRC = nStartValue
        nTmp1 = 0
        nTmp2 = 0

        For nLoop = 1 To strData.Length
            strTmp = Mid(strData, nLoop, 1)
            ' The CRC's high byte XOR the character code selects the table entry, and the low byte
            ' shifts up within 16 bits. Passing an earlier result as nStartValue continues one CRC
            ' across several pieces.
            nTmp1 = nCRC >> 8
            nIndex = nTmp1 Xor Asc(strTmp)
            nTmp2 = (nCRC << 8) And 65535
            nCRC = nTmp2 Xor CRC_CCITT_TABLE(nIndex)
        Next
        CRC16_Calculate = nCRC
    End Function

    Public Shared Function GetReportCheckSum(ByRef abData() As Byte) As Integer
        Dim nCheckSum As Integer
        Dim i As Integer
        nCheckSum = 0
        ' Byte 0 is skipped. For example, bytes 0x10 and 0x20 sum to 48, so 208 is returned, and
        ' 48 + 208 = 256, which is 0 modulo 256; a zero sum returns 0, not 256.
        For i = 1 To abData.Length - 1
            nCheckSum = nCheckSum + abData(i)
            nCheckSum = nCheckSum And &HFF
        Next i
        If nCheckSum <> 0 Then
            GetReportCheckSum = 256 - nCheckSum
        Else
            GetReportCheckSum = 0
        End If
    End Function
End Class
