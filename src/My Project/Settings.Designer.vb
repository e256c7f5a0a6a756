Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute(".")> _
        Public Property DecimalSeparator() As String
            Get
                Return CType(Me("DecimalSeparator"), String)
            End Get
            Set(ByVal value As String)
                Me("DecimalSeparator") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Next row")> _
        Public Property MeasurementSeparator() As String
            Get
                Return CType(Me("MeasurementSeparator"), String)
            End Get
            Set(ByVal value As String)
                Me("MeasurementSeparator") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.DensService.My.MySettings
            Get
                Return Global.DensService.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
