' Stand-in for WPF's System.Windows.Controls.Control (assembly PresentationFramework), which Mono has not got:
' only the type, which a model's field is declared as. No control is drawn or laid out.

Namespace System.Windows.Controls

    Public Class Control
    End Class

End Namespace
