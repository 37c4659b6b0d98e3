' Makes a bound decision value bold when it equals 1 and normal otherwise, for use as a WPF
' FontWeight.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows
Public Class DecisionFontWeightConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                            ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim _font_forcolor_WeigthJudge As FontWeight = FontWeights.Normal


        ' Only a value comparing equal to 1 switches to Bold; 0 or any other value keeps the
        ' Normal default.
        Select Case value

            Case 1

                'NGのとき
                _font_forcolor_WeigthJudge = FontWeights.Bold
        End Select


        Return _font_forcolor_WeigthJudge

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                                ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return ""
    End Function
End Class
