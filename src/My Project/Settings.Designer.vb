Namespace My

    'The user settings of Settings.settings
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property View2xZoom() As Boolean
            Get
                Return CType(Me("View2xZoom"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("View2xZoom") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ViewBright() As Boolean
            Get
                Return CType(Me("ViewBright"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ViewBright") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property ViewDirectDraw() As Boolean
            Get
                Return CType(Me("ViewDirectDraw"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ViewDirectDraw") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property ViewInterpolated() As Boolean
            Get
                Return CType(Me("ViewInterpolated"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ViewInterpolated") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ViewAutoMaximize() As Boolean
            Get
                Return CType(Me("ViewAutoMaximize"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ViewAutoMaximize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property OptionsDisableAlerts() As Boolean
            Get
                Return CType(Me("OptionsDisableAlerts"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("OptionsDisableAlerts") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property OptionsDisableAnnoyingSounds() As Boolean
            Get
                Return CType(Me("OptionsDisableAnnoyingSounds"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("OptionsDisableAnnoyingSounds") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Lyon.My.MySettings
            Get
                Return Global.Lyon.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
