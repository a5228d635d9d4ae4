Option Strict On
Option Explicit On

Namespace My

    ''' <summary>The user's settings: the folder the last weather file was picked from.</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property strLastGALDAVIADirectory() As String
            Get
                Return CType(Me("strLastGALDAVIADirectory"), String)
            End Get
            Set(value As String)
                Me("strLastGALDAVIADirectory") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.TasUserPeer.My.MySettings
            Get
                Return Global.TasUserPeer.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
