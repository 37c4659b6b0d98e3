Namespace My

    ''' <summary>
    ''' POCTMng の設定（一覧画面の大きさ・位置・状態）
    ''' </summary>
    ''' <remarks>
    ''' MENU_SIZE: width, height (a negative height: none saved); MENU_LOCATION: left, top;
    ''' MENU_STATE: the WindowState number as text ("" keeps the window's own).
    ''' </remarks>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' There is one shared instance for the process. Synchronized wraps it so that settings
        ''' reads and writes from several threads are serialized.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The default "0, -1" parses to Width 0 and Height -1. That negative height is the marker
        ''' for no saved size, so readers must check Height before applying the size.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0, -1")>
        Public Property MENU_SIZE() As Global.System.Drawing.Size
            Get
                Return CType(Me("MENU_SIZE"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("MENU_SIZE") = value
            End Set
        End Property

        ''' <summary>
        ''' There is no default value here, so the collection is Nothing until a location is first
        ''' saved. Readers must handle Nothing as well as the left, top order of entries.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute()>
        Public Property MENU_LOCATION() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("MENU_LOCATION"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("MENU_LOCATION") = value
            End Set
        End Property

        ''' <summary>
        ''' The empty default means no state was saved; otherwise the text must parse as a
        ''' WindowState number.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property MENU_STATE() As String
            Get
                Return CType(Me("MENU_STATE"), String)
            End Get
            Set(ByVal value As String)
                Me("MENU_STATE") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' My.Settings reaches the same synchronized Default instance, so values saved through
        ''' either path are shared.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.POCTMng.My.MySettings
            Get
                Return Global.POCTMng.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
