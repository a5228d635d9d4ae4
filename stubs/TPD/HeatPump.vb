' Stand-in for the host's TPD type library: HeatPump (plant component).
Public Class HeatPump
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
End Class
