' Stand-in for the host's TPD type library: a component of a plant room.
Public Interface PlantComponent
    Inherits ITPDComponent
End Interface
