''' <summary>
''' Holds application-wide constants and variables: GC_ExeTitle is the title text and G_GTermName is
''' a shared string. Global_TypeDefinition defines TypePatientInf, a record of patient fields stored
''' as strings. Its comments give Seibetsu values 1 for male and 2 for female.
''' </summary>
Module Global_Variable

    Public Const GC_ExeTitle As String = "MEQNET SMBG Viewer"

    Public G_GTermName As String

End Module

Module Global_TypeDefinition

    Public Class TypePatientInf
        '' <summary>患者ID</summary>
        Property ID As String
        '' <summary>患者氏名</summary>
        Property NM As String
        '' <summary>患者ふりがな</summary>
        Property NameKana As String
        '' <summary>性別(1:男 2:女)</summary>
        Property Seibetsu As String
        '' <summary>生年月日</summary>
        Property Birthday As String
        '' <summary>入院日</summary>
        Property Nyuin_Date As String
        '' <summary>退院日</summary>
        Property Taiin_Date As String
        '' <summary>診療科</summary>
        Property Byoto_Cd As String
        '' <summary>室番号</summary>
        Property Room_No As String
        '' <summary>最終アクセス時刻</summary>
        Property Last_Access_Datetime As String

    End Class
End Module
