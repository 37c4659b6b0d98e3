''' <summary>
''' The message boxes of the WPF stand-in (stubs/Wpf/PresentationFramework, loaded from bin/ by the parts'
''' WPF reference), reached by name: the tests compile against no WPF assembly.
''' </summary>
Public NotInheritable Class WpfMessageBox

    Private Shared ReadOnly Box As Type = Type.GetType("System.Windows.MessageBox, PresentationFramework", True)

    ''' <summary>The texts of the boxes shown since the last call, oldest first.</summary>
    Public Shared Function Take() As String()
        Dim shown As List(Of String) = CType(Box.GetField("Shown").GetValue(Nothing), List(Of String))
        Dim texts() As String = shown.ToArray()
        shown.Clear()
        Return texts
    End Function

End Class
