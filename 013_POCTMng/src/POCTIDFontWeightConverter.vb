Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows

''' <summary>
''' Makes a bound value bold when it is 1, 2, 3 or 4 and normal otherwise, for use as a WPF
''' FontWeight.
''' </summary>
Public Class POCTIDFontWeightConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                            ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim _font_forcolor_WeigthID As FontWeight = FontWeights.Normal


        Select Case value

            ' Any one of the four listed values gives Bold, so 3 is Bold, while 0 or 5 match no
            ' case and keep the Normal default.
            Case 1, 2, 3, 4
                _font_forcolor_WeigthID = FontWeights.Bold
        End Select

        Return _font_forcolor_WeigthID

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                                ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return ""
    End Function
End Class
