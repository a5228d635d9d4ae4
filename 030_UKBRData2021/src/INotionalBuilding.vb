' Groups the notional-building calculators behind one read-only property per concern, covering
' auxiliary, demand control, air permeability, the HVAC parts, lighting, geometry and PV, so
' callers reach every part through a single object.
Imports TPDx2021

Public Interface INotionalBuilding
    ReadOnly Property AuxiliaryCalc() As INotionalAuxiliary
    ReadOnly Property DemandControl() As BRUKLDemandControl
    ReadOnly Property AirPerm() As INotionalAirPerm
    ReadOnly Property HVACAirSide() As INotionalHVACAirSide
    ReadOnly Property HVACSpaceHeating() As INotionalHVACSpaceHeating
    ReadOnly Property HVACDHW() As INotionalHVACDHW
    ReadOnly Property HVACCooling() As INotionalHVACCooling
    ReadOnly Property Lighting() As INotionalLighting
    ReadOnly Property Geometry() As INotionalGeometry
    ReadOnly Property PV() As INotionalPV


End Interface
