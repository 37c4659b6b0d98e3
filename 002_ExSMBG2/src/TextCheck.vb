''' <summary>
''' テキストチェッククラス
''' </summary>
Public Class TextCheck

    ''' <summary>
    ''' 数値チェック
    ''' </summary>
    ''' <param name="prm"></param>
    Public Shared Function isTxtNumeric(ByVal prm As Object) As Boolean
        ' VB IsNumeric accepts more than plain digits, e.g. "1.5" and "-3" are True; "" is False.
        Return IsNumeric(prm)
    End Function

End Class
