' Declares interop types for native audio and COM calls: a sequentially laid-out structure for
' volume notification data and a flags enum of COM class-context values that can be combined
' bitwise.
Imports System
Imports System.Runtime.InteropServices

Imports GarroVan.MMDeviceApi

Namespace MMDeviceApi
<StructLayout(LayoutKind.Sequential)> _
Public Structure AUDIO_VOLUME_NOTIFICATION_DATA
   Public guidEventContext As Guid
   Public bMuted As Boolean
   Public fMasterVolume As Single
   Public nChannels As UInteger
   Public afChannelVolumes As Single
End Structure

<Flags()> _
Public Enum CLSCTX
    uint = 0
    INPROC_SERVER = 1
    INPROC_HANDLER = 2
    LOCAL_SERVER = 4
    INPROC_SERVER16 = 8
    REMOTE_SERVER = &H10
    INPROC_HANDLER16 = &H20
    RESERVED1 = &H40
    RESERVED2 = &H80
    RESERVED3 = &H100
    RESERVED4 = &H200
    NO_CODE_DOWNLOAD = &H400
    RESERVED5 = &H800
    NO_CUSTOM_MARSHAL = &H1000
    ENABLE_CODE_DOWNLOAD = &H2000
    NO_FAILURE_LOG = &H4000
    DISABLE_AAA = &H8000
    ENABLE_AAA = &H10000
    FROM_DEFAULT_CONTEXT = &H20000
    INPROC = &H3
    ''' <summary>
    ''' Combined masks: INPROC is 1 or 2, SERVER is 1 or 4 or &amp;H10, and ALL adds INPROC_HANDLER
    ''' (2) to SERVER, giving &amp;H17.
    ''' </summary>
    SERVER = &H15
    ALL = &H17
End Enum
End Namespace
