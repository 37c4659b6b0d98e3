' Picks the text encoding for CSV output from the CSV/PoctEncoding setting and caches it for later
' calls, treating any unrecognized or unreadable value as Shift_JIS.
Imports LogLib.LogWriter

Namespace Common
Public Class Csv

    Private Const CLASS_NAME As String = "Csv"

    ''' <summary>
    ''' Filled by the first successful GetEncoding call and returned from then on; a value assigned
    ''' here beforehand takes precedence over the setting.
    ''' </summary>
    Public Shared DefEncoding As System.Text.Encoding = Nothing

    ''' <summary>
    ''' 文字列項目の囲み文字
    ''' </summary>
    Public Const TextQuot As String = """"

    Private Shared Function GetPoctEncodingValue() As String

        Try
            ' Any failure reading the setting becomes an empty string, which GetEncoding handles
            ' like any other unknown value.
            Return XML.GetValueBySettingConfig("CSV", "PoctEncoding")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function GetEncoding() As System.Text.Encoding
        Try
            If Not DefEncoding Is Nothing Then
                Return DefEncoding
            End If
            Dim PoctEncodingValue As String = GetPoctEncodingValue()
            Dim clsEncoding As System.Text.Encoding = Nothing
            Select Case PoctEncodingValue
                Case "UTF8"
                    ' UTF8 and UTF8BOM differ only in whether the byte order mark is written.
                    clsEncoding = New System.Text.UTF8Encoding(False)
                Case "UTF8BOM"
                    clsEncoding = New System.Text.UTF8Encoding(True)
                Case "SJIS"
                    clsEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                Case Else
                    clsEncoding = System.Text.Encoding.GetEncoding("shift_jis")
            End Select
            DefEncoding = clsEncoding

            Return clsEncoding

        Catch ex As Exception
            ' A failure returns Nothing without caching, so the next call tries again.
            Return Nothing
        End Try

    End Function

End Class

End Namespace
