Namespace My

    'The project's user settings; Save writes them to the user's own settings file.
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
        Public Property FEUserName() As String
            Get
                Return CType(Me("FEUserName"), String)
            End Get
            Set
                Me("FEUserName") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FEPassword() As String
            Get
                Return CType(Me("FEPassword"), String)
            End Get
            Set
                Me("FEPassword") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DatabaseInstance() As String
            Get
                Return CType(Me("DatabaseInstance"), String)
            End Get
            Set
                Me("DatabaseInstance") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Database() As String
            Get
                Return CType(Me("Database"), String)
            End Get
            Set
                Me("Database") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property DatabaseNo() As Integer
            Get
                Return CType(Me("DatabaseNo"), Integer)
            End Get
            Set
                Me("DatabaseNo") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SQLUserName() As String
            Get
                Return CType(Me("SQLUserName"), String)
            End Get
            Set
                Me("SQLUserName") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SQLUserPassword() As String
            Get
                Return CType(Me("SQLUserPassword"), String)
            End Get
            Set
                Me("SQLUserPassword") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property chkUseSQLAuthentication() As Boolean
            Get
                Return CType(Me("chkUseSQLAuthentication"), Boolean)
            End Get
            Set
                Me("chkUseSQLAuthentication") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property FormatStyle() As Integer
            Get
                Return CType(Me("FormatStyle"), Integer)
            End Get
            Set
                Me("FormatStyle") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.FE_401k_Reporter.My.MySettings
            Get
                Return Global.FE_401k_Reporter.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
