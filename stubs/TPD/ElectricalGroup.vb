' Stand-in for the host's TPD type library: an electrical group (plant component).
Public Class ElectricalGroup
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property ElectricalGroupType As tpdElectricalGroupType
End Class
