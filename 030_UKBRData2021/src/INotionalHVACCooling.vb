' Contract giving the notional chiller SEER and creating a one-chiller cooling circuit in a plant
' room, with mixed-mode use passed as a flag.
Imports TPDx2021

Public Interface INotionalHVACCooling
    Function GetChillerSEER(ByVal isUsedByMixedModeSystem As Boolean) As Double
    Function CreateCoolingCircuit(ByVal plantRoom As TPDx2021.Plantroom, ByRef coolGroup As TPDx2021.CoolGroup, ByVal elecFuelSource As TPDx2021.FuelSourceDefaults, ByVal isMixedModeSystem As Boolean) As ccircOneChiller

End Interface
