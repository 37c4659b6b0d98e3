' Turns a bound alert message into a WPF Visibility, so the alert element appears only when there
' is text in it.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows
Public Class AlertMessageVisibleConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                            ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        Dim _AlertMssage_Visible As Visibility

        ' OrElse skips the string comparison when the value is Nothing; Nothing and an empty
        ' string both give Hidden, which hides the element but keeps its layout space.
        If value Is Nothing OrElse value = String.Empty Then
            _AlertMssage_Visible = Visibility.Hidden
        Else
            _AlertMssage_Visible = Visibility.Visible
        End If

        Return _AlertMssage_Visible

    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, _
                                ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Ignores its input and always yields Hidden.
        Return Visibility.Hidden
    End Function
End Class
