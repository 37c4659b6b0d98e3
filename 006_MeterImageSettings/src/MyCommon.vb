' Shared helpers that map a file extension to an ImageFormat, convert a font style to a
' comma-joined name list or back to flags, delete aged files from a folder, and wrap a string into
' lines that fit a pixel width.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports System.IO
Imports VB = Microsoft.VisualBasic

Public Class MyCommon
    '''******************************************************************************
    '''* <Summary>
    '''* 引数に対応する拡張子から ImageFormat を取得します。
    '''* </Summary>
    '''* <param name="strExt">[in]拡張子</param>
    '''* <returns>ImageFormat</returns>
    '''* <history>
    '''* </history>
    '''******************************************************************************
    Public Shared Function GetImageFormat(ByVal strExt As String) As System.Drawing.Imaging.ImageFormat
        Dim result As ImageFormat = Nothing

        ' Matching is case-sensitive and takes the extension without a dot. "JPG" or ".png"
        ' returns Nothing.
        Select Case strExt
            Case "jpg", "jpeg"
                result = ImageFormat.Jpeg
            Case "png"
                result = ImageFormat.Png
            Case "gif"
                result = ImageFormat.Gif
            Case "bmp"
                result = ImageFormat.Bmp
        End Select

        Return result

    End Function

    ''' <summary>
    ''' 引数に対応するフォントスタイルを返します。
    ''' </summary>
    ''' <param name="nStyle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFontStyleName(ByVal nStyle As Drawing.FontStyle) As String
        Try
            Dim strResult As String = ""

            ' Regular (0) returns a fixed name at once. Each set flag appends its name and a
            ' comma, and the Substring drops the final comma. A non-zero style with none of the
            ' four bits leaves an empty string, so Substring throws and the catch returns "".
            If nStyle = FontStyle.Regular Then
                Return "標準"
            End If
            If (nStyle And FontStyle.Bold) = FontStyle.Bold Then
                strResult += "太字,"
            End If
            If (nStyle And FontStyle.Italic) = FontStyle.Italic Then
                strResult += "斜体,"
            End If
            If (nStyle And FontStyle.Underline) = FontStyle.Underline Then
                strResult += "下線,"
            End If
            If (nStyle And FontStyle.Strikeout) = FontStyle.Strikeout Then
                strResult += "取り消し線,"
            End If

            Return strResult.Substring(0, strResult.Length - 1)

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 引数のフォントに対応するFontStyleを返します。
    ''' </summary>
    ''' <param name="f"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFontStyle(ByVal f As Font) As FontStyle
        ' n starts at Regular (0), and each present flag adds its value 1, 2, 4 or 8. Italic plus
        ' Underline, for example, gives 0 + 2 + 4 = 6. The result is the style limited to these
        ' four bits.
        Dim n As FontStyle
        Try

            If f.Style = FontStyle.Regular Then
                Return FontStyle.Regular
            End If
            If (f.Style And FontStyle.Bold) = FontStyle.Bold Then
                n = FontStyle.Bold
            End If
            If (f.Style And FontStyle.Italic) = FontStyle.Italic Then
                n += 2
            End If
            If (f.Style And FontStyle.Underline) = FontStyle.Underline Then
                n += 4
            End If
            If (f.Style And FontStyle.Strikeout) = FontStyle.Strikeout Then
                n += 8
            End If

            Return n

        Catch ex As Exception
            Return FontStyle.Regular
        End Try
    End Function

    ''' <summary>
    ''' フォルダ内のファイルの作成日時をチェックし、指定日数より過去のファイルは削除します。
    ''' </summary>
    ''' <param name="strFolder"></param>
    ''' <param name="nDelDay"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteOldFile(ByVal strFolder As String, ByVal nDelDay As Integer)
        Try

            ' A missing folder does nothing, and an error while listing files is swallowed by the
            ' outer handler.
            If Directory.Exists(strFolder) = True Then
                Dim strfiles() As String = Directory.GetFiles(strFolder)

                ' DateDiff by day counts calendar boundaries crossed, so a file goes only after
                ' more than nDelDay of them. A file that cannot be deleted is skipped and the loop
                ' goes on with the remaining files.
                For i As Integer = strfiles.Length - 1 To 0 Step -1
                    If DateAndTime.DateDiff(DateInterval.Day, IO.File.GetCreationTime(strfiles(i)), Now) > nDelDay Then
                        '作成日時が指定日数より前になっているファイルを削除
                        Try
                            File.Delete(strfiles(i))
                        Catch exDel As Exception

                        End Try
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 指定幅の範囲で印刷する文字列を取得する
    ''' </summary>
    ''' <param name="strLine">文字列</param>
    ''' <param name="g"></param>
    ''' <param name="f"></param>
    ''' <param name="nWidth">幅</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AdjustImageString(ByVal strLine As String, ByVal g As Graphics, ByVal f As Font, ByVal nWidth As Single) As String
        ' The string is measured against twice the target width so that wrapping at nWidth cannot
        ' cap the measured width. Trailing spaces count toward the width. If the whole string does
        ' not fit, the longest fitting prefix becomes the first line and the rest is wrapped
        ' recursively. If 5 characters fit, a 12-character string becomes lines of 5, 5 and 2.
        Dim sf As New StringFormat
        Dim rs1 As String = ""
        Dim rs2 As String = ""

        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        '判定範囲を広げて１行目を取得する
        Dim sz As SizeF = g.MeasureString(strLine, f, CInt(nWidth * 2), sf)
        sf.Dispose()
        If sz.Width <= nWidth Then
            Return strLine
        End If

        rs1 = AdjustImageString2(strLine, g, f, nWidth)
        If rs1.Length = 0 Then
            ' When even one character is too wide, one character is taken anyway so each call
            ' consumes input and the recursion ends; a lone character is returned as it is.
            If strLine.Length <= 1 Then
                Return strLine
            End If
            rs1 = strLine.Substring(0, 1)
        End If
        strLine = strLine.Substring(rs1.Length)
        rs2 = AdjustImageString(strLine, g, f, nWidth)
        Return rs1 & vbNewLine & rs2

    End Function

    ''' <summary>
    ''' Measures growing prefixes from the start and returns the one just before the first prefix
    ''' wider than nWidth. It returns the whole string when every prefix fits and an empty string
    ''' when the first character alone is too wide. Every prefix is measured from scratch, so the
    ''' cost grows with the square of the length.
    ''' </summary>
    Private Shared Function AdjustImageString2(ByVal strLine As String, ByVal g As Graphics, ByVal f As Font, ByVal nWidth As Single) As String
        Dim sf As New StringFormat
        Dim rs As String = ""

        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        For i As Integer = 0 To strLine.Length - 1
            Dim sz2 As SizeF = g.MeasureString(strLine.Substring(0, i + 1), f, CInt(nWidth * 2), sf)
            If sz2.Width > nWidth Then
                sf.Dispose()
                Return strLine.Substring(0, i)
            End If
        Next

        sf.Dispose()
        Return strLine
    End Function

End Class
