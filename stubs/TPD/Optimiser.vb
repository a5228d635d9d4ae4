' Stand-in for the host's TPD type library: Optimiser (system component).
Public Class Optimiser
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property MinFreshAirRate As New SizedVariable
    Public Property DesignFlowRate As New SizedVariable
    Public Property DesignPressureDrop As Double
End Class
