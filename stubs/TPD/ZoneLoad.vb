' Stand-in for the host's TPD type library: the building zone (by its TBD zone guid) that a system zone serves.
Public Class ZoneLoad
    Inherits TPDComponentBase
End Class
