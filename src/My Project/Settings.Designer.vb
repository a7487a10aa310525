Namespace My
    ''' <summary>
    ''' User settings kept between runs: the serial port, the last profile folder, the last firmware
    ''' folder and the last assembler file.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property CommPort() As String
            Get
                Return CType(Me("CommPort"), String)
            End Get
            Set(value As String)
                Me("CommPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PathProfili() As String
            Get
                Return CType(Me("PathProfili"), String)
            End Get
            Set(value As String)
                Me("PathProfili") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PathFileAsm() As String
            Get
                Return CType(Me("PathFileAsm"), String)
            End Get
            Set(value As String)
                Me("PathFileAsm") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("menu.asm")>
        Public Property MenuFile() As String
            Get
                Return CType(Me("MenuFile"), String)
            End Get
            Set(value As String)
                Me("MenuFile") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.CheckPoint4setup.My.MySettings
            Get
                Return Global.CheckPoint4setup.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
