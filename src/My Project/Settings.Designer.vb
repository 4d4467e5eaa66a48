Namespace My

    ''' <summary>
    ''' The program's settings, read from the applicationSettings of CacheMyWork.exe.config.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public ReadOnly Property DisplayInvisibleWindows() As Boolean
            Get
                Return CType(Me("DisplayInvisibleWindows"), Boolean)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.CacheMyWork.My.MySettings
            Get
                Return Global.CacheMyWork.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
