' Stand-in for the host's TPD type library: HeatingCoil (system component).
Public Class HeatingCoil
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property Duty As New SizedVariable
End Class
