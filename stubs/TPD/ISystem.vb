' Stand-in for the host's TPD type library: the interface of System (members as the callers use them).
Public Interface ISystem
    Inherits ITPDComponent

    Function AddController() As Controller
    Function AddDuct(upstream As SystemComponent, upstreamPort As Integer, downstream As SystemComponent, downstreamPort As Integer) As Duct
    Function GetComponentByGUID(guid As String) As SystemComponent
    Function GetPlantRoom() As PlantRoom
    Function AddJunction() As Junction
    Function AddDamper() As Damper
    Function AddSystemZone() As SystemZone
    Function AddGroup(components As Object, controllers As Object) As ComponentGroup
    Property Multiplicity As Integer
End Interface
