' Contract that builds a notional air-side HVAC system in a model from the actual system type.
Imports TPDx2021

Public Interface INotionalHVACAirSide
    Function GenerateNotionalAirSideSystem(ByVal actualSystemType As tpdxEnums.SystemType, ByVal notModel As TPDx2021.Model, ByVal exclude As Boolean, ByVal multi As Integer) As TPDx2021.HVACSystem

End Interface
