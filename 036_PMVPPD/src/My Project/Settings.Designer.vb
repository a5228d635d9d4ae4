Option Strict On
Option Explicit On

Namespace My

    ''' <summary>The user's saved calculation inputs (user-scoped application settings).</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1.2")>
        Public Property Met_Rate_Save() As Double
            Get
                Return CType(Me("Met_Rate_Save"), Double)
            End Get
            Set(value As Double)
                Me("Met_Rate_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property Ext_Work_Save() As Double
            Get
                Return CType(Me("Ext_Work_Save"), Double)
            End Get
            Set(value As Double)
                Me("Ext_Work_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.15")>
        Public Property Air_Vel_Lower_Save() As Double
            Get
                Return CType(Me("Air_Vel_Lower_Save"), Double)
            End Get
            Set(value As Double)
                Me("Air_Vel_Lower_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.3")>
        Public Property Air_Vel_Upper_Save() As Double
            Get
                Return CType(Me("Air_Vel_Upper_Save"), Double)
            End Get
            Set(value As Double)
                Me("Air_Vel_Upper_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.6")>
        Public Property Clo_Lower_Save() As Double
            Get
                Return CType(Me("Clo_Lower_Save"), Double)
            End Get
            Set(value As Double)
                Me("Clo_Lower_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.95")>
        Public Property Clo_Upper_Save() As Double
            Get
                Return CType(Me("Clo_Upper_Save"), Double)
            End Get
            Set(value As Double)
                Me("Clo_Upper_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Output_Graphs_Save() As Boolean
            Get
                Return CType(Me("Output_Graphs_Save"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Output_Graphs_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Output_Hourly_Values_Save() As Boolean
            Get
                Return CType(Me("Output_Hourly_Values_Save"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Output_Hourly_Values_Save") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.PMV_PPD.My.MySettings
            Get
                Return Global.PMV_PPD.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
