''' <summary>
''' Public fields for one meter's type, date, time, serial number and setting strings.
''' </summary>
Public Class MeterInfo
    Public meterType As MeterType
    Public mStrDate As String
    Public mStrTime As String
    Public mStrSerialNo As String
    Public mStrMeterSet As String
    Public mStrMeterSetEx As String
    Public mStrArmTime As String

End Class
