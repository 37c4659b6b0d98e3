' Shared, stateless helpers that map file extensions to GDI+ image formats, describe and rebuild
' font styles, prune old files from a folder, wrap text to a pixel width, and validate and format
' numeric date and time strings. AdjustImageString and the private AdjustImageString2 work as a
' pair: the private one finds the longest prefix that fits the width, and the public one recurses
' on the rest, joining the pieces with vbNewLine. Com_IsNumeric depends on GetByteCount's
' Shift_JIS byte counts. GetDateByDigit8 and GetFormatTime both gate on Com_IsNumeric, and
' getConvertDateTime builds on both of them.
Imports System.Text

''' <summary>
''' 汎用クラス
''' </summary>
Public Class MyCommon

    ''' <summary>
    ''' 拡張子に対応した、ImageFormatを返す
    ''' </summary>
    ''' <param name="strExt">拡張子</param>
    ''' <returns>ImageFormat</returns>
    Public Shared Function GetImageFormat(ByVal strExt As String) As System.Drawing.Imaging.ImageFormat

        Dim ef As System.Drawing.Imaging.ImageFormat = Nothing

        ' Matching is exact and case-sensitive and expects no leading dot, so "JPG" or ".png" fall
        ' through and the function returns Nothing; callers must handle that result.
        Select Case strExt
            Case "jpg", "jpeg"
                ef = System.Drawing.Imaging.ImageFormat.Jpeg
            Case "png"
                ef = System.Drawing.Imaging.ImageFormat.Png
            Case "gif"
                ef = System.Drawing.Imaging.ImageFormat.Gif
            Case "bmp"
                ef = System.Drawing.Imaging.ImageFormat.Bmp
        End Select

        Return ef

    End Function

    ''' <summary>
    ''' 文字スタイルの内容（Bold、Italic、Underline、Strikeout)
    ''' </summary>
    ''' <param name="nStyle">文字スタイル</param>
    ''' <returns>文字スタイルの内容</returns>
    Public Shared Function GetFontStyleName(ByVal nStyle As System.Drawing.FontStyle) As String
        Try
            Dim strSTyle As String = ""

            ' Regular is the zero value, so it has no bits to test and is handled before the flag
            ' checks; without this early return the empty string would reach Substring with length
            ' -1.
            If nStyle = FontStyle.Regular Then
                Return "Standard"
            End If

            '文字　太い
            If (nStyle And FontStyle.Bold) = FontStyle.Bold Then
                strSTyle = strSTyle & "Bold characters,"
            End If
            '文字　イタリック体
            If (nStyle And FontStyle.Italic) = FontStyle.Italic Then
                strSTyle = strSTyle & "Italic type,"
            End If
            '文字　下線付き
            If (nStyle And FontStyle.Underline) = FontStyle.Underline Then
                strSTyle = strSTyle & "Underline,"
            End If
            '文字　取り消し線付き
            If (nStyle And FontStyle.Strikeout) = FontStyle.Strikeout Then
                strSTyle = strSTyle & "Strike-through,"
            End If

            ' Each flag adds its text followed by a comma, and the last comma is dropped here; for
            ' example Bold Or Italic gives "Bold characters,Italic type".
            Return strSTyle.Substring(0, strSTyle.Length - 1)
        Catch Ex As Exception

            ' Any failure, including an unexpected value that builds no text, gives an empty
            ' string instead of an exception.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 文字スタイル（Bold、Italic、Underline、Strikeout)
    ''' </summary>
    ''' <param name="f">フォント情報</param>
    ''' <returns>文字スタイル</returns>
    Public Shared Function GetFontStyle(ByVal f As System.Drawing.Font) As System.Drawing.FontStyle

        Try
            Dim nStyle As FontStyle

            If f.Style = FontStyle.Regular Then
                Return FontStyle.Regular
            End If

            '文字　太い
            If (f.Style And FontStyle.Bold) = FontStyle.Bold Then
                ' Each flag is a distinct bit, so adding a flag that is not yet set equals Or-ing
                ' it in; for example Bold (1) plus Underline (4) gives 5. The result copies only
                ' these four flags from the font.
                nStyle = FontStyle.Bold
            End If
            '文字　イタリック体
            If (f.Style And FontStyle.Italic) = FontStyle.Italic Then
                nStyle = nStyle + FontStyle.Italic
            End If
            '文字　下線付き
            If (f.Style And FontStyle.Underline) = FontStyle.Underline Then
                nStyle = nStyle + FontStyle.Underline
            End If
            '文字　取り消し線付き
            If (f.Style And FontStyle.Strikeout) = FontStyle.Strikeout Then
                nStyle = nStyle + FontStyle.Strikeout
            End If

            Return nStyle
        Catch Ex As Exception

            Return FontStyle.Regular
        End Try
    End Function

    ''' <summary>
    ''' 古いファイルを削除する処理
    ''' </summary>
    ''' <param name="strFolder">削除するフォルダ</param>
    ''' <param name="nDelDay">削除条件日数</param>
    Public Shared Sub DeleteOldFile(ByVal strFolder As String, ByVal nDelDay As Integer)

        ' Every error is swallowed, including a folder that cannot be listed, so the method never
        ' reports failure to its caller.
        Try

            If System.IO.Directory.Exists(strFolder) Then

                Dim fList As String() = System.IO.Directory.GetFiles(strFolder)
                Dim i As Integer

                '最後から処理する　必ずファイル全部処理できるため
                For i = fList.Length - 1 To 0 Step -1
                    ' DateDiff by Day counts calendar-day boundaries crossed, not 24-hour spans.
                    ' Because the test is strictly greater, nDelDay = 7 keeps files created up to
                    ' 7 days ago. A file that cannot be deleted is skipped and the loop goes on
                    ' with the remaining files.
                    If DateDiff(DateInterval.Day, System.IO.File.GetCreationTime(fList(i)), Now()) > nDelDay Then
                        Try
                            IO.File.Delete(fList(i))
                        Catch exDel As Exception

                        End Try
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 文字列の数をチェックして、正確の数だけにする
    ''' </summary>
    ''' <param name="strLine">チェック文字列</param>
    ''' <param name="g">グラフ情報</param>
    ''' <param name="f">フォント情報</param>
    ''' <param name="nWidth">分断幅</param>
    ''' <returns>調整後の文字列</returns>
    Public Shared Function AdjustImageString(ByVal strLine As String, ByVal g As System.Drawing.Graphics, _
                                             ByVal f As System.Drawing.Font, ByVal nWidth As Single) As String

        Dim sf As New StringFormat()
        Dim strLine1 As String = ""
        Dim strLine2 As String = ""
        Dim szMeasure As SizeF

        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        ' The layout width is twice the target so that a line only slightly too wide still
        ' measures its full width and is not clipped at nWidth; MeasureTrailingSpaces makes
        ' trailing blanks count.
        szMeasure = g.MeasureString(strLine, f, CInt(nWidth * 2), sf)
        sf.Dispose()

        '入力された文字次元比較　幅より小さい場合　そのまま返す
        If szMeasure.Width <= nWidth Then
            Return strLine
        Else

            ' Worked case: if "ABCDEF" measures too wide and only "ABCD" fits, strLine1 is "ABCD"
            ' and the recursive call wraps "EF", giving "ABCD" & vbNewLine & "EF".
            strLine1 = AdjustImageString2(strLine, g, f, nWidth)
            ' If not even the first character fits, the helper returns an empty prefix. Taking one
            ' character anyway guarantees that each recursion shortens the string; without this
            ' the recursion would never end.
            If strLine1.Length = 0 AndAlso strLine.Length > 0 Then
                strLine1 = strLine.Substring(0, 1)
                ' A one-character string that is still too wide is returned whole, because it
                ' cannot be split further.
                If strLine1.Length = strLine.Length Then Return strLine
            End If
            strLine = strLine.Substring(strLine1.Length)
            strLine2 = AdjustImageString(strLine, g, f, nWidth)

            Return strLine1 & vbNewLine & strLine2

        End If

    End Function

    ''' <summary>
    ''' 文字列の数をチェックして、正確の数だけにする(再帰処理)
    ''' </summary>
    ''' <param name="strLine">チェック文字列</param>
    ''' <param name="g">グラフ情報</param>
    ''' <param name="f">フォント情報</param>
    ''' <param name="nWidth">分断幅</param>
    ''' <returns>調整後の文字列</returns>
    Private Shared Function AdjustImageString2(ByVal strLine As String, ByVal g As System.Drawing.Graphics, _
                                              ByVal f As System.Drawing.Font, ByVal nWidth As Single) As String

        Dim sf As New StringFormat()
        Dim strLine1 As String = ""
        Dim szMeasure As SizeF

        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        '1文字ずつ入力される文字チェック
        For i As Integer = 0 To strLine.Length - 1
            ' Prefixes are measured one character longer each time, so a string of n characters
            ' can take up to n MeasureString calls.
            szMeasure = g.MeasureString(strLine.Substring(0, i + 1), f, CInt(nWidth * 2), sf)
            '文字チェック　超えたときに前の分を返す
            If szMeasure.Width > nWidth Then
                sf.Dispose()
                ' Returns the prefix just before the character that crossed the width; at i = 0
                ' this is the empty string, which the caller handles.
                Return strLine.Substring(0, i)
            End If
        Next

        '全部小さい場合にそのまま返す
        sf.Dispose()
        Return strLine

    End Function

    ''' <summary>
    ''' 全角、半角含めて数字のバイト配数を返す
    ''' </summary>
    Public Shared Function GetByteCount(ByVal StringValue As String) As Integer
        If IsNothing(StringValue) Then
            Return 0
        End If

        ' In Shift_JIS, half-width ASCII characters take one byte and full-width characters take
        ' two, so the count tells the two kinds apart.
        Dim Enc As Encoding = Encoding.GetEncoding("Shift_JIS")

        Return Enc.GetByteCount(StringValue)
    End Function
    ''' <summary>
    ''' 数値変換ロジックを変更
    ''' </summary>
    ''' <param name="expression">チェックする文字列</param>
    ''' <returns>True of False</returns>
    Public Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean
        ' visual basic「IsNumeric」は"(全角数字)や、”１５” を通してしまうため修正

        If Not IsNumeric(expression) Then
            Return False
        End If
        '全角文字の数字は省く
        If Not (GetByteCount((expression.ToString)) = (expression.ToString).Length) Then
            Return False
        End If

        '数字の指数と仮数を表すeは数字として扱わない
        If (expression.ToString.ToLower.IndexOf("e") > -1) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' ８桁数値の文字列で日付を返す
    ''' </summary>
    Public Shared Function GetDateByDigit8(ByVal value) As String

        ' The parameter is untyped, so Length and CInt below are late-bound; the value must be a
        ' string of digits.
        If Not MyCommon.Com_IsNumeric(value) Then
            Return ""
        End If

        If value.Length <> 8 Then
            Return ""
        End If

        ' The number is formatted through a digit mask, so "12345678" becomes "1234/56/78"; the
        ' digits are not checked as a real calendar date here.
        Return CInt(value).ToString("0000/00/00")

    End Function

    ''' <summary>
    ''' 4桁数値の文字列で時間を返す
    ''' </summary>
    Public Shared Function GetFormatTime(ByVal value) As String

        If Not MyCommon.Com_IsNumeric(value) Then
            Return ""
        End If

        If value.Length <> 4 Then
            Return ""
        End If

        ' For example "0930" becomes "09:30"; the hours and minutes are not range-checked, so
        ' "2400" is returned as "24:00".
        Return value.ToString.Substring(0, 2) & ":" & value.ToString.Substring(2, 2)

    End Function

    ''' <summary>
    ''' 日付文字列（yyyyMMdd）と時間文字列（hhmm）を2400対応して日付データに変換
    ''' </summary>
    Public Shared Function getConvertDateTime(ByVal DateValue As String, ByVal TimeValue As String) As DateTime

        Dim tmpDate As DateTime = CDate(GetDateByDigit8(DateValue))

        '時刻「2400」の場合は日が+1されてしまう為、一旦時刻をデフォルトに変更し（"0000"）後で上書きし調整
        If TimeValue = "2400" Then
            tmpDate = tmpDate.AddDays(1)
            TimeValue = "0000"
        End If

        ' With a Nothing provider, the "/" in both ToString and ParseExact stands for the current
        ' culture's date separator, so the two calls agree with each other. Invalid input makes
        ' CDate or ParseExact throw, because neither call is wrapped.
        Dim convailableDate As DateTime = _
            DateTime.ParseExact(tmpDate.ToString("yyyy/MM/dd") & " " & MyCommon.GetFormatTime(TimeValue), "yyyy/MM/dd HH:mm", Nothing)

        Return convailableDate

    End Function

End Class
