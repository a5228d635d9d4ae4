' Stand-in for the host's TPD type library: an electrical group (plant component).
Public Class ElectricalGroup
    Inherits TPDComponentBase
    Implements PlantComponent
    Implements IElectricalGroup

    Public Property ElectricalGroupType As tpdElectricalGroupType

    Private Property IElectricalGroup_ElectricalGroupType As tpdElectricalGroupType Implements IElectricalGroup.ElectricalGroupType
        Get
            Return Me.ElectricalGroupType
        End Get
        Set(value As tpdElectricalGroupType)
            Me.ElectricalGroupType = value
        End Set
    End Property
End Class
