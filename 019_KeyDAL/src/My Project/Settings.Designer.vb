Namespace My
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>Address of the vendor's registration site.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://registro.vendor.example/")>
        Public ReadOnly Property UrlSiteRegistro() As String
            Get
                Return CType(Me("UrlSiteRegistro"), String)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Key.DAL.My.MySettings
            Get
                Return Global.Key.DAL.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
