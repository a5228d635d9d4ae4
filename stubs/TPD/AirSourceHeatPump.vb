' Stand-in for the host's TPD type library: AirSourceHeatPump (plant component).
Public Class AirSourceHeatPump
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
End Class
