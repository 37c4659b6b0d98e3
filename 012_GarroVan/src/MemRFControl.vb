' Holds a 16-byte memory image through MemBase and decodes two one-byte access flags from it, one
' for the device side and one for the host side. Each flag gets an enum and a display string.
' CalcData must run after the inherited buffer holds data. The three SetBaseCmd_ methods build
' command &H78 frames that read or write these flags. Their payload is five fixed header bytes,
' then two address bytes, then the value bytes for writes.
Partial Public Class MemRFControl
    Inherits MemBase

    ''' <summary>
    ''' DEVICE_SIDE numbers EEPROM_ACCESS_OK as 1, while HOST_SIDE numbers it 0. The same raw byte
    ''' therefore decodes to opposite meanings on each side.
    ''' </summary>
    Public Enum DEVICE_SIDE
        EEPROM_ACCESS_OK = 1
        DEVICE_ONLY = 0
    End Enum

    Public Enum HOST_SIDE
        EEPROM_ACCESS_OK = 0
        DEVICE_ONLY = 1
    End Enum


#Region "  DecData              "
    ''' <summary>
    ''' Byte offsets inside the 16-byte image: the device flag is at 0 and the host flag at 4, each
    ''' one byte wide.
    ''' </summary>
    Public Const MEM_ADDRESS_DeviceSide As Integer = &H0
    Public Const MEM_ADDRESS_HostSide As Integer = &H4

    Public Const MEM_SIZE_DeviceSide As Integer = 1
    Public Const MEM_SIZE_HostSide As Integer = 1

#End Region

#Region "      定義        "

#Region "       変数        "

    Private mDeviceSide As DEVICE_SIDE     '※
    Private mHostSide As HOST_SIDE      '※
#End Region

#End Region

#Region "       Propaty        "

    '' Propaty
    Public ReadOnly Property DeviceSide() As DEVICE_SIDE
        Get
            Return mDeviceSide
        End Get
    End Property

    ''
    Public ReadOnly Property DeviceSideDisp() As String
        Get
            ' Any raw value other than 0 or 1 matches neither case and yields an empty string.
            ' HostSideDisp behaves the same way.
            Select Case mDeviceSide
                Case DEVICE_SIDE.DEVICE_ONLY
                    Return "デバイス占有"
                Case DEVICE_SIDE.EEPROM_ACCESS_OK
                    Return "EEPROMアクセス許可"
            End Select
            Return ""
        End Get
    End Property

    '' Propaty
    Public ReadOnly Property HostSide() As HOST_SIDE
        Get
            Return mHostSide
        End Get
    End Property

    ''
    Public ReadOnly Property HostSideDisp() As String
        Get
            Select Case mHostSide
                Case HOST_SIDE.EEPROM_ACCESS_OK
                    Return "EEPROMアクセス許可"
                Case HOST_SIDE.DEVICE_ONLY
                    Return "デバイス占有"
            End Select
            Return ""
        End Get
    End Property

#End Region

#Region "       Construct        "

    Public Sub New()
        ' Sizes the inherited buffer to 16 bytes, the same figure MemByteSize reports.
        MyBase.New(16)         '　指定バイト数
    End Sub

#End Region

#Region "       Public        "

    Public Overrides Function MemByteSize() As Integer
        Return 16
    End Function

    Public Overrides Function MemByteAddress() As Integer
        Return 16
    End Function

    ' データの計算
    Public Sub CalcData()
        Try
            ' GetIntValue's integer is converted straight to the enum, with no range check.
            ' Exceptions are swallowed. If the second read throws, mDeviceSide is already updated
            ' while mHostSide keeps its previous value.
            mDeviceSide = GetIntValue(MEM_ADDRESS_DeviceSide, MEM_SIZE_DeviceSide)
            mHostSide = GetIntValue(MEM_ADDRESS_HostSide, MEM_SIZE_HostSide)


        Catch ex As Exception

        End Try
    End Sub

    ''
    Public Sub SetBaseCmd_GetDeviceSide(ByRef SendCommand As BaseCmd)
        Try
            ' The read address comes from the host-side offset (4). The ComFunc split places it in
            ' bytes 5 and 6.
            Dim CmdBuf As Integer = MemRFControl.MEM_ADDRESS_HostSide

            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78
            SendCommand.DataLength = &H7
            '
            Dim DataBuf(SendCommand.DataLength - 1) As Byte
            DataBuf(0) = &HFF
            DataBuf(1) = &H81
            DataBuf(2) = &H8
            DataBuf(3) = &HB
            DataBuf(4) = &H20
            '
            DataBuf(5) = ComFunc.LowerValue(CmdBuf)
            DataBuf(6) = ComFunc.UpperValue(CmdBuf)
            SendCommand.Data = DataBuf

        Catch ex As Exception

        End Try
    End Sub

    ''
    Public Sub SetBaseCmd_UpdateHostSide(ByRef SendCommand As BaseCmd, ByVal HostValue As HOST_SIDE)
        Try
            ' Writes address literal 5. The 11-byte payload is five header bytes, address bytes 5
            ' and 6, the flag value at index 7, and three zero bytes.
            Dim CmdBuf As Integer = 5

            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78
            SendCommand.DataLength = &HB
            '
            Dim DataBuf(SendCommand.DataLength - 1) As Byte
            DataBuf(0) = &HFF
            DataBuf(1) = &H82
            DataBuf(2) = &H3
            DataBuf(3) = &H4B
            DataBuf(4) = &H21
            '
            DataBuf(5) = ComFunc.LowerValue(CmdBuf)
            DataBuf(6) = ComFunc.UpperValue(CmdBuf)
            ' The enum's numeric value is sent as one byte. For example, HOST_SIDE.DEVICE_ONLY
            ' puts 1 at index 7.
            DataBuf(7) = CByte(HostValue)
            DataBuf(8) = 0
            DataBuf(9) = 0
            DataBuf(10) = 0
            SendCommand.Data = DataBuf

        Catch ex As Exception

        End Try
    End Sub

    ''
    Public Sub SetBaseCmd_UpdateDevice(ByRef SendCommand As BaseCmd, ByVal DeviceValue As DEVICE_SIDE)
        Try
            ' Same layout as the host-side write, but it targets address literal 4 and sends a
            ' DEVICE_SIDE value. For example, EEPROM_ACCESS_OK sends 1.
            Dim CmdBuf As Integer = 4

            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78
            SendCommand.DataLength = &HB
            '
            Dim DataBuf(SendCommand.DataLength - 1) As Byte
            DataBuf(0) = &HFF
            DataBuf(1) = &H82
            DataBuf(2) = &H3
            DataBuf(3) = &H4B
            DataBuf(4) = &H21
            '
            DataBuf(5) = ComFunc.LowerValue(CmdBuf)
            DataBuf(6) = ComFunc.UpperValue(CmdBuf)
            DataBuf(7) = CByte(DeviceValue)
            DataBuf(8) = 0
            DataBuf(9) = 0
            DataBuf(10) = 0
            SendCommand.Data = DataBuf

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
