' Stand-in for the host's TPD type library: HeatPump (plant component).
Public Class HeatPump
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""

    Public Property HeatingCapacity As New SizedVariable
    Public Property CoolingCapacity As New SizedVariable
    Public Property HeatingPower As New ProfileData
    Public Property CoolingPower As New ProfileData
    Public Property AncillaryLoad As New ProfileData
    Public Property Type As tpdHeatPumpType
    Public Property StandbyPower As Double
    Public Property PowHeatPort As Double
    Public Property PowCoolPort As Double
    Public Property DesignPressureDrop As Double
    Public Property ManufacturerLogo As Integer
End Class
