Option Strict On
Option Explicit On

Namespace My

    ' The addresses of the web services, read from applicationSettings in Belleno.exe.config
    ' (App.config); the defaults are the services' own addresses.
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.activation-provider.example/webservice/attivazione.asmx")>  _
        Public ReadOnly Property Belleno_wsAttivazione_Attivazione() As String
            Get
                Return CType(Me("Belleno_wsAttivazione_Attivazione"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://ca.activation-provider.example/ws_certEnroll/autoenroll.asmx")>  _
        Public ReadOnly Property Belleno_wsEnroll_AutoEnroll() As String
            Get
                Return CType(Me("Belleno_wsEnroll_AutoEnroll"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://ca.certservice.example/ws_CertEnrollNew/autoenroll.asmx")>  _
        Public ReadOnly Property Belleno_ws_certEnrollNew_AutoEnroll() As String
            Get
                Return CType(Me("Belleno_ws_certEnrollNew_AutoEnroll"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://ws.example/ws_provisioningbelleno/attivazione.asmx")>  _
        Public ReadOnly Property Belleno_ws_ProvisioningBelleno_Attivazione() As String
            Get
                Return CType(Me("Belleno_ws_ProvisioningBelleno_Attivazione"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://logservice.example/webservice/logesecuzione.asmx")>  _
        Public ReadOnly Property Belleno_wsLogEsecuzione_LogEsecuzione() As String
            Get
                Return CType(Me("Belleno_wsLogEsecuzione_LogEsecuzione"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://update.example/webservice/updater.asmx")>  _
        Public ReadOnly Property Belleno_wsUpdater_Updater() As String
            Get
                Return CType(Me("Belleno_wsUpdater_Updater"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://sync.example/webservice/filesyn.asmx")>  _
        Public ReadOnly Property Belleno_wsMacro_FileSyn() As String
            Get
                Return CType(Me("Belleno_wsMacro_FileSyn"),String)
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
        Friend ReadOnly Property Settings() As Global.Belleno.My.MySettings
            Get
                Return Global.Belleno.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
