' Keeps the program to a single running instance with a named mutex and turns unhandled UI-thread
' exceptions into warning boxes. Startup tries to take the mutex, and only the instance that gets
' it subscribes to DispatcherUnhandledException. Exit releases the mutex, unsubscribes and ends
' the process. OutPutErr is public so other classes can send caught exceptions through the same
' filter: PostMessage errors are dropped, DBCommon errors get a fixed network message, and the
' rest show the caller's text plus the exception message.
Imports System.Threading
Imports System.Windows

Class Application
    Public LogoFileName As String = "logo.png"
    Private Const _ErrHeder = "MEQNET SMBG Viewer"
    Private Const _exeName = "ExSMBG2"
    ''' <summary>
    ''' Named after the executable, so every launch of this program opens the same system mutex; it
    ''' is created without an owner, and Application_Startup then tries to take it.
    ''' </summary>
    Private mutex As New Mutex(False, _exeName)
    Private Const ERR_MESSAGE As String =
            "Unable to update data." & vbNewLine &
            "Check network connection and operate it again." & vbNewLine &
            "If it cannot be operated, reboot the software."
    Private _TabletEdition As String = "0"

    ''' <summary>
    ''' タブレット版　or 通常パソコン版(0固定)
    ''' </summary>
    Public Property TabletEdition As String
        Get
            Return _TabletEdition
        End Get
        Set(ByVal value As String)
            _TabletEdition = value
        End Set
    End Property


    Private _IsSoftKeyBoardOpen As Boolean

    ''' <summary>
    ''' ソフトウェアキーボードオープン判定
    ''' </summary>
    Public ReadOnly Property IsSoftKeyboardOpen As Boolean
        Get
            Return _IsSoftKeyBoardOpen
        End Get
    End Property

    Private Sub Application_Startup(sender As Object, e As StartupEventArgs)

        ' A zero timeout tests without waiting, and False means another instance already owns the
        ' mutex.
        If mutex.WaitOne(0, False) = False Then
            MessageBox.Show("MEQNET SMBG Viewer is already running.", _ErrHeder,
                            MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK,
                            MessageBoxOptions.DefaultDesktopOnly Or MessageBoxOptions.ServiceNotification)
            mutex.Close()
            ' Setting the field to Nothing makes Application_Exit skip ReleaseMutex on a mutex
            ' this instance never acquired.
            mutex = Nothing
            Me.Shutdown()
            Return
        End If

        ' Only the instance that owns the mutex reports unhandled errors; Application_Exit removes the handler.
        AddHandler Me.DispatcherUnhandledException, AddressOf Application_DispatcherUnhandledException
    End Sub

    Private Sub Application_Exit(sender As Object, e As ExitEventArgs)
        Try
            If mutex IsNot Nothing Then
                mutex.ReleaseMutex()
                mutex.Close()
            End If

            RemoveHandler Me.DispatcherUnhandledException, AddressOf Application_DispatcherUnhandledException
            ' Ends the process with exit code -1 once the mutex is released.
            Environment.Exit(-1)
        Catch ex As Exception
            MessageBox.Show("Application_Exit Error" & ex.Message, _ErrHeder,
                            MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK,
                            MessageBoxOptions.ServiceNotification)
        End Try
    End Sub


    Private Sub Application_DispatcherUnhandledException(
            sender As Object, e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs)
        ' Marking the exception handled keeps the application running after the message box
        ' closes.
        e.Handled = True
        OutPutErr("Application_Error", e.Exception)
    End Sub

    Public Sub OutPutErr(errMsg As String, ex As Exception)
        ' Any exception raised while reporting, including one from a Nothing TargetSite, is caught
        ' and ignored.
        Try

            If Not isDispErr(ex) Then
                Exit Sub
            End If
            ' A type whose full name contains DBCommon after its first character gets the fixed
            ' network message instead of the exception text.
            If ex.TargetSite.ReflectedType.FullName.IndexOf("DBCommon") > 0 Then
                MessageBox.Show(ERR_MESSAGE, _ErrHeder,
                                MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK,
                                MessageBoxOptions.ServiceNotification)
                Exit Sub
            End If

            Dim calleClassName As String = ex.TargetSite.DeclaringType.Name
            Dim calleMethodName As String = ex.TargetSite.Name

            MessageBox.Show(errMsg & vbNewLine & ex.Message, _ErrHeder,
                            MessageBoxButton.OK, MessageBoxImage.Warning, MessageBoxResult.OK,
                            MessageBoxOptions.ServiceNotification)

        Catch ex2 As Exception

        End Try

    End Sub

    Private Function isDispErr(ByVal ex As Exception) As Boolean

        Dim calleClassName As String = ex.TargetSite.DeclaringType.Name
        Dim calleMethodName As String = ex.TargetSite.Name

        ' Exceptions thrown from PostMessage in UnsafeNativeMethods are never shown.
        If calleClassName = "UnsafeNativeMethods" AndAlso calleMethodName = "PostMessage" Then
            Return False
        End If

        Return True

    End Function
End Class
