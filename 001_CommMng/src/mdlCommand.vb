' Defines the command words exchanged over the client sockets as mutable module properties. Many
' words come paired with a byte array encoded in Shift-JIS for sending. Every word here is ASCII,
' so Shift-JIS gives one byte per character, and these bytes match what clientHandler's UTF-8
' decoding reads back. For example, "UNLOAD" becomes 6 bytes. Several words have no byte form in
' this module.
Imports System.Net.Sockets
Imports System.Text
Imports LogLib

Module mdlCommand

    ''' <summary>
    ''' EOT文字
    ''' </summary>
    Public Property Rep As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(ChrW(4))

    ''' <summary>
    ''' Module properties are initialised in declaration order. Each byte array is therefore encoded
    ''' once from its string's value at that moment. Assigning UNLOAD = "STOP" later still leaves
    ''' CommandUnload holding the bytes of "UNLOAD".
    ''' </summary>
    Public Property UNLOAD As String = "UNLOAD"
    Public Property CommandUnload As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(UNLOAD)

    Public Property MeterInfoSend As String = "SendInfo"
    ''' <summary>
    ''' Holds the 8 bytes of "SendInfo", taken from MeterInfoSend.
    ''' </summary>
    Public Property CmmandSetIno As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(MeterInfoSend)

    ''' <summary>
    ''' These six words have no byte array in this module.
    ''' </summary>
    Public Property MeterConnect As String = "MeterConnect"
    Public Property MeterReadEnd As String = "MeterReciveEnd"
    Public Property MeterWriteEnd As String = "MeterWriteEnd"
    Public Property MeterSettingReadEnd As String = "SettingReadEnd"
    Public Property PatientReadEnd As String = "PatientReadEnd"
    Public Property MeterClearEnd As String = "ClearEnd"

    Public Property RevisionReadEnd As String = "RevisionReadEnd"
    Public Property RevisionReadCancel As String = "RevisionReadCancel"
    ''' <summary>
    ''' The end and cancel words each get their own byte form, so the two can be told apart when
    ''' sent.
    ''' </summary>
    Public Property CmdRevisionReadEnd As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(RevisionReadEnd)
    Public Property CmdRevisionReadCancel As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(RevisionReadCancel)


    Public Property SerialReadEnd As String = "SerialReadEnd"

    ''' <summary>
    ''' The text is "ReadStart", not the property name; matches go by the value.
    ''' </summary>
    Public Property SerialReadStart As String = "ReadStart"
    Public Property CmdReadStart As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(SerialReadStart)

    Public Property PatientReadStart As String = "PatientRead"
    Public Property CmdReadPatientStart As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(PatientReadStart)

    Public Property WriteStart As String = "WriteStart"
    Public Property CmdSettingWriteStart As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(WriteStart)

    Public Property WriteEditSetting As String = "WriteEditSetting"
    Public Property CmdEditSettingWriteStart As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(WriteEditSetting)

    Public Property ModeDataRecive As String = "ModeDataRecive"
    Public Property CmdModeDataRecive As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(ModeDataRecive)

    Public Property SettingReadStart As String = "SettingReadStart"
    Public Property CmdSettingReadStart As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(SettingReadStart)

    Public Property RequestInfo As String = "RequestInfo"
    Public Property CmdRequestInfo As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(RequestInfo)

    ''' <summary>
    ''' ShowSetting and MeterSetting further down both hold "SHOW", so CmdShow carries the same
    ''' bytes for either one.
    ''' </summary>
    Public Property ShowSetting As String = "SHOW"
    Public Property CmdShow As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(ShowSetting)

    ''' <summary>
    ''' "CLEAR" differs from MeterClearEnd's "ClearEnd", so the two do not match each other.
    ''' </summary>
    Public Property MeterClear As String = "CLEAR"
    Public Property CmdClear As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(MeterClear)

    Public Property ImageWriteStart As String = "ImageWriteStart"
    Public Property CmdImageWriteing As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(ImageWriteStart)

    ''' <summary>
    ''' None of these seven words has a byte form here. ProcEnd ("ProcEnd") is a different text from
    ''' ProcessEnd ("ProcessEnd").
    ''' </summary>
    Public Property SerialMode As String = "MODESIRIAL"
    Public Property PatientSelect As String = "MODESELECT"
    Public Property MeterSetting As String = "SHOW"
    Public Property MeterSettingEdit As String = "EDIT"
    Public Property ProcEnd As String = "ProcEnd"
    Public Property FileDetect As String = "FileDetect"
    Public Property OpenImageSet As String = "IMAGE_SETTING"

    Public Property RevisionRead As String = "RevisionRead"
    Public Property CmdRevisionRead As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(RevisionRead)

    ''' <summary>
    ''' The four clear words use upper case with underscores, unlike most other words here.
    ''' </summary>
    Public Property NameClear As String = "NAME_CLEAR"
    Public Property CmdNameClear As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(NameClear)

    Public Property CustomImageClear As String = "IMAGE_CLEAR"
    Public Property CmdCustomImageClear As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(CustomImageClear)

    Public Property AllConfigClear As String = "CONFIG_CLEAR"
    Public Property CmdAllConfigClear As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(AllConfigClear)

    Public Property AllClear As String = "ALL_CLEAR"
    Public Property CmdAllClear As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(AllClear)

    ''' <summary>
    ''' OpenBgSetting has the same text, "BGShow", as BgSetting, so a comparison against either
    ''' matches the same message.
    ''' </summary>
    Public Property OpenBgSetting As String = "BGShow"
    Public Property ProcessEnd As String = "ProcessEnd"
    Public Property CmdProcessEnd As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(ProcessEnd)

    Public Property ProcessCancel As String = "ProcessCancel"
    Public Property CmdProcessCancel As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(ProcessCancel)


    Public Property EditCancel As String = "EditCancel"
    Public Property CmdEditCancel As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(EditCancel)

    Public Property CommReady As String = "CommReady"
    Public Property CmdCommReady As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(CommReady)

    ''' <summary>
    ''' The five communication-control words have no byte form in this module.
    ''' </summary>
    Public Property CommStop As String = "CommStop"
    Public Property CommStart As String = "CommStart"
    Public Property CommReset As String = "CommReset"
    Public Property PGRFIDCommStop As String = "PGRFIDCommStop"
    Public Property PGRFIDCommStart As String = "PGRFIDCommStart"

    Public Property BgSetting As String = "BGShow"
    ''' <summary>
    ''' Encoded from BgSetting, so changing OpenBgSetting does not affect these bytes.
    ''' </summary>
    Public Property CmdOpenBgSetting As Byte() = Encoding.GetEncoding("SHIFT-JIS").GetBytes(BgSetting)

End Module
