''' <summary>
''' Collects per-fuel and per-end-use energy results as doubles, all starting at zero, and copies
''' them into a BRUKL building-data record. The combined demand and consumption totals are computed
''' from the stored values at the time they are read.
''' </summary>
Public Class UpdateRegulationsResultsHolder
    Public AnthraciteResult As Double = 0
    Public BiogasResult As Double = 0
    Public BiomassResult As Double = 0
    Public CoalResult As Double = 0
    Public FuelOilResult As Double = 0
    Public GridDisplacedElectricityLimitedResult As Double = 0
    Public GridDisplacedElectricityUnlimitedResult As Double = 0
    Public GridSuppliedElectricityResult As Double = 0
    Public LPGResult As Double = 0
    Public ManufacturedSmokelessFuelResult As Double = 0
    Public DualFuelResult As Double = 0
    Public NaturalGasResult As Double = 0
    Public WasteHeatResult As Double = 0 'New
    Public DistrictHeatingResult As Double = 0 'New
    Public HeatResult As Double = 0
    Public CoolResult As Double = 0
    Public DHWResult As Double = 0
    Public LightResult As Double = 0
    Public AuxResult As Double = 0
    Public EquipResult As Double = 0
    Public HeatDemandResult As Double = 0
    Public CoolDemandResult As Double = 0
    Public SHWResult As Double = 0
    Public PVResult As Double = 0
    Public TurbineResult As Double = 0
    Public CHPResult As Double = 0
    Public HeatPumpResult As Double = 0
    'New
    Public DistrictHeatingPrimaryEnergyFactor As Single = 0

    ''' <summary>
    ''' Only heating and cooling demand are added.
    ''' </summary>
    ReadOnly Property DemandAllResult As Double
        Get
            Return HeatDemandResult + CoolDemandResult
        End Get
    End Property
    ''' <summary>
    ''' Sums heating, cooling, hot water, lighting and auxiliary energy; EquipResult is left out of
    ''' this total.
    ''' </summary>
    ReadOnly Property ConsumAllResult As Double
        Get
            Return HeatResult + CoolResult + DHWResult + LightResult + AuxResult
        End Get
    End Property

    ''' <summary>
    ''' Throws ArgumentNullException when bdata is Nothing, otherwise overwrites each listed field
    ''' on the record. The displaced-electricity field receives the limited result, not the
    ''' unlimited one. Both totals are recalculated at the moment of copying.
    ''' </summary>
    Public Sub CopyConsumptionResultsToBRUKLBuildingData(ByRef bdata As BRUKL_BUILDING_DATA)
        If bdata Is Nothing Then
            Throw New ArgumentNullException("bdata")
        End If

        With bdata
            .KWHPerM2_HEAT = HeatResult
            .KWHPerM2_COOL = CoolResult
            .KWHPerM2_AUX = AuxResult
            .KWHPerM2_LIGHT = LightResult
            .KWHPerM2_DHW = DHWResult
            .KWHPerM2_EQUP = EquipResult
            .KWHPerM2_NATGAS = NaturalGasResult
            .KWHPerM2_LPG = LPGResult
            .KWHPerM2_BIOGAS = BiogasResult
            .KWHPerM2_OIL = FuelOilResult
            .KWHPerM2_COAL = CoalResult
            .KWHPerM2_ANTHRACITE = AnthraciteResult
            .KWHPerM2_SMOKELESS = ManufacturedSmokelessFuelResult
            .KWHPerM2_DualFUEL = DualFuelResult
            .KWHPerM2_BIOMASS = BiomassResult
            .KWHPerM2_SUPELEC = GridSuppliedElectricityResult
            .KWHPerM2_WASTEHEAT = WasteHeatResult 'New
            .KWHPerM2_DISTRICT_HEATING = DistrictHeatingResult 'New
            .KWHPerM2_DISP = GridDisplacedElectricityLimitedResult
            .KWHPerM2_PVS = PVResult
            .KWHPerM2_WIND = TurbineResult
            .KWHPerM2_CHP = CHPResult
            .KWHPerM2_SES = SHWResult
            .KWHPerM2_HEAT_PUMP = HeatPumpResult 'New
            .KWHPerM2_HEAT_DEMAND = HeatDemandResult
            .KWHPerM2_COOL_DEMAND = CoolDemandResult
            .KWHPerM2_DEMAND_ALL = DemandAllResult
            .KWHPerM2_CONSUM_ALL = ConsumAllResult
            'New
            .DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = DistrictHeatingPrimaryEnergyFactor

        End With
    End Sub

End Class
