#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' グローバルフォーム、アプリケーション、その他の要素へのエイリアスを提供するモジュール 
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' ThreadSafeObjectProvider keeps one instance per thread, created on first GetInstance.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        ''' <summary>
        ''' Backs the User property below. A thread's first read of User creates that thread's
        ''' instance, and later reads on the same thread get that same object back.
        ''' </summary>
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        ''' <summary>
        ''' メインアプリケーションオブジェクトを含みます。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' Casts the running WPF application to this project's Application type. The result
                ' is Nothing when no application is running.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' コンピュータに関する情報を含みます。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                ' Computer is fetched through the provider on each read rather than kept in one
                ' shared field, so a worker thread never works with the UI thread's Computer
                ' object.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' 現在の Web ユーザーまたは Windows ユーザーに関する情報を含みます。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                ' Works the same way as Computer. Two threads reading My.User hold two different
                ' User objects.
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' アプリケーションのイベント ログにアクセスします。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                ' Each thread logs through its own Log object, so two threads writing at once use
                ' two separate Log instances.
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Module fields are set before any member runs, so declaring these after Log has no effect
        ''' on it.
        ''' </summary>
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' Backs Windows below. Because MyWindows is per thread, a window cached through My.Windows
        ''' on one thread is not seen by another thread. That thread gets a fresh MyWindows whose
        ''' window fields are all Nothing, and reading a property there builds a second window.
        ''' </summary>
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        ''' <summary>
        ''' アプリケーションのウィンドウを返します。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Returns this thread's MyWindows, so cached windows are held per thread.
                Return s_Windows.GetInstance()
            End Get
        End Property
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Partial Friend NotInheritable Class MyWindows
            ''' <summary>
            ''' Public field, so the cached window can be checked without triggering creation.
            ''' </summary>
            Public m_MainWindow As MainWindow
            ''' <summary>
            ''' Trace: the first read finds m_MainWindow Nothing and runs MainWindow's constructor,
            ''' then stores the result. A second read returns that same object. Setting Nothing
            ''' empties the field, so the next read constructs a new, distinct window.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property MainWindow() As MainWindow
                Get
                    ' Builds the window on first read and returns the cached one afterwards.
                    Me.m_MainWindow = Create__Instance__(Of MainWindow)(Me.m_MainWindow)
                    Return Me.m_MainWindow
                End Get
                Set(ByVal Value As MainWindow)
                    ' Assigning the cached instance itself changes nothing.
                    If (Value Is Me.m_MainWindow) Then
                        ' This also covers assigning Nothing when nothing is cached: both sides
                        ' are Nothing, so the setter returns here before reaching the checks
                        ' below.
                        Return
                    End If
                    ' Only Nothing may be assigned, and it drops the cached reference.
                    If (Not Value Is Nothing) Then
                        ' Any other window fails here, even a different instance of MainWindow.
                        ' The cached window can only be replaced by clearing it and then reading
                        ' the property again.
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    ' m_MainWindow is passed ByRef, so setting the parameter to Nothing inside
                    ' Dispose__Instance__ clears this field.
                    Me.Dispose__Instance__(Of MainWindow)(Me.m_MainWindow)
                End Set
            End Property
            ''' <summary>
            ''' ThreadStatic gives each thread its own table. An inline initializer would run on one
            ''' thread only, so the table is created on first use below.
            ''' </summary>
            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            ''' <summary>
            ''' Takes no arguments, so the provider can create one MyWindows per thread. The window
            ''' fields shown start as Nothing until their properties are read.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never), Global.System.Diagnostics.DebuggerHidden()> _
            Public Sub New()
                MyBase.New()
            End Sub
            ''' <summary>
            ''' Equals, GetHashCode and ToString only forward to Object's versions.
            ''' EditorBrowsable(Never) keeps them out of the editor's member lists, so My.Windows
            ''' shows only its window properties.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            ''' <summary>
            ''' Overloads rather than Overrides, because Object.GetType cannot be overridden. Code
            ''' outside the assembly still reaches Object.GetType.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                ' Returns MyWindows for Friend callers, hiding Object.GetType.
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function
            ''' <summary>
            ''' Each report property follows the MainWindow pattern: one cached window per type,
            ''' cleared only by assigning Nothing.
            ''' </summary>
            Public m_R001Report As R001Report
            ''' <summary>
            ''' The property has the same shape as MainWindow. Its first read runs R001Report's
            ''' constructor through Create__Instance__, and assigning any value other than Nothing
            ''' or the cached window throws ArgumentException.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R001Report() As R001Report
                Get
                    ' Trace: with m_R001Report Nothing, Create__Instance__ returns a new window
                    ' and this line stores it. With a window already stored, the same reference
                    ' comes back, and the assignment writes it over itself.
                    Me.m_R001Report = Create__Instance__(Of R001Report)(Me.m_R001Report)
                    Return Me.m_R001Report
                End Get
                Set(ByVal Value As R001Report)
                    If (Value Is Me.m_R001Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R001Report)(Me.m_R001Report)
                End Set
            End Property
            ''' <summary>
            ''' Each report type has its own field. R002Report and R001Report can therefore be
            ''' cached at the same time, one window per type on each thread.
            ''' </summary>
            Public m_R002Report As R002Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R002Report() As R002Report
                Get
                    Me.m_R002Report = Create__Instance__(Of R002Report)(Me.m_R002Report)
                    Return Me.m_R002Report
                End Get
                Set(ByVal Value As R002Report)
                    If (Value Is Me.m_R002Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R002Report)(Me.m_R002Report)
                End Set
            End Property
            ''' <summary>
            ''' Clearing R003Report leaves every other cached window untouched, because each setter
            ''' clears only its own field.
            ''' </summary>
            Public m_R003Report As R003Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R003Report() As R003Report
                Get
                    Me.m_R003Report = Create__Instance__(Of R003Report)(Me.m_R003Report)
                    Return Me.m_R003Report
                End Get
                Set(ByVal Value As R003Report)
                    If (Value Is Me.m_R003Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R003Report)(Me.m_R003Report)
                End Set
            End Property
            ''' <summary>
            ''' Reading R004Report from inside R004Report's own constructor throws
            ''' InvalidOperationException, as for every property here. Reading a different report's
            ''' property from that constructor is allowed.
            ''' </summary>
            Public m_R004Report As R004Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R004Report() As R004Report
                Get
                    Me.m_R004Report = Create__Instance__(Of R004Report)(Me.m_R004Report)
                    Return Me.m_R004Report
                End Get
                Set(ByVal Value As R004Report)
                    If (Value Is Me.m_R004Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R004Report)(Me.m_R004Report)
                End Set
            End Property
            ''' <summary>
            ''' If R005Report's constructor throws, the getter's assignment never happens. The field
            ''' stays Nothing, and the next read tries construction again.
            ''' </summary>
            Public m_R005Report As R005Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R005Report() As R005Report
                Get
                    Me.m_R005Report = Create__Instance__(Of R005Report)(Me.m_R005Report)
                    Return Me.m_R005Report
                End Get
                Set(ByVal Value As R005Report)
                    If (Value Is Me.m_R005Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R005Report)(Me.m_R005Report)
                End Set
            End Property
            ''' <summary>
            ''' A new report window needs only a copy of this field-and-property block with its own
            ''' type. Create__Instance__ and Dispose__Instance__ are generic and need no change,
            ''' provided the type is a Window with a public parameterless constructor.
            ''' </summary>
            Public m_R010Report As R010Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R010Report() As R010Report
                Get
                    Me.m_R010Report = Create__Instance__(Of R010Report)(Me.m_R010Report)
                    Return Me.m_R010Report
                End Get
                Set(ByVal Value As R010Report)
                    If (Value Is Me.m_R010Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R010Report)(Me.m_R010Report)
                End Set
            End Property
            ''' <summary>
            ''' Like the others, the field is Public, so R011Report can be tested with "Is Nothing"
            ''' through m_R011Report without reading the property and constructing the window.
            ''' </summary>
            Public m_R011Report As R011Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R011Report() As R011Report
                Get
                    Me.m_R011Report = Create__Instance__(Of R011Report)(Me.m_R011Report)
                    Return Me.m_R011Report
                End Get
                Set(ByVal Value As R011Report)
                    If (Value Is Me.m_R011Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R011Report)(Me.m_R011Report)
                End Set
            End Property
            ''' <summary>
            ''' Writing m_R012Report directly skips the setter's only-Nothing rule. The property
            ''' getter then returns whatever was stored there.
            ''' </summary>
            Public m_R012Report As R012Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R012Report() As R012Report
                Get
                    Me.m_R012Report = Create__Instance__(Of R012Report)(Me.m_R012Report)
                    Return Me.m_R012Report
                End Get
                Set(ByVal Value As R012Report)
                    If (Value Is Me.m_R012Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R012Report)(Me.m_R012Report)
                End Set
            End Property
            ''' <summary>
            ''' R013Report is the last cached window in this class and follows the same create,
            ''' cache and clear steps as the fields above.
            ''' </summary>
            Public m_R013Report As R013Report
            <Global.System.Diagnostics.DebuggerHidden()> _
            Public Property R013Report() As R013Report
                Get
                    Me.m_R013Report = Create__Instance__(Of R013Report)(Me.m_R013Report)
                    Return Me.m_R013Report
                End Get
                Set(ByVal Value As R013Report)
                    If (Value Is Me.m_R013Report) Then
                        Return
                    End If
                    If (Not Value Is Nothing) Then
                        Throw New ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Of R013Report)(Me.m_R013Report)
                End Set
            End Property
            ''' <summary>
            ''' A single generic helper serves every property, and its constraint requires a Window
            ''' with a public parameterless constructor. Example: MainWindow's constructor reads
            ''' My.Windows.MainWindow. m_MainWindow is still Nothing because the getter has not
            ''' stored the result yet, so MainWindow is found in this thread's table and the read
            ''' throws instead of recursing.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If (instance Is Nothing) Then
                    ' The table is Nothing only before this thread's first creation. After that it
                    ' is reused and emptied entry by entry in the Finally below. Because
                    ' ContainsKey runs before Add, the Add never meets a duplicate key.
                    If (Not s_WindowBeingCreated Is Nothing) Then
                        ' A type already recorded on this thread makes the access fail instead of
                        ' building a second window.
                        If (s_WindowBeingCreated.ContainsKey(GetType(T))) Then
                            ' The exception reaches the constructor that made the nested access.
                            ' If that constructor lets it escape, the outer creation fails too,
                            ' and its Finally still removes the outer type's entry.
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' Created lazily here because the ThreadStatic field starts as Nothing on
                        ' every thread.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    ' Marks T as under construction on this thread before its constructor runs. A
                    ' My.Windows access to T from that constructor is then caught above.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    ' The new window is returned, not stored; the calling getter stores it.
                    Try
                        ' Creation needs no lock: the table and the MyWindows instance both belong
                        ' to the calling thread.
                        Return New T()
                    Finally
                        ' Runs whether the constructor succeeds or throws, so a failed
                        ' construction does not leave T marked and block every later access to
                        ' that property on this thread.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                End If
                ' An existing instance is returned unchanged, so the constructor runs once per
                ' cached window.
                Return instance
            End Function
            ''' <summary>
            ''' An instance method that uses no instance state; ByRef is what lets it clear the
            ''' caller's field. A cleared window that is still shown stays open, and a later read of
            ''' the property builds a separate one alongside it.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' Clears only the reference; the window itself is not closed here.
                instance = Nothing
            End Sub
        End Class
    End Module
End Namespace

#End If
