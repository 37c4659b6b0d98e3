' Stand-in for WPF's System.Windows.MessageBox (assembly PresentationFramework), which Mono has not got. Nothing
' is drawn and nobody answers: a box answers the default of its button set (the default result the call names
' when it is one of the set's buttons, else OK or Yes), unless a test has queued another answer in Answers. The
' text of every box is kept in Shown, so that a test can tell which message the code raised.

Namespace System.Windows

    Public Enum MessageBoxButton
        OK = 0
        OKCancel = 1
        YesNoCancel = 3
        YesNo = 4
    End Enum

    Public Enum MessageBoxResult
        None = 0
        OK = 1
        Cancel = 2
        Yes = 6
        No = 7
    End Enum

    Public Enum MessageBoxImage
        None = 0
        [Error] = 16
        Question = 32
        Warning = 48
        Information = 64
    End Enum

    Public Enum MessageBoxOptions
        None = 0
        ServiceNotification = &H200000
    End Enum

    Public NotInheritable Class MessageBox

        ''' <summary>The texts of the boxes shown, oldest first.</summary>
        Public Shared ReadOnly Shown As New List(Of String)

        ''' <summary>Answers a test sets for the next boxes, in order.</summary>
        Public Shared ReadOnly Answers As New Queue(Of MessageBoxResult)

        Private Sub New()
        End Sub

        Public Shared Function Show(ByVal messageBoxText As String) As MessageBoxResult
            Return Answer(messageBoxText, MessageBoxButton.OK, MessageBoxResult.None)
        End Function

        Public Shared Function Show(ByVal messageBoxText As String, ByVal caption As String, ByVal button As MessageBoxButton,
                                    ByVal icon As MessageBoxImage, ByVal defaultResult As MessageBoxResult) As MessageBoxResult
            Return Answer(messageBoxText, button, defaultResult)
        End Function

        Public Shared Function Show(ByVal messageBoxText As String, ByVal caption As String, ByVal button As MessageBoxButton,
                                    ByVal icon As MessageBoxImage, ByVal defaultResult As MessageBoxResult,
                                    ByVal options As MessageBoxOptions) As MessageBoxResult
            Return Answer(messageBoxText, button, defaultResult)
        End Function

        Private Shared Function Answer(ByVal text As String, ByVal button As MessageBoxButton, ByVal defaultResult As MessageBoxResult) As MessageBoxResult
            Shown.Add(text)
            If Answers.Count > 0 Then Return Answers.Dequeue()

            Dim results() As MessageBoxResult
            Select Case button
                Case MessageBoxButton.OKCancel
                    results = {MessageBoxResult.OK, MessageBoxResult.Cancel}
                Case MessageBoxButton.YesNo
                    results = {MessageBoxResult.Yes, MessageBoxResult.No}
                Case MessageBoxButton.YesNoCancel
                    results = {MessageBoxResult.Yes, MessageBoxResult.No, MessageBoxResult.Cancel}
                Case Else
                    results = {MessageBoxResult.OK}
            End Select
            Return If(results.Contains(defaultResult), defaultResult, results(0))
        End Function

    End Class

End Namespace
