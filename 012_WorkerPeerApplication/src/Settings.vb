''' <summary>
''' The worker application's settings, kept beside the encryption key under the user's TasWorkerPeer key.
''' </summary>
Public Class Settings
    Private Const regKey As String = "HKEY_CURRENT_USER\SOFTWARE\CYDAFEN\TasWorkerPeer"
    Private Shared instance As Settings = Nothing

    Public Shared Function getSettings() As Settings
        If instance Is Nothing Then instance = New Settings
        Return instance
    End Function

    ''' <summary>How many workers run on this machine: 1 when unset.</summary>
    Public Property NumberWorkers As Integer
        Get
            Dim value As Object = Microsoft.Win32.Registry.GetValue(regKey, "NumberWorkers", 1)
            Return If(value Is Nothing, 1, CInt(value))
        End Get
        Set(value As Integer)
            Microsoft.Win32.Registry.SetValue(regKey, "NumberWorkers", value)
        End Set
    End Property
End Class
