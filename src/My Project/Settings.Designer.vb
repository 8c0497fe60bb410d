Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("F7")>
        Public Property HotKey() As Global.System.Windows.Forms.Keys
            Get
                Return CType(Me("HotKey"), Global.System.Windows.Forms.Keys)
            End Get
            Set(ByVal value As Global.System.Windows.Forms.Keys)
                Me("HotKey") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Developer_Tool.My.MySettings
            Get
                Return Global.Developer_Tool.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
