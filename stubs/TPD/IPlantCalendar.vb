' Stand-in for the host's TPD type library: the interface of PlantCalendar (members as the callers use them).
Public Interface IPlantCalendar
    Inherits ITPDComponent

    Function GetDayTypeCount() As Integer
    Function GetDayType(index As Integer) As PlantDayType
End Interface
