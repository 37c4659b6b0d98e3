' Stand-in for the WPF Toolkit's AutoCompleteBox (assembly System.Windows.Controls.Input.Toolkit), which no
' package registry here serves. An editable ComboBox: each change of the typed text raises Populating; the
' handler sets ItemsSource and calls PopulateComplete, which opens the drop-down on the suggestions.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Namespace System.Windows.Controls

    Public Delegate Sub PopulatingEventHandler(ByVal sender As Object, ByVal e As PopulatingEventArgs)

    Public Class PopulatingEventArgs
        Inherits RoutedEventArgs

        Public Sub New(ByVal parameter As String)
            Me.Parameter = parameter
        End Sub

        ''' <summary>The text the suggestions are for.</summary>
        Public ReadOnly Property Parameter As String
        Public Property Cancel As Boolean
    End Class

    Public Class AutoCompleteBox
        Inherits ComboBox

        Public Event Populating As PopulatingEventHandler

        Public Sub New()
            IsEditable = True
            IsTextSearchEnabled = False
            [AddHandler](TextBoxBase.TextChangedEvent, New TextChangedEventHandler(AddressOf OnTextChanged))
        End Sub

        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
            RaiseEvent Populating(Me, New PopulatingEventArgs(Text))
        End Sub

        ''' <summary>The handler has set ItemsSource: show the suggestions.</summary>
        Public Sub PopulateComplete()
            IsDropDownOpen = HasItems
        End Sub
    End Class

End Namespace
