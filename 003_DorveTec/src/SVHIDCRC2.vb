' Norrera.SVHIDCS: the maker's own CRC helper library, written here with only the members
' clsImageMng calls. The CCITT table (polynomial &H1021) is SVHIDCheckSum's CRC_CCITT_TABLE.
Namespace Global.Norrera.SVHIDCS

    ''' <summary>
    ''' CRC の初期値
    ''' </summary>
    Public Enum InitialCrcValue
        Zeros = 0
    End Enum

    Public Class SVHIDCRC2

        Private mInitialValue As Integer = 0

        ''' <summary>
        ''' 初期値を設定し、CCITT 表を準備する
        ''' </summary>
        Public Sub Crc16Ccitt(ByVal prmInitialValue As InitialCrcValue)
            mInitialValue = prmInitialValue
            DorveTec.SVHIDCheckSum.Init()
        End Sub

        ''' <summary>
        ''' バイト配列の CRC を下位バイト、上位バイトの順で返す
        ''' </summary>
        Public Function ComputeChecksumBytes(ByVal bData As Byte()) As Byte()
            Dim nCRC As Integer = mInitialValue
            For Each b As Byte In bData
                nCRC = ((nCRC << 8) And 65535) Xor DorveTec.SVHIDCheckSum.CRC_CCITT_TABLE((nCRC >> 8) Xor b)
            Next
            Return BitConverter.GetBytes(CUShort(nCRC))
        End Function

    End Class

End Namespace
