Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The add-in's saved settings (Settings.settings), kept per user.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Whether the listener starts with the add-in.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property enableAtStartup() As Boolean
            Get
                Return CType(Me("enableAtStartup"), Boolean)
            End Get
            Set(value As Boolean)
                Me("enableAtStartup") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Remote_Show_Control.My.MySettings
            Get
                Return Global.Remote_Show_Control.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
