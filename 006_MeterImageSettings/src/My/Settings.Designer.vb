Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3835,8986")>  _
        Public ReadOnly Property VENDER_ID() As String
            Get
                Return CType(Me("VENDER_ID"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("21,4099")>  _
        Public ReadOnly Property PRODUCT_ID() As String
            Get
                Return CType(Me("PRODUCT_ID"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("64")>  _
        Public ReadOnly Property REPORT_SIZE() As Integer
            Get
                Return CType(Me("REPORT_SIZE"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("176")>  _
        Public ReadOnly Property IMG_WIDTH_16Bit() As Integer
            Get
                Return CType(Me("IMG_WIDTH_16Bit"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("198")>  _
        Public ReadOnly Property IMG_HEIGHT_16Bit() As Integer
            Get
                Return CType(Me("IMG_HEIGHT_16Bit"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("176")>  _
        Public ReadOnly Property IMG_WIDTH_4Bit() As Integer
            Get
                Return CType(Me("IMG_WIDTH_4Bit"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("64")>  _
        Public ReadOnly Property IMG_HEIGHT_4Bit() As Integer
            Get
                Return CType(Me("IMG_HEIGHT_4Bit"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1024")>  _
        Public Property BINARY_DATA_SIZE() As Integer
            Get
                Return CType(Me("BINARY_DATA_SIZE"),Integer)
            End Get
            Set
                Me("BINARY_DATA_SIZE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<%APP_PATH%>\log")>  _
        Public Property LOG_PATH() As String
            Get
                Return CType(Me("LOG_PATH"),String)
            End Get
            Set
                Me("LOG_PATH") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<%APP_PATH%>\img16")>  _
        Public Property IMG_PATH_16Bit() As String
            Get
                Return CType(Me("IMG_PATH_16Bit"),String)
            End Get
            Set
                Me("IMG_PATH_16Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property LOG_LEVEL() As Integer
            Get
                Return CType(Me("LOG_LEVEL"),Integer)
            End Get
            Set
                Me("LOG_LEVEL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<%APP_PATH%>\img4")>  _
        Public Property IMG_PATH_4Bit() As String
            Get
                Return CType(Me("IMG_PATH_4Bit"),String)
            End Get
            Set
                Me("IMG_PATH_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFF")>  _
        Public Property IMG_BACKGROUND_COLOR_4Bit() As String
            Get
                Return CType(Me("IMG_BACKGROUND_COLOR_4Bit"),String)
            End Get
            Set
                Me("IMG_BACKGROUND_COLOR_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ＭＳ ゴシック,9.75,0,#000000")>  _
        Public Property IMG_NAME_FONT_4Bit() As String
            Get
                Return CType(Me("IMG_NAME_FONT_4Bit"),String)
            End Get
            Set
                Me("IMG_NAME_FONT_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("中段中央寄せ")>  _
        Public Property IMG_NAME_POSITION_4Bit() As String
            Get
                Return CType(Me("IMG_NAME_POSITION_4Bit"),String)
            End Get
            Set
                Me("IMG_NAME_POSITION_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property IMG_NAME_MARGIN_TOP_4Bit() As Single
            Get
                Return CType(Me("IMG_NAME_MARGIN_TOP_4Bit"),Single)
            End Get
            Set
                Me("IMG_NAME_MARGIN_TOP_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property IMG_NAME_MARGIN_LEFT_4Bit() As Single
            Get
                Return CType(Me("IMG_NAME_MARGIN_LEFT_4Bit"),Single)
            End Get
            Set
                Me("IMG_NAME_MARGIN_LEFT_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property IMG_NAME_MARGIN_RIGHT_4Bit() As Single
            Get
                Return CType(Me("IMG_NAME_MARGIN_RIGHT_4Bit"),Single)
            End Get
            Set
                Me("IMG_NAME_MARGIN_RIGHT_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property IMG_NAME_MARGIN_BOTTOM_4Bit() As Single
            Get
                Return CType(Me("IMG_NAME_MARGIN_BOTTOM_4Bit"),Single)
            End Get
            Set
                Me("IMG_NAME_MARGIN_BOTTOM_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property IMG_NAME_LINE_HEIGHT_4Bit() As Single
            Get
                Return CType(Me("IMG_NAME_LINE_HEIGHT_4Bit"),Single)
            End Get
            Set
                Me("IMG_NAME_LINE_HEIGHT_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property IMG_NAME_TEXT_4Bit() As String
            Get
                Return CType(Me("IMG_NAME_TEXT_4Bit"),String)
            End Get
            Set
                Me("IMG_NAME_TEXT_4Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ＭＳ ゴシック,9.75,0,#000000")>  _
        Public Property IMG_EDIT_FONT_16Bit() As String
            Get
                Return CType(Me("IMG_EDIT_FONT_16Bit"),String)
            End Get
            Set
                Me("IMG_EDIT_FONT_16Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property IMG_EDIT_TEXT_16Bit() As String
            Get
                Return CType(Me("IMG_EDIT_TEXT_16Bit"),String)
            End Get
            Set
                Me("IMG_EDIT_TEXT_16Bit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#000000")>  _
        Public Property IMG_EDIT_BACKGROUND_COLOR() As String
            Get
                Return CType(Me("IMG_EDIT_BACKGROUND_COLOR"),String)
            End Get
            Set
                Me("IMG_EDIT_BACKGROUND_COLOR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFF")>  _
        Public Property IMG_EDIT_TEXT_BACKGROUND_COLOR() As String
            Get
                Return CType(Me("IMG_EDIT_TEXT_BACKGROUND_COLOR"),String)
            End Get
            Set
                Me("IMG_EDIT_TEXT_BACKGROUND_COLOR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("下段中央寄せ")>  _
        Public Property IMG_EDIT_POSITION() As String
            Get
                Return CType(Me("IMG_EDIT_POSITION"),String)
            End Get
            Set
                Me("IMG_EDIT_POSITION") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("128")>  _
        Public Property IMG_EDIT_TRANSPARENT() As Integer
            Get
                Return CType(Me("IMG_EDIT_TRANSPARENT"),Integer)
            End Get
            Set
                Me("IMG_EDIT_TRANSPARENT") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property IMG_EDIT_POS_X() As Single
            Get
                Return CType(Me("IMG_EDIT_POS_X"),Single)
            End Get
            Set
                Me("IMG_EDIT_POS_X") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property IMG_EDIT_POS_Y() As Single
            Get
                Return CType(Me("IMG_EDIT_POS_Y"),Single)
            End Get
            Set
                Me("IMG_EDIT_POS_Y") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property DISP_TIME() As Integer
            Get
                Return CType(Me("DISP_TIME"),Integer)
            End Get
            Set
                Me("DISP_TIME") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DISP_TIME_KBN() As Integer
            Get
                Return CType(Me("DISP_TIME_KBN"),Integer)
            End Get
            Set
                Me("DISP_TIME_KBN") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property METER_TYPE() As Integer
            Get
                Return CType(Me("METER_TYPE"),Integer)
            End Get
            Set
                Me("METER_TYPE") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("220")>  _
        Public ReadOnly Property IMG_HEIGHT2_16Bit() As Integer
            Get
                Return CType(Me("IMG_HEIGHT2_16Bit"),Integer)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.MeterImageSettings.My.MySettings
            Get
                Return Global.MeterImageSettings.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
