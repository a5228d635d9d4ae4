' Stand-in for the host's TPD type library: FanCoilUnit (zone component).
Public Class FanCoilUnit
    Inherits TPDComponentBase
    Implements ZoneComponent

    Public Property HeatingDuty As New SizedVariable
    Public Property CoolingDuty As New SizedVariable
End Class
