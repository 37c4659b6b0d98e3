' Defines an attached IsNumeric property for WPF TextBoxes. Setting it True hooks a KeyDown filter
' that blocks every key except digits and a few editing keys; setting it False unhooks the filter.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class TextBoxBehaviors

  ''' <summary>
  ''' Defaults to False. Each change runs IsNumericChanged, which attaches or detaches the filter.
  ''' </summary>
  Public Shared ReadOnly IsNumeric As DependencyProperty = DependencyProperty.RegisterAttached("IsNumeric ", GetType(Boolean), GetType(TextBoxBehaviors), New UIPropertyMetadata(False, AddressOf IsNumericChanged))

  Public Shared Function GetIsNumeric(obj As DependencyObject) As Boolean
    Return DirectCast(obj.GetValue(IsNumeric), Boolean)
  End Function

  Public Shared Sub SetIsNumeric(obj As DependencyObject, value As Boolean)
    obj.SetValue(IsNumeric, value)
  End Sub

  '数値のみの入力にする
  Public Shared Sub IsNumericChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)

    Dim tb As TextBox = TryCast(sender, TextBox)

    ' On elements other than TextBox, the property is stored but has no effect.
    If tb Is Nothing Then
      Return
    End If

    ' The callback fires only when the value actually changes, so repeated True settings never
    ' attach the handler twice.
    If GetIsNumeric(tb) Then
      AddHandler tb.KeyDown, AddressOf OnKeyDown
    Else
      RemoveHandler tb.KeyDown, AddressOf OnKeyDown
    End If
  End Sub

  '入力可能なキーコードを設定
  Public Shared Sub OnKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs)
    Dim tb = TryCast(sender, TextBox)
    ' Only top-row digits (without Shift), numpad digits, Delete, Back and Tab pass. Any other key
    ' gets Handled = True and never reaches the box.
    If (Key.D0 <= e.Key And e.Key <= Key.D9 And (Keyboard.Modifiers And ModifierKeys.Shift) = 0) Or (Key.NumPad0 <= e.Key And e.Key <= Key.NumPad9) Or Key.Delete = e.Key Or Key.Back = e.Key Or Key.Tab = e.Key Then
      e.Handled = False
    Else
      e.Handled = True
    End If

  End Sub

End Class
