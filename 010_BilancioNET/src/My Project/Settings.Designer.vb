Namespace My

    ''' <summary>
    ''' The program's settings (Settings.settings): VersioneDB is the database version this program
    ''' works with, the VersioneDB of its row in the Configurazione table.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1.0.0")> _
        Public ReadOnly Property VersioneDB() As String
            Get
                Return CType(Me("VersioneDB"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Bilancio.NET.My.MySettings
            Get
                Return Global.Bilancio.NET.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
