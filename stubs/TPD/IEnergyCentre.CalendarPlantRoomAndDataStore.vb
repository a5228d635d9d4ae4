' Stand-in for the host's TPD type library: the energy centre interface.
Partial Public Interface IEnergyCentre
    Function GetCalendar() As PlantCalendar
    Function GetPlantRoom(index As Integer) As PlantRoom
    ReadOnly Property DataStore As DataStore
    Function GetNullDesignCondition() As DesignConditionLoad
End Interface
