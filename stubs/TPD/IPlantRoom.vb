' Stand-in for the host's TPD type library: the interface of PlantRoom (members as the callers use them).
Public Interface IPlantRoom
    Inherits ITPDComponent

    Function GetEnergyCentre() As EnergyCentre
    Function AddPipe(upstream As PlantComponent, upstreamPort As Integer, downstream As PlantComponent, downstreamPort As Integer) As Pipe
    Function AddSystem() As System
    Function AddTank() As Tank
    Function AddDHWGroup() As DHWGroup
    Function AddElectricalGroup() As ElectricalGroup
    Function AddFuelGroup() As FuelGroup
End Interface
