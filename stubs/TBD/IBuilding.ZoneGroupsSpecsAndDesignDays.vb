' Stand-in for the host's TBD type library: the rest of the building's interface as 004 calls it.
Partial Public Interface IBuilding
    Function GetZoneGroup(index As Integer) As ZoneGroup
    Function GetSurfaceOutputSpec(index As Integer) As SurfaceOutputSpec
    Function GetHeatingDesignDay(index As Integer) As HeatingDesignDay
    Function GetCoolingDesignDay(index As Integer) As CoolingDesignDay
    ReadOnly Property GUID As String
End Interface
