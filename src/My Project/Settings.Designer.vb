'------------------------------------------------------------------------------
' Generated from Settings.settings: the project's settings, with their defaults.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8731/crm")> _
        Public ReadOnly Property ZALRAFEN_webref1_CrmService() As String
            Get
                Return CType(Me("ZALRAFEN_webref1_CrmService"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global._ZALRAFEN.My.MySettings
            Get
                Return Global._ZALRAFEN.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
