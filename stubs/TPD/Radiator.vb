' Stand-in for the host's TPD type library: radiator (zone component).
Public Class Radiator
    Inherits TPDComponentBase
    Implements ZoneComponent

    Public Property Duty As New SizedVariable
End Class
