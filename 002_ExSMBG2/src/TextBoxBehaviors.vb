' Provides an attached Boolean property that limits a control to digit input. Its change callback
' hooks a KeyDown filter on any Control. For a TextBox it also hooks a PreviewTextInput filter
' that checks typed text with TextCheck.isTxtNumeric. Clearing the property unhooks both.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' テキスト制御
''' </summary>
Public Class TextBoxBehaviors

#Region "宣言"

    Public Shared ReadOnly IsNumeric As DependencyProperty = DependencyProperty.RegisterAttached(
                                                    "IsNumeric ", GetType(Boolean),
                                                    GetType(TextBoxBehaviors),
                                                    New UIPropertyMetadata(False,
                                                    AddressOf IsNumericChanged))

#End Region

#Region "注視イベント"

    ''' <summary>
    ''' 数値チェック
    ''' </summary>
    ''' <param name="obj"></param>
    Public Shared Function GetIsNumeric(obj As DependencyObject) As Boolean
        Return DirectCast(obj.GetValue(IsNumeric), Boolean)
    End Function

    ''' <summary>
    ''' 数値チェック
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="value"></param>
    Public Shared Sub SetIsNumeric(obj As DependencyObject, value As Boolean)
        obj.SetValue(IsNumeric, value)
    End Sub

#End Region

#Region "呼出"

    ''' <summary>
    ''' 数値チェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub IsNumericChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As Control = TryCast(sender, Control)
        If ctrl Is Nothing Then
            Return
        End If
        ' Runs only when the value changes, so the handlers are added once for each switch to True
        ' and removed on a switch to False.
        If GetIsNumeric(ctrl) Then
            AddHandler ctrl.KeyDown, AddressOf OnKeyDown
            If (IsNothing(TryCast(ctrl, TextBox)) = False) Then
                AddHandler DirectCast(ctrl, TextBox).PreviewTextInput, AddressOf PreviewTextInput
            End If
        Else
            RemoveHandler ctrl.KeyDown, AddressOf OnKeyDown
            If (IsNothing(TryCast(ctrl, TextBox)) = False) Then
                RemoveHandler DirectCast(ctrl, TextBox).PreviewTextInput, AddressOf PreviewTextInput
            End If
        End If
    End Sub

    ''' <summary>
    ''' プレビュー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub PreviewTextInput(sender As Object, e As TextCompositionEventArgs)
        Dim txt As TextBox = TryCast(sender, TextBox)
        Try
            ' Input that VB IsNumeric rejects, such as a letter, is cancelled before it reaches
            ' the box.
            If TextCheck.isTxtNumeric(e.Text) = False Then
                e.Handled = True
            End If
            ' The box's text is checked before the new input is inserted: a box holding 12 keeps
            ' it, while non-numeric or empty content is set to an empty string.
            If TextCheck.isTxtNumeric(txt.Text) = False Then
                txt.Text = ""
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' キーダウン（数字以外入力時削除）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub OnKeyDown(sender As Object, e As KeyEventArgs)
        Dim ctrl As Control = TryCast(sender, Control)

        ' Only top-row digits without Shift, keypad digits, Delete, Backspace and Tab pass, and
        ' keypad digits pass even with Shift held; every other key, such as an arrow, Enter or
        ' Shift+1, is marked handled.
        If (Key.D0 <= e.Key And e.Key <= Key.D9 And (Keyboard.Modifiers And ModifierKeys.Shift) = 0) Or (Key.NumPad0 <= e.Key And e.Key <= Key.NumPad9) Or
            Key.Delete = e.Key Or Key.Back = e.Key Or Key.Tab = e.Key Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#End Region


End Class
