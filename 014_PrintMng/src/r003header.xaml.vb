#Region "Imports"

Imports LogLib

#End Region

Public Class R003Header
    Inherits System.Windows.Controls.UserControl

    Private Const CLASS_NAME As String = "R003Header"

    Public Sub New()

        ' Exceptions are logged and swallowed, so construction still returns a control, possibly
        ' without its fixed size.
        Try
            ' Loads the XAML-defined content first, so the fixed size set afterwards overrides any
            ' Height or Width given in markup.
            Me.InitializeComponent()

            ' Device-independent units of 1/96 inch: 1050 / 96 is about 10.9 inches wide.
            Me.Height = 28
            Me.Width = 1050

        Catch ex As Exception
            ' エラーログ出力処理
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Initial, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

End Class
