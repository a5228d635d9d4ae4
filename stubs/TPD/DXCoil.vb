' Stand-in for the host's TPD type library: DXCoil (system component).
Public Class DXCoil
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property HeatingDuty As New SizedVariable
    Public Property CoolingDuty As New SizedVariable
    Public Property BypassFactor As New ProfileData
    Public Property ControlMethod As Integer
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer
End Class
