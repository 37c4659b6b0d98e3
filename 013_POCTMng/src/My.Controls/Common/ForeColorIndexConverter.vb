Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Namespace My.Controls.Common
    ''' <summary>
    ''' 前景色インデックス（POCTCommon.GetForeColorIndex / GetForeColorFutureDateIndex）をブラシに変換する
    ''' </summary>
    ''' <remarks>0 black, 1 purple (SV not registered / future date), 2 red (unread), 3 and 4 blue, 5 gray (deleted).</remarks>
    Public Class ForeColorIndexConverter
        Implements IValueConverter

        ''' <summary>
        ''' Any index outside 1 to 5, including 0 and negatives, falls to black. For example, 4
        ''' gives blue just like 3. CInt turns Nothing into 0, so Nothing gives black, while a
        ''' non-numeric value throws.
        ''' </summary>
        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
            Select Case CInt(value)
                Case 1
                    Return Brushes.Purple
                Case 2
                    Return Brushes.Red
                Case 3, 4
                    Return Brushes.Blue
                Case 5
                    Return Brushes.Gray
                Case Else
                    Return Brushes.Black
            End Select
        End Function

        ''' <summary>
        ''' The converter is one-way: Binding.DoNothing tells WPF to leave the source untouched when
        ''' the target changes.
        ''' </summary>
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Binding.DoNothing
        End Function
    End Class

    ''' <summary>
    ''' Boolean を反転する
    ''' </summary>
    Public Class InverseBooleanConverter
        Implements IValueConverter

        ''' <summary>
        ''' Negates the bound flag, for example to enable a control while a flag is False.
        ''' CBool(Nothing) is False, so Nothing yields True.
        ''' </summary>
        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return Not CBool(value)
        End Function

        ''' <summary>
        ''' Negation is its own inverse, so a two-way binding writes back the negated target value
        ''' unchanged in meaning.
        ''' </summary>
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Not CBool(value)
        End Function
    End Class
End Namespace
