Namespace My

    ''' <summary>
    ''' The program's settings; user-scoped ones are saved by My.Settings.Save().
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property IRPreferances() As Boolean
            Get
                Return CType(Me("IRPreferances"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IRPreferances") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SyriLix.My.MySettings
            Get
                Return Global.SyriLix.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
