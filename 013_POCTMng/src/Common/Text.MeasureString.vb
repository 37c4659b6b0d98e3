Namespace Common
    ''' <summary>
    '''   テキストクラス(WPFの画面・印刷で使う部分)
    ''' </summary>
    ''' <remarks>Compiled only by the WPF parts that measure text (POCTMng, PrintMng).</remarks>
    Partial Public Class Text

        ''' <summary>
        '''   文字列の幅を測る
        ''' </summary>
        Public Shared Function MeasureString(ByVal text As String, ByVal fontsize As Double, ByVal typeFace As System.Windows.Media.Typeface) As System.Windows.Size
            Dim ft As New System.Windows.Media.FormattedText(text, System.Globalization.CultureInfo.CurrentCulture, System.Windows.FlowDirection.RightToLeft, typeFace, fontsize, System.Windows.Media.Brushes.Black)
            ' Trailing spaces are counted in the width.
            Return New System.Windows.Size(ft.WidthIncludingTrailingWhitespace, ft.Height)
        End Function

    End Class
End Namespace
