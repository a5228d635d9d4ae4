' Stand-in for the host's TPD type library: a duct junction of an air-side system.
Public Class Junction
    Inherits TPDComponentBase
    Implements SystemComponent
End Class
