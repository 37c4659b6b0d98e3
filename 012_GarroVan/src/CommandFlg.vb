''' <summary>
''' Packs flag bits into one byte; shared enum values put AFI and SELECT on bit 4 and NB_SLOT and
''' ADDRESS on bit 5.
''' </summary>
Public Class CommandFlg
    Enum EmIndex
        SUB_CARRIER_FLAG = 0
        DATA_RATE_FLAG = 1
        INVENTORY_FLAG = 2
        PROTOCOL_EXTENSION_FLAG = 3
        SELECT_FLAG = 4
        ADDRESS_FLAG = 5
        AFI_FLAG = SELECT_FLAG
        NB_SLOT_FLAG = ADDRESS_FLAG
        OPTION_FLAG = 6
    End Enum

    Private mFlg As New System.Collections.BitArray(8)

    Public Sub New()

    End Sub

    Public Sub SetBitOn(ByVal Index As EmIndex)
        mFlg(Index) = True
    End Sub

    Public Function GetFlg() As Byte
        Dim dt As Byte() = New Byte(1) {}
        ' Bit n becomes bit n of dt(0); bits 1 and 3 give &HA.
        mFlg.CopyTo(dt, 0)
        Return dt(0)
    End Function
End Class
