Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property LaserPrint() As Boolean
            Get
                Return CType(Me("LaserPrint"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LaserPrint") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property CBCSecurity() As String
            Get
                Return CType(Me("CBCSecurity"), String)
            End Get
            Set(ByVal value As String)
                Me("CBCSecurity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Distributor() As Integer
            Get
                Return CType(Me("Distributor"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Distributor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property Win7() As Boolean
            Get
                Return CType(Me("Win7"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Win7") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property ShowHeader() As Boolean
            Get
                Return CType(Me("ShowHeader"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowHeader") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property UseWAPP() As Boolean
            Get
                Return CType(Me("UseWAPP"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseWAPP") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.easyLAB1.My.MySettings
            Get
                Return Global.easyLAB1.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
