' Stand-in for the host's TPD type library: FanCoilUnit (zone component).
Public Class FanCoilUnit
    Inherits TPDComponentBase
    Implements ZoneComponent
End Class
