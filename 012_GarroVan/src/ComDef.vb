''' <summary>
''' Shared protocol constants and two frame helpers for the reader commands and replies built
''' elsewhere in this code. ComDefGL holds the control bytes, the fixed sequence value 100 and the
''' card command codes that the command classes write into each frame. CalculateCRC produces the
''' 16-bit checksum that CommandCardAccess appends to outgoing frames. isDataBlockFmtCheck accepts a
''' received packet only when it starts with that sequence value and ends with DLE ETX. ComDef holds
''' enums for the operating mode and the time-set behaviour.
''' </summary>
Public Class ComDefGL

    '===================================== 制御コード ==============================
    Public Const STX As Byte = &H2
    Public Const ETX As Byte = &H3
    ''' <summary>
    ''' DLE is also the escape byte: outgoing frames send any 0x10 in the CRC or in written data
    ''' twice, and RecvDataBlock drops the second byte of each doubled pair.
    ''' </summary>
    Public Const DLE As Byte = &H10
    Public Const NAK As Byte = &H15

    '===================================== 共通定数 ==============================
    Public Const COMMAND_RENBAN As Byte = 100

    '========================= コマンドコード定義　　　　 ==============================
    Public Const CMD_INVENTORY As Byte = 1
    Public Const CMD_READ_SINGLE_BLOCK As Byte = 32
    Public Const CMD_WRITE_SINGLE_BLOCK As Byte = 33
    Public Const CMD_READ_MULTIPLE_BLOCK As Byte = 35
    Public Const CMD_GET_SYSTEM_INFORMATION As Byte = 43
    Public Const CMD_PRESENT_PASSWORD As Byte = 179             'パスワード送信

End Class

Public Module ComFuncGL


    '************************************************************
    Public Const CRC_POLYNOM As Integer = &H8408
    ''' <summary>
    ''' CalculateCRC returns this preset unchanged for an empty array, and also when the loop
    ''' throws.
    ''' </summary>
    Public Const CRC_PRESET As Integer = &HFFFF

    ''' <summary>
    ''' CRC計算
    ''' </summary>
    ''' <param name="dt">CRCを計算するByteArray</param>
    ''' <returns>計算したCRC値</returns>
    ''' <remarks></remarks>
    Public Function CalculateCRC(ByVal dt As Byte()) As Long
        Dim i As Integer
        Dim j As Integer
        Dim w_Crc As Long
        Try
            w_Crc = CRC_PRESET
            For i = 0 To dt.Length - 1
                ' Reflected CRC-16: each byte is XORed into the low end, then shifted right eight
                ' times, with 0x8408 (0x1021 bit-reversed) XORed in whenever the bit shifted out
                ' is 1. No final inversion follows.
                w_Crc = w_Crc Xor dt(i)
                For j = 0 To 7
                    If (w_Crc And &H1) <> 0 Then
                        w_Crc = (w_Crc \ 2) Xor CRC_POLYNOM
                    Else
                        w_Crc = w_Crc \ 2
                    End If
                Next
            Next

            Return w_Crc
        Catch ex As Exception
            Return CRC_PRESET
        End Try
    End Function

    ''' <summary>
    '''   データブロックの1パケットを受信した時のフォーマットチェック
    ''' </summary>
    ''' <param name="dt">フォーマットをチェックするパケット データブロック</param>
    ''' <returns>True  フォーマットＯＫ　　False  フォーマットＮＧ</returns>
    ''' <remarks></remarks>
    Public Function isDataBlockFmtCheck(ByVal dt As Byte()) As Object
        Try
            Dim Length As Integer = dt.Length
            ' And does not short-circuit, so all three indexes are read; an empty or one-byte
            ' array throws and the Catch reports False.
            If dt(0) = ComDefGL.COMMAND_RENBAN And _
               dt(Length - 2) = ComDefGL.DLE And _
               dt(Length - 1) = ComDefGL.ETX Then
                Return True

            Else

                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function


End Module

''' <summary>
''' 動作モード等の定義（PGRFID.config RfidSetting）
''' </summary>
Public Class ComDef

    ''' <summary>
    ''' 動作モード（PGMode）
    ''' </summary>
    Public Enum PG_MODE
        ''' <summary>SVモード（既定）</summary>
        SVMODE = 0
        ''' <summary>Norvozo連携（TCP）</summary>
        NORVOZO51 = 1
        ''' <summary>Norvozo連携（UDP）</summary>
        NORVOZO52UPPER = 2
    End Enum

    ''' <summary>
    ''' 測定器の時刻が未来の場合の動作（TimeSetMode）
    ''' </summary>
    Public Enum IniTimeSetMode
        ''' <summary>メッセージで知らせるのみ（既定）</summary>
        Notification = 0
        ''' <summary>測定器の時計を設定する</summary>
        TimeSet = 1
    End Enum

End Class
