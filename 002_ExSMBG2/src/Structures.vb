''' <summary>
''' Holds code constants. The codes are strings, so they must be compared as text ("0", "1", "2").
''' Each Def equals its group's "0" code, meaning no filter.
''' </summary>
Public Class Structures
#Region "定数クラス"

    ''' <summary>
    ''' 注意対象有無
    ''' </summary>

    Structure SearchProtectDiv
        ''' <summary>
        ''' 0：指定なし
        ''' </summary>
        Public Const NoProtect As String = "0"
        ''' <summary>
        ''' 1：保護
        ''' </summary>
        Public Const Protect As String = "1"
        ''' <summary>
        ''' デフォルト値.
        ''' </summary>
        Public Const [Def] As String = NoProtect
    End Structure


    ''' <summary>
    ''' 入外区分
    ''' </summary>

    Structure SearchNyugaiDiv
        ''' <summary>
        ''' 0：指定なし
        ''' </summary>
        Public Const All As String = "0"
        ''' <summary>
        ''' 1：外来
        ''' </summary>
        Public Const Clinic As String = "1"
        ''' <summary>
        ''' 2：入院
        ''' </summary>
        Public Const Hospitalization As String = "2"
        ''' <summary>
        ''' デフォルト値.
        ''' </summary>
        Public Const [Def] As String = All
    End Structure

    ''' <summary>
    ''' 患者区分(個人グループタグ)
    ''' </summary>

    Structure SearchPatientDiv
        ''' <summary>
        ''' 0：指定なし
        ''' </summary>
        Public Const All As String = "0"
        ''' <summary>
        ''' 1：所属
        ''' </summary>
        Public Const Belonging As String = "1"
        ''' <summary>
        ''' 2：受診
        ''' </summary>
        Public Const Reception As String = "2"
        ''' <summary>
        ''' デフォルト値.
        ''' </summary>
        Public Const [Def] As String = All
    End Structure
    ''' <summary>
    ''' The class holds only nested constants; this constructor does nothing.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

End Class
