' Stand-in for the host's TBD type library: the building's interface, under the name callers declare it with.
Public Interface IBuilding
    Function FindZoneNoCreate(zoneGuid As String) As zone
End Interface
