' Stand-in for the host's TPD type library: a wind turbine (plant component).
Public Class WindTurbine
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Efficiency As New ProfileData
    Public Property CutOffSpeed As Double
    Public Property HubHeight As Double
    Public Property MinSpeed As Double
    Public Property Area As Double
    Public Property Multiplicity As Integer = 1
End Class
