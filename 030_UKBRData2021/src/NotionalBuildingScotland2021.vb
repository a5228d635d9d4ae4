' Gathers the Scotland implementation of each notional-building calculation behind
' INotionalBuilding, one read-only property per component. The components are created by field
' initialisers when the object is built and are returned as the same instances on every read.
' Demand control is the one setting made in the constructor. The auxiliary, cooling and air-side
' classes are shared with the England and Wales builders, while the air permeability, heating, hot
' water, lighting, geometry and PV classes are the Scotland versions.
Imports TPDx2021

Public Class NotionalBuildingScotland2021


    Implements INotionalBuilding

    ''' <summary>
    ''' Every instance builds its own component objects, so separate notional buildings never hold
    ''' the same component instances.
    ''' </summary>
    Private _AuxiliaryCalc As INotionalAuxiliary = New NotionalAuxiliary2021

    ''' <summary>
    ''' Has no initialiser and is set only by the constructor.
    ''' </summary>
    Private _DemandControl As BRUKLDemandControl


    Private _AirPerm As INotionalAirPerm = New NotionalAirPermScotland

    Private _HVACSpaceHeating As INotionalHVACSpaceHeating = New NotionalHVACSpaceHeatingScotland

    Private _HVACDHW As INotionalHVACDHW = New NotionalHVACDHWScotland

    Private _HVACCooling As INotionalHVACCooling = New NotionalHVACCooling2021

    Private _Lighting As INotionalLighting = New NotionalLightingScotland

    Private _Geometry As INotionalGeometry = New NotionalGeometryScotland

    Private _PV As INotionalPV = New NotionalPVScotland

    Private _HVACAirSide As INotionalHVACAirSide = New NotionalHVACAirSide

    Public ReadOnly Property AuxiliaryCalc As INotionalAuxiliary Implements INotionalBuilding.AuxiliaryCalc
        Get
            Return _AuxiliaryCalc
        End Get
    End Property

    Public ReadOnly Property DemandControl As BRUKLDemandControl Implements INotionalBuilding.DemandControl
        Get
            Return _DemandControl
        End Get
    End Property


    Public ReadOnly Property AirPerm As INotionalAirPerm Implements INotionalBuilding.AirPerm
        Get
            Return _AirPerm
        End Get
    End Property

    Public ReadOnly Property HVACSpaceHeating As INotionalHVACSpaceHeating Implements INotionalBuilding.HVACSpaceHeating
        Get
            Return _HVACSpaceHeating
        End Get
    End Property

    Public ReadOnly Property HVACDHW As INotionalHVACDHW Implements INotionalBuilding.HVACDHW
        Get
            Return _HVACDHW
        End Get
    End Property

    Public ReadOnly Property HVACCooling As INotionalHVACCooling Implements INotionalBuilding.HVACCooling
        Get
            Return _HVACCooling
        End Get
    End Property

    Public ReadOnly Property Lighting As INotionalLighting Implements INotionalBuilding.Lighting
        Get
            Return _Lighting
        End Get
    End Property

    Public ReadOnly Property Geometry As INotionalGeometry Implements INotionalBuilding.Geometry
        Get
            Return _Geometry
        End Get
    End Property

    Public ReadOnly Property PV As INotionalPV Implements INotionalBuilding.PV
        Get
            Return _PV
        End Get
    End Property

    Public ReadOnly Property HVACAirSide As INotionalHVACAirSide Implements INotionalBuilding.HVACAirSide
        Get
            Return _HVACAirSide
        End Get
    End Property

    Sub New()
        ' Runs after the field initialisers and fixes demand control to on/off or electric airflow
        ' regulation with gas-sensor control, the same setting the England and Wales builders use.
        Me._DemandControl = New BRUKLDemandControl(AirFlowRegulationType.OnOffOrElectric, DemandControlType.ControlGasSensor)

    End Sub


End Class
