' Colours a bound decision value's text red when it equals the NG index and black otherwise, for
' use as a WPF Foreground brush.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Public Class DecisionFontBrushConverter
    Implements IValueConverter


    Public Const DecisionForeColorIndex_NG As Integer = 1
    Public Const DecisionForeColorIndex_Pass As Integer = 0

    ''' <summary>
    '''色設定
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                            ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim _ret_FontColor As Brush = Brushes.Black

        ' The Object value is compared with NG at run time: 1 gives Red, while 0 (Pass) or any
        ' other value falls through to the Black default.
        Select Case value

            Case DecisionForeColorIndex_NG

                'NGのとき
                _ret_FontColor = Brushes.Red

            Case Else

        End Select


        Return _ret_FontColor

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                                ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' ConvertBack ignores its input and returns an empty string.
        Return ""
    End Function
End Class
