' Picks and caches the text encoding used for CSV data. On the first successful call, GetEncoding
' reads the "CSV"/"PoctEncoding" setting through XML.GetValueBySettingConfig, maps it to an
' encoding and stores the result in DefEncoding. Every later call returns the cached object
' without reading the setting again.
Namespace Common
    ''' <summary>
    ''' CSV用エンコーディング取得クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Csv
        Private Const CLASS_NAME As String = "Csv"

        ''' <summary>
        ''' Shared cache that stays Nothing until GetEncoding succeeds. Because it is Public, a
        ''' caller can assign it first so that the setting is never read.
        ''' </summary>
        Public Shared DefEncoding As System.Text.Encoding = Nothing

        ''' <summary>
        ''' 設定ファイルからエンコーディング名を取得する
        ''' </summary>
        Private Shared Function GetPoctEncodingValue() As String
            Try
                Return XML.GetValueBySettingConfig("CSV", "PoctEncoding")
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' エンコーディングを取得する(既定:Shift-JIS)
        ''' </summary>
        Public Shared Function GetEncoding() As System.Text.Encoding
            Dim sEncodingName As String
            Dim oEncoding As System.Text.Encoding

            Try
                If DefEncoding IsNot Nothing Then
                    Return DefEncoding
                End If

                sEncodingName = GetPoctEncodingValue()
                oEncoding = Nothing

                ' Names are matched with case. "UTF8" gives UTF-8 with no byte order mark and
                ' "UTF8BOM" gives UTF-8 that writes one. "SJIS", "utf8", an empty value or any
                ' other text all fall back to Shift-JIS, so a missing or unreadable setting still
                ' gives Shift-JIS.
                Select Case sEncodingName
                    Case "UTF8"
                        oEncoding = New System.Text.UTF8Encoding(False)
                    Case "UTF8BOM"
                        oEncoding = New System.Text.UTF8Encoding(True)
                    Case "SJIS"
                        oEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                    Case Else
                        oEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                End Select

                DefEncoding = oEncoding
                Return oEncoding
            Catch ex As Exception
                ' On failure the method returns Nothing and DefEncoding stays unset, so the next
                ' call tries again.
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
