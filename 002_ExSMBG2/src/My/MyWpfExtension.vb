#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' グローバルフォーム、アプリケーション、その他の要素へのエイリアスを提供するモジュール
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' The Computer instance is created lazily on the first GetInstance call, not when the
        ''' module loads.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        ''' <summary>
        ''' メインアプリケーションオブジェクトを含みます。
        ''' </summary>
        Friend ReadOnly Property Application() As Object
            Get
                ' Typed As Object, so members called through My.Application, such as OutPutErr,
                ' are resolved at run time against the current WPF Application.
                Return Global.System.Windows.Application.Current
            End Get
        End Property
        ''' <summary>
        ''' コンピュータに関する情報を含みます。
        ''' </summary>
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property
    End Module
End Namespace

Partial Class Application
    Inherits Global.System.Windows.Application
    ''' <summary>
    ''' アプリケーションのアセンブリ情報(名前、バージョン等)
    ''' </summary>
    Public ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            ' A new AssemblyInfo is built on every read, from the assembly that contains this
            ' code.
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class

#End If
