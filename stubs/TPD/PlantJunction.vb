' Stand-in for the host's TPD type library: a pipe junction of a plant room.
Public Class PlantJunction
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
