Namespace My

    ' The user's choices, saved by Form1 each time one changes.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default]() As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property RecMailer() As Boolean
            Get
                Return CType(Me("RecMailer"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("RecMailer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property PWLevel() As Integer
            Get
                Return CType(Me("PWLevel"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PWLevel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PWPreset() As String
            Get
                Return CType(Me("PWPreset"), String)
            End Get
            Set(ByVal value As String)
                Me("PWPreset") = value
            End Set
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SetZipPW.My.MySettings
            Get
                Return Global.SetZipPW.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
