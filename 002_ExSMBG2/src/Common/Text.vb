Namespace Common
''' <summary>
''' Shared helpers that turn displayed values back into Decimal for the database and reformat digit
''' strings as dates and times. They map Nothing and DBNull to "" or Nothing, count Shift_JIS bytes,
''' and measure text width. Most checks go through Com_IsNumeric.
''' </summary>
Public Class Text

    ''' <summary>
    ''' 表示用に変換した値をDBに登録する際に戻す
    ''' </summary>
    ''' <param name="dValue">変換する値</param>
    ''' <returns>戻された値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGCNbyDB(ByVal dValue) As Object

        ' 数字に変換できない場合は「nothing」
        If Not Com_IsNumeric(dValue) Then
            Return Nothing
        Else

            ' CDec follows the current culture. For example, under comma grouping "1,234" becomes
            ' 1234D.
            GetGCNbyDB = CDec(dValue)
        End If

    End Function

    ''' <summary>
    ''' 表示用に変換した値をDBに登録する際に戻す
    ''' 数字に変換できない場合はZERO
    ''' </summary>
    ''' <param name="dValue">変換する値</param>
    ''' <returns>戻された値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGCNbyDB_to_ZERO(ByVal dValue) As Object

        If Not Com_IsNumeric(dValue) Then
            ' Same conversion as GetGCNbyDB, but a non-numeric input gives 0D instead of Nothing.
            Return 0D
        Else

            GetGCNbyDB_to_ZERO = CDec(dValue)
        End If

    End Function

    ''' <summary>
    ''' 桁数8桁の日付の値を日付表記に変換する
    ''' </summary>
    ''' <param name="value">日付(String)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDateByDigit8(ByVal value) As String
        If Com_IsNumeric(value) = False Then
            Return ""
        ElseIf value.Length <> 8 Then
            Return ""
        Else
            ' Only the digit count is checked, not whether the date exists. "12345678" becomes
            ' "1234/56/78".
            Return CInt(value).ToString("0000/00/00")
        End If
    End Function

    ''' <summary>
    ''' HHmmの時間を書式をHH:mmに変換する
    ''' </summary>
    ''' <param name="value">時間(String</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormatTime(ByVal value) As String
        If Com_IsNumeric(value) = False Then
            Return ""
        ElseIf value.Length <> 4 Then
            Return ""
        Else
            ' For example, "0930" becomes "09:30". The hour and minute values are not
            ' range-checked.
            Return value.ToString.Substring(0, 2) & ":" & value.ToString.Substring(2, 2)
        End If
    End Function

    '''' <summary>
    ''''  送信日が本日の日時を取得する
    '''' </summary>
    '''' <param name="value">時間(String</param>
    '''' <returns>Datetime</returns>
    '''' <remarks></remarks>
    Public Shared Function getConvertDateTime(ByVal value) As Date
        ' Adds today's date in front of the HH:mm text. When GetFormatTime returns "", or the time
        ' is out of range such as "2460", ParseExact throws FormatException.
        Dim dt As Date = Date.ParseExact(Now.ToString("yyyy/MM/dd") & " " & Text.GetFormatTime(value), "yyyy/MM/dd HH:mm", Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' 数値のチェック
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function Com_IsNumeric(ByVal expression) As Boolean
        If Not IsNumeric(expression) Then
            Return False
        End If

        ' Any character that takes more than one Shift_JIS byte, such as a full-width digit, makes
        ' the byte count larger than the length, so the value is rejected.
        If GetByteCount(expression.ToString) <> expression.ToString.Length Then
            Return False
        End If
        ' 指数表記を許可しない
        If (expression.ToString.ToLower.IndexOf("e") > -1) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' NULLのあるいは、DBNULLの場合は空文字にする
    ''' </summary>
    ''' <returns>Object</returns>
    ''' <remarks></remarks>
    Public Shared Function NullConvert(ByVal Value) As Object
        ' Nothing and DBNull both become ""; any other value is returned unchanged.
        If IsNothing(Value) Then
            Return ""
        End If
        If IsDBNull(Value) Then
            Return ""
        End If

        Return Value

    End Function

    ''' <summary>
    ''' NULLのあるいは、DBNULLの場合はNothingにする
    ''' </summary>
    ''' <returns>Object</returns>
    ''' <remarks></remarks>
    Public Shared Function NullConvertNothing(ByVal Value) As Object
        ' Like NullConvert, but Nothing and DBNull both become Nothing.
        If IsNothing(Value) Then
            Return Nothing
        End If
        If IsDBNull(Value) Then
            Return Nothing
        End If

        Return Value

    End Function

    ''' <summary>
    ''' バイト数をカウントする
    ''' </summary>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetByteCount(ByVal StringValue As String) As Integer

        If IsNothing(StringValue) Then

            Return 0

        End If

        ' In Shift_JIS, single-byte characters count 1 and full-width characters count 2, so "aあ"
        ' gives 3.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")  ' Shift_Jisコードの定義
        Return enc.GetByteCount(StringValue)            ' カウント

    End Function

    ''' <summary>
    ''' 文字列の幅を測る
    ''' </summary>
    ''' <returns>System.Windows.Size</returns>
    ''' <remarks></remarks>
    Public Shared Function MeasureString(ByVal text As String, ByVal fontsize As Double, ByVal typeFace As System.Windows.Media.Typeface) As System.Windows.Size

        ' 変換
        Dim ft As New System.Windows.Media.FormattedText(text, _
                                                         System.Globalization.CultureInfo.CurrentCulture, _
                                                         System.Windows.FlowDirection.RightToLeft, _
                                                         typeFace, _
                                                         fontsize, _
                                                         System.Windows.Media.Brushes.Black)
        ' サイズ算出
        Dim sz As New System.Windows.Size(ft.WidthIncludingTrailingWhitespace, ft.Height)
        ' The width includes trailing whitespace, so "ab  " measures wider than "ab". The height
        ' comes from the formatted text.
        Return sz
    End Function
End Class
End Namespace
