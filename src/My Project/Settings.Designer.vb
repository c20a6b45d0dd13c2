Namespace My
    ''' <summary>
    ''' The library's settings (My Project/Settings.settings): the addresses of the mail service,
    ''' the SMS/OTP web service and the cloud file server. A host overrides them in its config file
    ''' (section applicationSettings/My.MySettings).
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("https://mailservice.example/api/mail/sendmail")> _
        Public ReadOnly Property MailServiceUrl() As String
            Get
                Return CType(Me("MailServiceUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/pmsWebService.asmx")> _
        Public ReadOnly Property pmsWebServiceUrl() As String
            Get
                Return CType(Me("pmsWebServiceUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("http://cloud.pms-files.example/")> _
        Public ReadOnly Property CloudFileServerUrl() As String
            Get
                Return CType(Me("CloudFileServerUrl"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
