' Stand-in for the host's TPD type library: a day type of the energy centre's calendar as the plant sees it.
Public Class PlantDayType
    Inherits DayType
End Class
