' Stand-in for the WPF PresentationCore types the parts' view-models use (assembly PresentationCore), which Mono has
' not got: the Visibility values their properties hold and the wait cursor a view-model sets while it works. There
' is no screen: the cursor is only kept.

Namespace System.Windows

    Public Enum Visibility As Byte
        Visible = 0
        Hidden = 1
        Collapsed = 2
    End Enum

End Namespace

Namespace System.Windows.Input

    Public NotInheritable Class Cursor

        Friend Sub New()
        End Sub

    End Class

    Public NotInheritable Class Cursors

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Wait As New Cursor

    End Class

    Public NotInheritable Class Mouse

        Private Sub New()
        End Sub

        ''' <summary>The cursor set over the whole application (Nothing: each control's own).</summary>
        Public Shared Property OverrideCursor As Cursor

    End Class

End Namespace
