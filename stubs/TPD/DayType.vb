' Stand-in for the host's TPD type library: a day type of the energy centre's calendar.
Public Class DayType
    Inherits TPDComponentBase
End Class
