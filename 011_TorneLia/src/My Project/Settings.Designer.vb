Namespace My
    ''' <summary>
    ''' Every host the installer talks to, with what the code names as the default. Runs and tests
    ''' point them at the stand-ins on 127.0.0.1 (applicationSettings of TorneLia.exe.config).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>Folder of the download host that serves JOIN.exe and Join.zip.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://downloads.example/arquivos/")>
        Public ReadOnly Property UrlDownloads() As String
            Get
                Return CType(Me("UrlDownloads"), String)
            End Get
        End Property

        ''' <summary>CNPJ lookup service; the CNPJ is appended.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.receitaws.com.br/v1/cnpj/")>
        Public ReadOnly Property UrlConsultaCnpj() As String
            Get
                Return CType(Me("UrlConsultaCnpj"), String)
            End Get
        End Property

        ''' <summary>SMTP server of the new-client notice.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("smtp.hostinger.com.br")>
        Public ReadOnly Property SmtpHost() As String
            Get
                Return CType(Me("SmtpHost"), String)
            End Get
        End Property

        ''' <summary>Its port (STARTTLS).</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("587")>
        Public ReadOnly Property SmtpPorta() As Integer
            Get
                Return CType(Me("SmtpPorta"), Integer)
            End Get
        End Property

        ''' <summary>Password of the new-client notice's mail account.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("SMTP_PASSWORD_PLACEHOLDER")>
        Public ReadOnly Property SmtpSenha() As String
            Get
                Return CType(Me("SmtpSenha"), String)
            End Get
        End Property

        ''' <summary>The vendor's app data API.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.vendor.example/")>
        Public ReadOnly Property UrlApp() As String
            Get
                Return CType(Me("UrlApp"), String)
            End Get
        End Property

        ''' <summary>The vendor's MySQL server (client status), shown in the first panel.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("203.0.113.10")>
        Public ReadOnly Property IpServidorMysql() As String
            Get
                Return CType(Me("IpServidorMysql"), String)
            End Get
        End Property

        ''' <summary>Its port.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("33066")>
        Public ReadOnly Property PortaMysql() As String
            Get
                Return CType(Me("PortaMysql"), String)
            End Get
        End Property

        ''' <summary>The vendor's licence server (class API).</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://licencas.vendor.example/")>
        Public ReadOnly Property UrlServidorLicencas() As String
            Get
                Return CType(Me("UrlServidorLicencas"), String)
            End Get
        End Property

        ''' <summary>Database of the vendor's MySQL server that holds the client registry.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("join")>
        Public ReadOnly Property MysqlBanco() As String
            Get
                Return CType(Me("MysqlBanco"), String)
            End Get
        End Property

        ''' <summary>Its login.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("join")>
        Public ReadOnly Property MysqlUsuario() As String
            Get
                Return CType(Me("MysqlUsuario"), String)
            End Get
        End Property

        ''' <summary>Its password.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property MysqlSenha() As String
            Get
                Return CType(Me("MysqlSenha"), String)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.TorneLia.My.MySettings
            Get
                Return Global.TorneLia.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
