' Stand-in for the host's TPD type library: a fuel source of the energy centre.
Public Class FuelSource
    Inherits TPDComponentBase
End Class
