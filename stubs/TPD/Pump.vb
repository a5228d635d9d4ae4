' Stand-in for the host's TPD type library: a pump (plant component).
Public Class Pump
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Pressure As Double
    Public Property Capacity As Double
    Public Property DesignFlowRate As Double
    Public Property PartLoad As New ProfileData
    Public Property OverallEfficiency As New ProfileData
End Class
