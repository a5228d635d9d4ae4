' Stand-in for the host's TPD type library: Exchanger (system component).
Public Class Exchanger
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property SensibleEfficiency As New ProfileData
    Public Property LatentEfficiency As New ProfileData
    Public Property ExchLatType As tpdExchangerLatentType
    Public Property ExchangerType As tpdExchangerType
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer

    ' Two air streams: supply through ports 1, extract through ports 2.
    Public Sub New()
        InputPortCount = 2
        OutputPortCount = 2
    End Sub
End Class
