Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property BaseX() As String
            Get
                Return CType(Me("BaseX"), String)
            End Get
            Set
                Me("BaseX") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property BaseY() As String
            Get
                Return CType(Me("BaseY"), String)
            End Get
            Set
                Me("BaseY") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property BaseZ() As String
            Get
                Return CType(Me("BaseZ"), String)
            End Get
            Set
                Me("BaseZ") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FinalLayer() As String
            Get
                Return CType(Me("FinalLayer"), String)
            End Get
            Set
                Me("FinalLayer") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FirstLayer() As String
            Get
                Return CType(Me("FirstLayer"), String)
            End Get
            Set
                Me("FirstLayer") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OffsetX() As String
            Get
                Return CType(Me("OffsetX"), String)
            End Get
            Set
                Me("OffsetX") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property StepCurve() As String
            Get
                Return CType(Me("StepCurve"), String)
            End Get
            Set
                Me("StepCurve") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property BetweenCutter() As String
            Get
                Return CType(Me("BetweenCutter"), String)
            End Get
            Set
                Me("BetweenCutter") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FirstCatterSublayer() As String
            Get
                Return CType(Me("FirstCatterSublayer"), String)
            End Get
            Set
                Me("FirstCatterSublayer") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property RadiusCutter() As String
            Get
                Return CType(Me("RadiusCutter"), String)
            End Get
            Set
                Me("RadiusCutter") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SafetyDistance() As String
            Get
                Return CType(Me("SafetyDistance"), String)
            End Get
            Set
                Me("SafetyDistance") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SpeedOtherLayer() As String
            Get
                Return CType(Me("SpeedOtherLayer"), String)
            End Get
            Set
                Me("SpeedOtherLayer") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property HighSpeed() As String
            Get
                Return CType(Me("HighSpeed"), String)
            End Get
            Set
                Me("HighSpeed") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SpeedFinalLayer() As String
            Get
                Return CType(Me("SpeedFinalLayer"), String)
            End Get
            Set
                Me("SpeedFinalLayer") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SpeedFirstLayer() As String
            Get
                Return CType(Me("SpeedFirstLayer"), String)
            End Get
            Set
                Me("SpeedFirstLayer") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.cncCAM.My.MySettings
            Get
                Return Global.cncCAM.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
