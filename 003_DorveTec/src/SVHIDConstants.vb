''' <summary>
''' Shared values for the HID layer: Windows device-notification and device-enumeration codes, ASCII
''' control-byte codes with the bracketed tags SVHIDCommon uses to show and build reports, and the
''' report id and size. It also holds pipe-terminated action and address tokens and connection
''' status codes. GetWriteBuffer reads REPORT_SIZE to size every outgoing report, and
''' GetControlCharactor maps the numeric codes to their tags.
''' </summary>
Public Class SVHIDConstants
    ''' <summary>
    ''' These match the Win32 values for the WM_DEVICECHANGE message, its arrival and removal
    ''' events, and the RegisterDeviceNotification and SetupDi flags.
    ''' </summary>
    Public Const WM_DEVICECHANGE As Integer = 537 '/* 0x0219 */
    Public Const DBT_DEVICEARRIVAL As Integer = 32768 '/* 0x8000 */
    Public Const DBT_DEVICEREMOVECOMPLETE As Integer = 32772 '/* 0x8004 */
    Public Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5
    Public Const DBT_DEVTYP_HANDLE As Integer = 6
    Public Const DEVICE_NOTIFY_ALL_INTERFACE_CLASSES As Integer = 4
    Public Const DEVICE_NOTIFY_SERVICE_HANDLE As Integer = 1
    Public Const DEVICE_NOTIFY_WINDOW_HANDLE As Integer = 0
    Public Const DIGCF_PRESENT As Integer = 2
    Public Const DIGCF_DEVICEINTERFACE As Integer = 16

    'コントロール
    Public Const CTL_SOH As Integer = 1
    Public Const CTL_STX As Integer = 2
    Public Const CTL_ETX As Integer = 3
    Public Const CTL_EOT As Integer = 4
    Public Const CTL_ENQ As Integer = 5
    Public Const CTL_ACK As Integer = 6
    Public Const CTL_LF As Integer = 10
    Public Const CTL_CR As Integer = 13
    Public Const CTL_NAK As Integer = 21
    Public Const CTL_SYN As Integer = 22
    Public Const CTL_ETB As Integer = 23
    Public Const CTL_CAN As Integer = 24

    ''' <summary>
    ''' EOF has no tag, so GetControlCharactor shows it as "[26]".
    ''' </summary>
    Public Const CTL_EOF As Integer = 26


    ''' <summary>
    ''' Both codes are above 31, so GetByteToString treats these bytes as text rather than control
    ''' bytes, and their tags below are not produced by GetControlCharactor.
    ''' </summary>
    Public Const CTL_0x91 As Integer = 145
    Public Const CTL_0x92 As Integer = 146

    Public Const CTL_C As Integer = 67

    'レポートID
    Public Shared REPORT_ID As Integer = &H0
    ''' <summary>
    ''' REPORT_ID and REPORT_SIZE are Shared fields, not Const, so code can reassign them at run
    ''' time. GetWriteBuffer reads REPORT_SIZE on every call; 0x40 gives 64-byte reports.
    ''' </summary>
    Public Shared REPORT_SIZE As Integer = &H40

    'コントロール
    Public Const CTL_SOH_STR As String = "[SOH]"
    ''' <summary>
    ''' GetWriteBuffer compares whole command strings against these tags, and only "[EOT]" and
    ''' "[ENQ]" are turned back into bytes.
    ''' </summary>
    Public Const CTL_STX_STR As String = "[STX]"
    Public Const CTL_ETX_STR As String = "[ETX]"
    Public Const CTL_EOT_STR As String = "[EOT]"
    Public Const CTL_ENQ_STR As String = "[ENQ]"
    Public Const CTL_ACK_STR As String = "[ACK]"
    Public Const CTL_LF_STR As String = "[LF]"
    Public Const CTL_CR_STR As String = "[CR]"
    Public Const CTL_NAK_STR As String = "[NAK]"
    Public Const CTL_ETB_STR As String = "[ETB]"
    Public Const CTL_SYN_STR As String = "[SYN]"
    Public Const CTL_CAN_STR As String = "[CAN]"
    Public Const CTL_0x91_STR As String = "[0x91]"
    Public Const CTL_0x92_STR As String = "[0x92]"

    'アクション
    Public Const ACTION_W As String = "W|"
    Public Const ACTION_R As String = "R|"

    'アドレス
    Public Const ADDRESS_TOKEN_F As String = "F|"
    ''' <summary>
    ''' Tokens are compared as exact, case-sensitive text, so "M|" and "m|" are distinct; the _Small
    ''' suffix marks the lower-case letter.
    ''' </summary>
    Public Const ADDRESS_TOKEN_L As String = "L|"
    Public Const ADDRESS_TOKEN_K As String = "K|"
    Public Const ADDRESS_TOKEN_M As String = "M|"
    Public Const ADDRESS_TOKEN_m_Small As String = "m|"
    Public Const ADDRESS_TOKEN_e_Small As String = "e|"
    Public Const ADDRESS_TOKEN_U As String = "U|"
    Public Const ADDRESS_TOKEN_D As String = "D|"
    Public Const ADDRESS_TOKEN_T As String = "T|"
    Public Const ADDRESS_TOKEN_S As String = "S|"
    Public Const ADDRESS_TOKEN_c_Small As String = "c|"
    Public Const ADDRESS_TOKEN_n_small As String = "n|"
    Public Const ADDRESS_TOKEN_b_small As String = "b|"
    Public Const ADDRESS_TOKEN_a_small As String = "a|"
    Public Const ADDRESS_TOKEN_k_small As String = "k|"
    Public Const ADDRESS_TOKEN_o_small As String = "o|"
    Public Const ADDRESS_TOKEN_p_small As String = "p|"
    Public Const ADDRESS_TOKEN_q_small As String = "q|"
    Public Const ADDRESS_TOKEN_r_small As String = "r|"
    Public Const ADDRESS_TOKEN_s_small As String = "s|"
    Public Const ADDRESS_TOKEN_I As String = "I|"
    Public Const ADDRESS_TOKEN_J As String = "J|"

    ''' <summary>
    ''' These status codes are mutable Shared fields rather than constants.
    ''' </summary>
    Public Shared HID_CONNECT_STATUS_OK As Integer = 1
    Public Shared HID_CONNECT_STATUS_NG As Integer = -1

End Class
