Public Enum EnumBtnType
    Chk
End Enum
