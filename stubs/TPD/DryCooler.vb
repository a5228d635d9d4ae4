' Stand-in for the host's TPD type library: a dry cooler (plant component).
Public Class DryCooler
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property MaxFlowRate As New SizedVariable
    Public Property Efficiency As New ProfileData
    Public Property FanSFP As New ProfileData
End Class
