''' <summary>
''' One step count with its entry date and time, and whether it was entered automatically or by
''' hand. A new instance holds 0 steps and InputDiv none.
''' </summary>
Public Class StepInfo

    ''' <summary>入力日＝歩数発生日</summary>
    Public Property EntryDate As String

    ''' <summary>入力時分秒</summary>
    Public Property EntryTime As String

    ''' <summary>歩数値</summary>
    Public Property Steps As Integer = 0

    ''' <summary>入力種別
    ''' </summary>
    Public Property InputDiv As InputDivType = InputDivType.none

    ''' <summary>入力区分</summary>
    Public Enum InputDivType
        ''' <summary>自動入力</summary>
        Auto = 0
        ''' <summary>手入力</summary>
        Input = 1
        none = 2            'データ無し
    End Enum

End Class
