' Shared helpers that map file extensions to GDI+ image formats, turn FontStyle flags into
' Japanese labels or rebuild a FontStyle, delete old files from a folder, wrap text to a pixel
' width with CRLF breaks, and check and reformat digit strings as dates and times. Text wrapping
' is a recursive pair: AdjustImageString measures the whole line and asks AdjustImageString2 for
' the longest prefix that fits. The date helpers form a chain: getConvertDateTime relies on
' GetDateByDigit8 and GetFormatTime. Both of those check their input with Com_IsNumeric, which
' counts Shift_JIS bytes through GetByteCount. No state is kept between calls.
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text

Public Class MyCommon

    ''' <summary>
    ''' 拡張子より形式を取得します
    ''' </summary>
    ''' <param name="strExt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetImageFormat(ByVal strExt As String) As System.Drawing.Imaging.ImageFormat

        Dim myImageFormat As System.Drawing.Imaging.ImageFormat = Nothing

        ' Matching is case-sensitive and expects the extension without its dot, so "jpg" and
        ' "jpeg" give Jpeg while "JPG", ".png" or any other text leave the result Nothing.
        Select Case strExt
            Case "jpg", "jpeg"
                myImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
            Case "png"
                myImageFormat = System.Drawing.Imaging.ImageFormat.Png
            Case "gif"
                myImageFormat = System.Drawing.Imaging.ImageFormat.Gif
            Case "bmp"
                myImageFormat = System.Drawing.Imaging.ImageFormat.Bmp
        End Select

        Return myImageFormat

    End Function

    ''' <summary>
    ''' フォントスタイル名を取得します
    ''' </summary>
    ''' <param name="nStyle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetFontStyleName(ByVal nStyle As FontStyle) As String

        Try

            Dim sRetValue As String = ""

            ' Regular is 0 and fails every bit test below, so it is answered first; each set flag
            ' then appends its label and a comma, and the final Substring drops the last comma,
            ' e.g. Bold Or Italic gives "太字,斜体". If no label was appended, Substring gets length
            ' -1 and throws, and the Catch returns an empty string.
            If nStyle = FontStyle.Regular Then
                Return ("標準")
            End If

            If (nStyle And FontStyle.Bold) = FontStyle.Bold Then
                sRetValue += "太字,"
            End If

            If (nStyle And FontStyle.Italic) = FontStyle.Italic Then
                sRetValue += "斜体,"
            End If

            If (nStyle And FontStyle.Underline) = FontStyle.Underline Then
                sRetValue += "下線,"
            End If

            If (nStyle And FontStyle.Strikeout) = FontStyle.Strikeout Then
                sRetValue += "取り消し線,"
            End If

            Return sRetValue.Substring(0, sRetValue.Length - 1)

        Catch ex As Exception
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' FontStyleを取得します
    ''' </summary>
    ''' <param name="f"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetFontStyle(ByVal f As Font) As FontStyle

        Dim nRetValue As FontStyle

        ' Rebuilds the style by assigning Bold and adding 2, 4 and 8 for the other flags; each
        ' flag adds at most once, so the sum equals a bitwise Or, e.g. Bold and Underline give 1 +
        ' 4 = 5. A Nothing font throws on f.Style and is answered with Regular.
        Try

            If f.Style = FontStyle.Regular Then
                Return FontStyle.Regular
            End If

            If (f.Style And FontStyle.Bold) = FontStyle.Bold Then
                nRetValue = FontStyle.Bold
            End If

            If (f.Style And FontStyle.Italic) = FontStyle.Italic Then
                nRetValue += 2 'FontStyle.Italic
            End If

            If (f.Style And FontStyle.Underline) = FontStyle.Underline Then
                nRetValue += 4 'FontStyle.Underline
            End If

            If (f.Style And FontStyle.Strikeout) = FontStyle.Strikeout Then
                nRetValue += 8 'FontStyle.Strikeout
            End If

            Return nRetValue

        Catch ex As Exception
            Return FontStyle.Regular

        End Try

    End Function

    Shared Sub DeleteOldFile(ByVal strFolder As String, ByVal nDelDay As Integer)

        Try

            If Not IO.Directory.Exists(strFolder) Then
                Exit Sub
            End If

            ' Only files directly in the folder are checked. A file that cannot be deleted, such
            ' as a locked file, is skipped and the pass goes on with the remaining files.
            Dim FileNames As String() = IO.Directory.GetFiles(strFolder)

            ' Walks the names from last to first and deletes a file only when DateDiff in days
            ' between its creation time and now exceeds nDelDay, so with nDelDay 7 the difference
            ' must be 8 or more; a failure while listing ends the pass silently through the outer
            ' Catch.
            For Count As Integer = FileNames.Length - 1 To 0 Step -1

                If (DateDiff(DateInterval.Day, _
                             IO.File.GetCreationTime(FileNames(Count)), Now) > nDelDay) Then
                    Try
                        IO.File.Delete(FileNames(Count))
                    Catch exDel As Exception

                    End Try
                End If

            Next

        Catch ex As Exception
            '捕捉できないエラー

        End Try

    End Sub

    ''' <summary>
    ''' 文字列を指定幅で改行する
    ''' </summary>
    ''' <param name="strLine"></param>
    ''' <param name="g"></param>
    ''' <param name="f"></param>
    ''' <param name="nWidth"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function AdjustImageString(ByVal strLine As String, ByVal g As System.Drawing.Graphics, ByVal f As Font, ByVal nWidth As Single) As String

        Dim sf As New StringFormat()

        '余白が幅として計算されるのを防ぐ
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        ' The layout width is twice nWidth so the measured width can come back larger than nWidth
        ' instead of being wrapped inside it, which is what lets the comparison below detect
        ' overflow.
        Dim size As SizeF = g.MeasureString(strLine, f, CInt(nWidth * 2), sf)
        sf.Dispose()

        If size.Width <= nWidth Then
            Return strLine
        End If

        ' Otherwise the line is split: AdjustImageString2 gives the longest prefix that fits and
        ' the rest is wrapped by recursion and joined with vbCrLf. When not even the first
        ' character fits, one text element is taken so each call shortens the line; if that
        ' element is the whole line, it is returned unbroken and the recursion ends. Example: if
        ' only "ABC" of "ABCDEF" fits, the result is "ABC", vbCrLf, then the wrapped "DEF".
        Dim sTmpLine As String = AdjustImageString2(strLine, g, f, nWidth)
        If sTmpLine.Length = 0 Then
            sTmpLine = System.Globalization.StringInfo.GetNextTextElement(strLine)
            If sTmpLine.Length = strLine.Length Then Return strLine
        End If
        strLine = strLine.Substring(sTmpLine.Length)
        Dim sTmpLine2 As String = AdjustImageString(strLine, g, f, nWidth)
        Return sTmpLine & vbCrLf & sTmpLine2

    End Function

    ''' <summary>
    ''' 指定幅に収まる先頭の文字列を返す
    ''' </summary>
    ''' <param name="strLine"></param>
    ''' <param name="g"></param>
    ''' <param name="f"></param>
    ''' <param name="nWidth"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AdjustImageString2(ByVal strLine As String, ByVal g As System.Drawing.Graphics, ByVal f As Font, ByVal nWidth As Single) As String

        Dim sf As New StringFormat()

        '余白が幅として計算されるのを防ぐ
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        ' Measures growing prefixes one character at a time and returns the prefix just before the
        ' first one wider than nWidth; this is empty when the first character alone is too wide,
        ' and the whole string comes back when every prefix fits.
        For i As Integer = 0 To strLine.Length - 1

            Dim size As SizeF = g.MeasureString(strLine.Substring(0, i + 1), f, CInt(nWidth * 2), sf)

            If size.Width > nWidth Then
                sf.Dispose()
                Return strLine.Substring(0, i)
            End If

        Next

        sf.Dispose()
        Return strLine

    End Function

    ''' <summary>
    ''' 文字列の全角は2バイト半角は1バイトとしてカウントする
    ''' </summary>
    ''' <param name="StringValue">バイト数を求める文字列</param>
    ''' <returns>バイト数</returns>
    ''' <remarks></remarks>
    Shared Function GetByteCount(ByVal StringValue As String) As Integer

        If IsNothing(StringValue) Then
            Return 0
        End If

        ' Shift_JIS encodes half-width characters in one byte and full-width ones in two, so "Aあ"
        ' counts as 3.
        Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_JIS")

        '文字列の長さ(バイト数)を取得する 
        Return sjisEnc.GetByteCount(StringValue)

    End Function

    ''' <summary>
    ''' 全角の数字もIsNumericでTrueになる問題に対応した
    ''' </summary>
    ''' <param name="expression"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean

        'IsNumericで数値として判定されないか調べる
        If Not IsNumeric(expression) Then
            Return False
        End If

        '引数を文字列に変換してバイト数を取得する
        If GetByteCount(expression.ToString) <> expression.ToString.Length Then
            '全角があると判定
            Return False
        End If

        ' Any "e" or "E" rejects exponent notation such as "1e3", which IsNumeric accepts; with
        ' the byte-count check above, full-width digits such as "１２" (2 characters, 4 bytes) are
        ' rejected too.
        If expression.ToString.ToLower.IndexOf("e") > -1 Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' 西暦年月日(SQLServer型)を西暦年月日に変換 ex.20090620=>2009/06/20
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetDateByDigit8(ByVal value As Object) As String

        ' Length is resolved at run time on the passed object, and only exactly eight digits pass;
        ' CInt plus the custom format inserts slashes, e.g. "20090620" becomes "2009/06/20".
        ' Failing either check gives an empty string.
        If Com_IsNumeric(value) = False Then
            Return ""
        End If

        If value.Length <> 8 Then
            Return ""
        End If

        Return CInt(value).ToString("0000/00/00")

    End Function

    ''' <summary>
    ''' 時刻の終わりが2400の場合 次の日にしてtime部分を0000に設定する
    ''' </summary>
    ''' <param name="DateValue"></param>
    ''' <param name="TimeValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function getConvertDateTime(ByVal DateValue As String, ByVal TimeValue As String) As Date

        ' An input rejected by GetDateByDigit8 comes back as an empty string, which CDate cannot
        ' convert, so invalid dates throw here.
        Dim retDate As Date = CDate(GetDateByDigit8(DateValue))

        'もし終わり時刻が2400だったら次の日にしてtimeを0000に設定する
        If TimeValue = "2400" Then
            ' 2400 rolls over to 0000 on the following day, e.g. "20090620" with "2400" gives
            ' 2009/06/21 00:00, while "0830" keeps the date and gives 08:30.
            retDate = retDate.AddDays(1)
            TimeValue = "0000"
        End If

        Return DateTime.ParseExact(retDate.ToString("yyyy/MM/dd") & " " & GetFormatTime(TimeValue), "yyyy/MM/dd HH:mm", Nothing)

    End Function

    ''' <summary>
    ''' 時刻(SQLServer型)を時刻に変換 ex.0830=08:30
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetFormatTime(ByVal value As Object) As String

        If Com_IsNumeric(value) = False Then
            Return ""
        End If

        ' Exactly four digits are split as HHmm, e.g. "0830" gives "08:30"; anything else gives an
        ' empty string, which makes ParseExact in getConvertDateTime throw.
        If value.Length <> 4 Then
            Return ""
        End If

        Return value.ToString.Substring(0, 2) & ":" & value.ToString.Substring(2, 2)

    End Function

End Class
