' Stand-in for the host's TPD type library: the interface of ElectricalGroup (members as the callers use them).
Public Interface IElectricalGroup
    Inherits PlantComponent

    Property ElectricalGroupType As tpdElectricalGroupType
End Interface
