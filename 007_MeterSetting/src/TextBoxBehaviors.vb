Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class TextBoxBehaviors

  ''' <summary>
  ''' Setting this to True on a TextBox hooks OnKeyDown. Setting it to False unhooks it.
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

    If tb Is Nothing Then
      Return
    End If

    If GetIsNumeric(tb) Then
      AddHandler tb.KeyDown, AddressOf OnKeyDown
    Else
      RemoveHandler tb.KeyDown, AddressOf OnKeyDown
    End If
  End Sub

  '入力可能なキーコードを設定
  Public Shared Sub OnKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs)
    Dim tb = TryCast(sender, TextBox)
    ' In the WPF Key enum, 34–43 are D0–D9 and 74–83 are NumPad0–NumPad9. Any other key gets
    ' Handled = True and never reaches the box, except Delete, Back and Tab.
    If (34 <= e.Key And e.Key <= 43 And (Keyboard.Modifiers And ModifierKeys.Shift) = 0) Or (74 <= e.Key And e.Key <= 83) Or Key.Delete = e.Key Or Key.Back = e.Key Or Key.Tab = e.Key Then
      e.Handled = False
    Else
      e.Handled = True
    End If

  End Sub

End Class
