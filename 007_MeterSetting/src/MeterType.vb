''' <summary>
''' Lists the two meter models as enumeration values.
''' </summary>
Public Enum MeterType
    GT7110
    GT7120
End Enum
