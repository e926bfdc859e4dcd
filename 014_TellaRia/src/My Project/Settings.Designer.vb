'------------------------------------------------------------------------------
' Settings of TellaRia: every host, URL, port and credential the code names, with what the code
' names as the default. Runs and tests point them at the stand-ins on 127.0.0.1.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.PublicSettingsSingleFileGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.example/")>  _
        Public Property Url_app() As String
            Get
                Return CType(Me("Url_app"),String)
            End Get
            Set
                Me("Url_app") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.erpsync.example/")>  _
        Public Property Url_app_erpsync() As String
            Get
                Return CType(Me("Url_app_erpsync"),String)
            End Get
            Set
                Me("Url_app_erpsync") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.erp-sync.example/")>  _
        Public Property Url_app_erp_sync() As String
            Get
                Return CType(Me("Url_app_erp_sync"),String)
            End Get
            Set
                Me("Url_app_erp_sync") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://apptest.erp-sync.example/")>  _
        Public Property Url_apptest_erp_sync() As String
            Get
                Return CType(Me("Url_apptest_erp_sync"),String)
            End Get
            Set
                Me("Url_apptest_erp_sync") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://erp-sync.example/")>  _
        Public Property Url_erp_sync() As String
            Get
                Return CType(Me("Url_erp_sync"),String)
            End Get
            Set
                Me("Url_erp_sync") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.obralin.com.br/")>  _
        Public Property Url_app_obralin() As String
            Get
                Return CType(Me("Url_app_obralin"),String)
            End Get
            Set
                Me("Url_app_obralin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.gestao.example/")>  _
        Public Property Url_app_gestao() As String
            Get
                Return CType(Me("Url_app_gestao"),String)
            End Get
            Set
                Me("Url_app_gestao") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.orbita.example/")>  _
        Public Property Url_app_orbita() As String
            Get
                Return CType(Me("Url_app_orbita"),String)
            End Get
            Set
                Me("Url_app_orbita") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.sincapi.example/")>  _
        Public Property Url_app_sincapi() As String
            Get
                Return CType(Me("Url_app_sincapi"),String)
            End Get
            Set
                Me("Url_app_sincapi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.erp-service.example/")>  _
        Public Property Url_app_erp_service() As String
            Get
                Return CType(Me("Url_app_erp_service"),String)
            End Get
            Set
                Me("Url_app_erp_service") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.sinc-service.example/")>  _
        Public Property Url_app_sinc_service() As String
            Get
                Return CType(Me("Url_app_sinc_service"),String)
            End Get
            Set
                Me("Url_app_sinc_service") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.sincservice.example/")>  _
        Public Property Url_app_sincservice() As String
            Get
                Return CType(Me("Url_app_sincservice"),String)
            End Get
            Set
                Me("Url_app_sincservice") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.sync-service.example/")>  _
        Public Property Url_app_sync_service() As String
            Get
                Return CType(Me("Url_app_sync_service"),String)
            End Get
            Set
                Me("Url_app_sync_service") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.erpcloud.example/")>  _
        Public Property Url_app_erpcloud() As String
            Get
                Return CType(Me("Url_app_erpcloud"),String)
            End Get
            Set
                Me("Url_app_erpcloud") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.erp-cloud.example/")>  _
        Public Property Url_app_erp_cloud() As String
            Get
                Return CType(Me("Url_app_erp_cloud"),String)
            End Get
            Set
                Me("Url_app_erp_cloud") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.cloudvendor.example/")>  _
        Public Property Url_app_cloudvendor() As String
            Get
                Return CType(Me("Url_app_cloudvendor"),String)
            End Get
            Set
                Me("Url_app_cloudvendor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.backend.example/")>  _
        Public Property Url_app_backend() As String
            Get
                Return CType(Me("Url_app_backend"),String)
            End Get
            Set
                Me("Url_app_backend") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://app.sistema.example/")>  _
        Public Property Url_app_sistema() As String
            Get
                Return CType(Me("Url_app_sistema"),String)
            End Get
            Set
                Me("Url_app_sistema") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://supabase-project.example")>  _
        Public Property Url_supabase() As String
            Get
                Return CType(Me("Url_supabase"),String)
            End Get
            Set
                Me("Url_supabase") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YOUR_API_TOKEN")>  _
        Public Property ApiToken() As String
            Get
                Return CType(Me("ApiToken"),String)
            End Get
            Set
                Me("ApiToken") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<API_TOKEN>")>  _
        Public Property ApiToken2() As String
            Get
                Return CType(Me("ApiToken2"),String)
            End Get
            Set
                Me("ApiToken2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YOUR_API_TOKEN_HERE")>  _
        Public Property ApiToken3() As String
            Get
                Return CType(Me("ApiToken3"),String)
            End Get
            Set
                Me("ApiToken3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YOUR_API_KEY")>  _
        Public Property ApiKey() As String
            Get
                Return CType(Me("ApiKey"),String)
            End Get
            Set
                Me("ApiKey") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YOUR_SUPABASE_API_KEY")>  _
        Public Property SupabaseApiKey() As String
            Get
                Return CType(Me("SupabaseApiKey"),String)
            End Get
            Set
                Me("SupabaseApiKey") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("smtp.hostinger.com.br")>  _
        Public Property SmtpHost() As String
            Get
                Return CType(Me("SmtpHost"),String)
            End Get
            Set
                Me("SmtpHost") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("587")>  _
        Public Property SmtpPorta() As Integer
            Get
                Return CType(Me("SmtpPorta"),Integer)
            End Get
            Set
                Me("SmtpPorta") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("checkin@mail.example")>  _
        Public Property SmtpUsuario() As String
            Get
                Return CType(Me("SmtpUsuario"),String)
            End Get
            Set
                Me("SmtpUsuario") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SMTP_PASSWORD")>  _
        Public Property SmtpSenha() As String
            Get
                Return CType(Me("SmtpSenha"),String)
            End Get
            Set
                Me("SmtpSenha") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("192.168.88.179")>  _
        Public Property MysqlIpDebug() As String
            Get
                Return CType(Me("MysqlIpDebug"),String)
            End Get
            Set
                Me("MysqlIpDebug") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3306")>  _
        Public Property MysqlPortaDebug() As String
            Get
                Return CType(Me("MysqlPortaDebug"),String)
            End Get
            Set
                Me("MysqlPortaDebug") = value
            End Set
        End Property

    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.TellaRia.My.MySettings
            Get
                Return Global.TellaRia.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
