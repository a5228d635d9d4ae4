' Stand-in for the host's TPD type library: CoolingCoil (system component).
Public Class CoolingCoil
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property Duty As New SizedVariable
End Class
