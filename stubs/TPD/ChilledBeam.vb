' Stand-in for the host's TPD type library: ChilledBeam (zone component).
Public Class ChilledBeam
    Inherits TPDComponentBase
    Implements ZoneComponent
End Class
