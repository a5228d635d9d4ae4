' Stand-in for the host's TPD type library: the interface of DHWGroup (members as the callers use them).
Public Interface IDHWGroup
    Inherits PlantComponent

    Property LoadDistribution As tpdLoadDistribution
    Property MinimumReturnTemp As Double
End Interface
