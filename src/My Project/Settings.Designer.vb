Namespace My

    ''' <summary>The program's settings; their values stand in App.config, their defaults below.</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default]() As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>The SQL Server: host,port.</summary>
        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("127.0.0.1,14330")>
        Public ReadOnly Property SUNUCU() As String
            Get
                Return CStr(Me("SUNUCU"))
            End Get
        End Property

        ''' <summary>The program's login.</summary>
        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("muhasebe")>
        Public ReadOnly Property GIRIS() As String
            Get
                Return CStr(Me("GIRIS"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("Muhasebe.1")>
        Public ReadOnly Property SIFRE() As String
            Get
                Return CStr(Me("SIFRE"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("MUHASEBE")>
        Public ReadOnly Property DATABASENAME() As String
            Get
                Return CStr(Me("DATABASENAME"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("Sirket.1")>
        Public ReadOnly Property USERPWD() As String
            Get
                Return CStr(Me("USERPWD"))
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("ADMIN")>
        Public ReadOnly Property KULLANICI() As String
            Get
                Return CStr(Me("KULLANICI"))
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
