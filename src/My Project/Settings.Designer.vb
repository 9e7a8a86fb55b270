Namespace My
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SettingComport() As String
            Get
                Return CType(Me("SettingComport"), String)
            End Get
            Set(value As String)
                Me("SettingComport") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SettingsBaudrate() As String
            Get
                Return CType(Me("SettingsBaudrate"), String)
            End Get
            Set(value As String)
                Me("SettingsBaudrate") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Terminal.My.MySettings
            Get
                Return Global.Terminal.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
