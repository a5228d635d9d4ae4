' Stand-in for the host's TPD type library: DX coil unit (zone component on a refrigerant group).
Public Class DXCoilUnit
    Inherits TPDComponentBase
    Implements ZoneComponent
End Class
