' Stand-in for the host's TBD type library: the building element's interface, under the name callers declare it with.
Public Interface IBuildingElement
    Function GetConstruction() As Construction
End Interface
