'------------------------------------------------------------------------------
' The program's user settings (Settings.settings): ontop and gridstyle, saved by Form1.
'------------------------------------------------------------------------------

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
        Public Property ontop() As String
            Get
                Return CType(Me("ontop"), String)
            End Get
            Set(ByVal value As String)
                Me("ontop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property gridstyle() As String
            Get
                Return CType(Me("gridstyle"), String)
            End Get
            Set(ByVal value As String)
                Me("gridstyle") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.HardMon.My.MySettings
            Get
                Return Global.HardMon.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
