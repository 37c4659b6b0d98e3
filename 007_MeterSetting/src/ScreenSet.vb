''' <summary>
''' Three display levels numbered 0 to 2, from dark through usual to bright.
''' </summary>
Public Enum ScreenSet
    SetDark = 0
    SetUsually = 1
    SetBright = 2
End Enum
