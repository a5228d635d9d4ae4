' Contract producing notional lighting data for a zone from its activity, and comparing the
' notional daylight strategies of two zones.
Imports TPDx2021

Public Interface INotionalLighting

    Function GenerateNotionalLightingDataForZone(ByVal myZone As IZone, ByVal actData As ActivityData) As TBDLightingData

    Function NotionalDaylightStrategyComparerForICSplitting(ByVal zone1 As IZone, ByVal zone2 As IZone) As Boolean

End Interface
