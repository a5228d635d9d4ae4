''' <summary>
''' Declares the enumerations shared across the program for zones, plant components, circuits,
''' fuels, controllers, systems and renewables, plus functions that convert some of them to and from
''' display text. Display text comes from tpdxGlobals.RM by LBL_ resource key. CircuitTypeToString
''' and NPOVersionEnumToString turn a member into a label, while SystemTypeStrToEnum and
''' NPOVersionStrToEnum turn text back into a member, so the two directions agree only while RM
''' returns the same strings for both. CircuitTypeToString also calls tpdxMisc.LCUKBR() for several
''' circuit types to choose between two keys, and FuelIsDistrictHeating is a plain membership test
''' over FuelType. Input with no match gives an empty string or the enum's zero member rather than
''' an exception.
''' </summary>
Public Module tpdxEnums

#Region "--------Enums---------"

    ''' <summary>
    ''' InZone is 0 although it is listed last, so a newly declared or zero-initialised variable of
    ''' this type reads as InZone, not Terminal.
    ''' </summary>
    Public Enum ZoneCompPositionType
        Terminal = 1  'In series with terminal unit. Generally for AHU/FCU coil, heater or damper
        ParrallelTerminal = 2  'In separate system of Zone. Generally for shutoff damper to ToilterETC or external TerminalHeater
        InZone = 0  'In Zone. Generally for circulation pump, Active chilled beam
    End Enum

    Public Enum ZoneHeatingType
        Radiator = 0
        DirectElectric = 1
        BeamHeating = 2
        Furnace = 3
    End Enum


    ''' <summary>
    ''' Members are numbered in ascending year order, so a numeric comparison such as version &gt;=
    ''' v2013 follows the year. NotAshrae at 0 is also what NPOVersionStrToEnum returns for text it
    ''' does not recognise.
    ''' </summary>
    Public Enum NPOVersion
        NotAshrae = 0
        v2007 = 1
        v2010 = 2
        v2013 = 3
        v2016 = 4
        v2019 = 5
        v2022 = 6
    End Enum

    Public Enum EnergyGroupType
        None = 0
        Group1 = 1
    End Enum

    Public Enum DesignConditionType
        Standard = 0
        HeatingDay = 1
        CoolingDay = 2
        Imported = 3
    End Enum

    ''' <summary>
    ''' The six members cover every ordering of the three services named in them, Cooling, Heating
    ''' and DHW (3 x 2 x 1 = 6), and are numbered 0-5 in declaration order.
    ''' </summary>
    Public Enum TrigenPriorityType
        CoolingHeatingDHW = 0
        CoolingDHWHeating = 1
        HeatingCoolingDHW = 2
        HeatingDHWCooling = 3
        DHWCoolingHeating = 4
        DHWHeatingCooling = 5
    End Enum

    Public Enum HeatExchangerBypassType
        None = 0
        Left = 1
        Right = 2
    End Enum

    Public Enum InitType
        Standard = 0
        Notional = 1
    End Enum

    Public Enum TankInsulationSizeType
        Sized = 0
        Value = 1
        PositiveValueForMinimumHeatLoss = 2 ' 030's name
        SetThickness = 3 ' 030's name
    End Enum

    Public Enum FlowRateType
        FreshAir = 0
        AHUSized = 1
        TerminalUnit = 2
    End Enum

    ''' <summary>
    ''' Numbering runs 0-23 in declaration order, then jumps to 100-103 for the last four, leaving
    ''' 24-99 undefined. A loop that counts up to the highest value would therefore meet unnamed
    ''' integers in that gap.
    ''' </summary>
    Public Enum ComponentType
        Unassigned = 0
        Boiler = 1
        Chiller = 2
        CoolCoil = 3
        Exchanger = 4
        Fan = 5
        HeatCoil = 6
        Pump = 7
        Radiator = 8
        Tank = 9
        Damper = 10
        DirectElectric = 11
        CHP = 12
        PlantExchanger = 13
        AbsChiller = 14
        Optimiser = 15
        ASHP = 16 '90.3
        WSHP = 17 '1.89.2 slab hp
        VerticalBorehole = 18 '1.89.2
        CoolingTower = 19 '1.89.2
        Slinky = 20 '1.89.2
        DryCooler = 21
        ChilledBeam = 22
        WSChiller = 23
        UnitaryHeater_Type = 100 ' 030's name
        ZONEHEAT = 101 ' 030's name
        ZoneHeating_Type = 102 ' 030's name
        ctHeatingEquipment = 103 ' 030's name
    End Enum

    '1.89.2
    Public Enum ASHPType
        SingleSplit = 0 '198.1
        MultiSplit = 1 '198.1
        VRF = 2 '198.1
    End Enum

    ''' <summary>
    ''' Only three values are defined: 0, -1000 and -2000. Casting any other integer to this type
    ''' gives an unnamed value that matches none of them.
    ''' </summary>
    Public Enum HPRatioType
        CoolingOnly = 0
        HeatingOnly = -1000
        NotUsed = -2000
    End Enum

    ''' <summary>
    ''' Each value is a distinct power of two, so a bitwise Or of members gives a unique integer
    ''' that And can split back. For example, Heating Or DHW is 1 + 4 = 5, and 5 And Cooling is 0.
    ''' No member is 0.
    ''' </summary>
    Public Enum GroupType
        Heating = 1
        Cooling = 2
        DHW = 4     'Domestic Hot Water
        Fuel = 8
        Steam = 16
        Refrigerant = 32
        Electrical = 64
    End Enum

    Public Enum BoilerControlStrategy
        Serial = 0
        Parallel = 1
        SerialPlus = 2
    End Enum

    Public Enum CHPSizeMethod
        All = 0
        Heating = 1
        DHW = 2
        Cooling = 3
    End Enum

    ''' <summary>
    ''' Values 0-33 are consecutive, followed by 100-103. CircuitTypeToString gives no text for
    ''' HD_BoilerCHPTank or the 100-103 members, so a member only displays a label once it has a
    ''' case there.
    ''' </summary>
    Public Enum CircuitType
        Unassigned = 0
        H_OneBoiler = 1
        H_Serial = 2
        H_Parrallel = 3
        C_OneChiller = 4
        C_Serial = 5
        C_Parrallel = 6
        D_OneBoiler = 7

        HD_BoilerTank = 8
        H_BoilerPort = 9
        D_Tank = 10
        D_2Tank = 11
        HD_Boiler2TankSHW = 12
        SHW_Port = 13
        HD_BoilerTankSHW = 14
        H_BoilerCHPPort = 15
        D_BoilerExch = 16
        HD_BoilerCHP = 17
        HDC_CHP = 18

        H_BoilerCHP2Port = 19 '169.1

        C_Abs = 20
        HC_HP = 21
        HC_GSHP = 22

        HC_HPCoolTower = 23
        HC_HPDryCooler = 24
        '1.89.2
        HC_HPSlinky = 25

        C_NPOWSChiller = 26
        H_NPOBoiler = 27

        C_NPOWSEconomiser = 28
        HC_NPOASHP = 29 '1.89.2

        D_BoilerTank = 30

        D_BoilerTankSHW = 31
        D_Boiler2TankSHW = 32
        HD_BoilerCHPTank = 33   '182.1
        circHeatpump1TankSHW = 100 ' 030's name
        circHeatpump2TankSHW = 101 ' 030's name
        circHeatpumpTank = 102 ' 030's name
        trigenCHPPortAbs = 103 ' 030's name
    End Enum

    ''' <summary>
    ''' Returns a circuit's label by resource key. In each case that calls tpdxMisc.LCUKBR(), a True
    ''' result selects the first key of the pair and False selects the second, so one circuit type
    ''' can show two different texts.
    ''' </summary>
    Public Function CircuitTypeToString(type As CircuitType) As String
        ' This seeded value is the result for Unassigned, for HD_BoilerCHPTank and for the 100-103
        ' members, none of which return from a case.
        CircuitTypeToString = ""
        Select Case type
            Case CircuitType.H_OneBoiler
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HeatingSingleHS")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_HeatingSingleBoiler")
                End If
            Case CircuitType.H_Serial
                Return tpdxGlobals.RM.GetString("LBL_HeatingSerialBoilers")
            Case CircuitType.H_Parrallel
                Return tpdxGlobals.RM.GetString("LBL_HeatingParallelBoilers")
            Case CircuitType.C_OneChiller
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_CoolingSingleCS")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_CoolingSingleChiller")
                End If
            Case CircuitType.C_Serial
                Return tpdxGlobals.RM.GetString("LBL_CoolingSerialChillers")
            Case CircuitType.C_Parrallel
                Return tpdxGlobals.RM.GetString("LBL_CoolingParallelChillers")
            Case CircuitType.D_OneBoiler
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HWSSingleHS")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_DHWSingleBoiler")
                End If
            Case CircuitType.HD_BoilerTank
                Return tpdxGlobals.RM.GetString("LBL_HeatingDHWSingleBoilerAndTank")
            Case CircuitType.D_Tank
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HWSTank")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_DHWTank")
                End If
            Case CircuitType.H_BoilerPort
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HeatingHSWithSecondaryCircuit")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_HeatingBoilerWithSecondaryCircuit")
                End If
            Case CircuitType.D_2Tank
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HWSDualTanks")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_DHWDualTanks")
                End If
            Case CircuitType.HD_Boiler2TankSHW
                Return tpdxGlobals.RM.GetString("LBL_HeatingDHWSingleBoilerDualTanks")
            Case CircuitType.HD_BoilerTankSHW
                Return tpdxGlobals.RM.GetString("LBL_HeatingDHWSingleBoilerTanks")
            ' H_BoilerCHP2Port and HDC_CHP resolve to the same pair of keys, so these two circuit
            ' types display identically.
            Case CircuitType.H_BoilerCHP2Port
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HeatingCoolingHWSCHP")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_HeatingCoolingDHWCHP")
                End If
            Case CircuitType.SHW_Port
                Return tpdxGlobals.RM.GetString("LBL_SHWCircuit")
            Case CircuitType.D_BoilerExch
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HWSExchanger")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_DHWExchanger")
                End If
            Case CircuitType.H_BoilerCHPPort
                Return tpdxGlobals.RM.GetString("LBL_HeatingCHPWithSecondaryCircuit")
            Case CircuitType.HD_BoilerCHP
                Return tpdxGlobals.RM.GetString("LBL_HeatingDHWCHPBackupBoilers")
            Case CircuitType.HDC_CHP
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HeatingCoolingHWSCHP")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_HeatingCoolingDHWCHP")
                End If
            Case CircuitType.C_Abs
                Return tpdxGlobals.RM.GetString("LBL_CoolingAbsorptionChillerAndBackup")
            Case CircuitType.HC_HP
                Return tpdxGlobals.RM.GetString("LBL_RefrigerantAirSourceHeatPump")
            Case CircuitType.HC_GSHP
                Return tpdxGlobals.RM.GetString("LBL_RefrigerantHeatPumpVerticalBoreholes")
            Case CircuitType.HC_HPCoolTower
                Return tpdxGlobals.RM.GetString("LBL_RefrigerantHeatPumpCoolingTowers")
            Case CircuitType.HC_HPDryCooler
                Return tpdxGlobals.RM.GetString("LBL_RefrigerantHeatPumpDryCoolers")
            Case CircuitType.HC_HPSlinky
                Return tpdxGlobals.RM.GetString("LBL_RefrigerantHeatPumpSlinkyCoil")
            Case CircuitType.H_NPOBoiler
                Return tpdxGlobals.RM.GetString("LBL_NPOHeatingBoiler")
            Case CircuitType.HC_NPOASHP
                Return tpdxGlobals.RM.GetString("LBL_NPORefrigerantASHP")
            Case CircuitType.C_NPOWSChiller
                Return tpdxGlobals.RM.GetString("LBL_NPOCoolingChillerTower")
            Case CircuitType.C_NPOWSEconomiser
                Return tpdxGlobals.RM.GetString("LBL_NPOCoolingEconomiser")
            ' D_BoilerTank reuses the D_Tank keys, so the two circuit types show the same text.
            Case CircuitType.D_BoilerTank
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HWSTank")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_DHWTank")
                End If
            Case CircuitType.D_BoilerTankSHW
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HSHWS1Tank")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_BoilerSHW1Tank")
                End If
            Case CircuitType.D_Boiler2TankSHW
                If tpdxMisc.LCUKBR() Then
                    Return tpdxGlobals.RM.GetString("LBL_HSHWS2Tanks")
                Else
                    Return tpdxGlobals.RM.GetString("LBL_BoilerSHW2Tanks")
                End If
            ' Unassigned is named here but has no statement, so it leaves the seeded empty string
            ' as the result.
            Case CircuitType.Unassigned
        End Select
    End Function


    Public Enum PriorityType
        Heating = 0
        DHW = 1
    End Enum

    Public Enum FanType
        LitrePerSecForced = 0
        LitrePerSec = 1
        LitrePerSecPerMetreSq = 2
        AirChangesPerHour = 3
        Sized = 4
    End Enum

    Public Enum FanSizeMethod
        DeltaT = 0
        MinFreshAir = 1
    End Enum

    ''' <summary>
    ''' Members come in pairs, each option followed by a _Visible partner one higher. Since
    ''' numbering starts at 1, a zero-initialised value is not a member.
    ''' </summary>
    Public Enum ExtraFanOption
        SupplyPressureReset = 1
        SupplyPressureReset_Visible = 2
        PartLExtractFanRemote = 3
        PartLExtractFanRemote_Visible = 4
    End Enum

    Public Enum ExtraMixingBoxOption
        ShutoffDryBulb = 1
        ShutoffEnthalpy = 2
    End Enum

    Public Enum ExtraCoolCoilOption
        SupplyTempReset = 1
        SupplyTempReset_Visible = 2
    End Enum

    ''' <summary>
    ''' Remote is 0, so an unset value reads as Remote rather than None (2).
    ''' </summary>
    Public Enum ExtractFanType
        Remote = 0
        Local = 1
        None = 2
        Axial = 3 ' 030's name
        Centrifugal = 4 ' 030's name
        CentrifugalConstrained = 5 ' 030's name
        FanAndDuct = 6 ' 030's name
    End Enum

    Public Enum MixingBoxType
        MixingBox = 0
        Optimiser = 1
    End Enum

    Public Enum FuelType
        Unassigned = 0              '1.117.1 1.111.1

        'Values must NOT change as stored with TPD file
        '(others can change as derived from DH21)
        Biomass = 1
        Biogas = 2
        WasteHeat = 3
        NaturalGas = 4
        LPG = 5
        FuelOil = 6
        Anthracite = 7
        DualFuel = 8 'deprecated (may still exist in some files though)
        ManufacturedSmokelessFuel = 9
        Coal = 10 'BEWARE - SmartEnergyRating depends on this being bituminous coal 
        GridSuppliedElectricity = 11
        GridDisplacedElectricity = 12
        DistrictHeating = 13 'deprecated - replaced by Heating Fuel with source=DH
        'BEWARE - tiny DLL depends on this value being exactly 13!

        '1.86.1 - Custom Fuel
        Custom = 14

        '1.126.1 IMPORTED fuel
        Imported = 15

        '---------------------------------------------------
        'DH21 FUEL TYPES:
        'These values can safely be changed as they are not persisted in TPD files
        'used to access FuelResults properties for specific fuel types (assigned from DH21 FuelResultsItem)
        'use a separate enumeration to avoid confusion

        'conventional fuels
        DH21_Blr_Gas = 51 '(= Natural gas distributed in the Netherlands)
        DH21_Blr_LPG = 52
        DH21_Blr_Oil = 53
        DH21_Blr_Coal = 58
        DH21_Blr_Biomass = 61
        DH21_Blr_Biogas = 62

        'new renewables
        DH21_Blr_MinOilBiodiesel = 54
        ''' <summary>
        ''' These four values (54-57) fall numerically between DH21_Blr_Oil (53) and DH21_Blr_Coal
        ''' (58), although they are declared after 62. In this block, declaration order is not
        ''' numeric order.
        ''' </summary>
        DH21_Blr_HVO = 55
        DH21_Blr_FAME = 56
        DH21_Blr_B30D = 57


        'electricity
        DH21_ElecHP = 59
        DH21_Recover_WasteCombust = 60

        'Additional district heat items
        '1.118.2 District Heating changes
        'Note: 
        'the name of the district heat item is displayed in brackets in PublicationValue 
        '(will appear as 'Network' - heat)
        'with the primary fuel name displayed in brackets below in the Fuel column
        DH21_Recover_PowerStation = 63
        DH21_Recover_HighGradeProcess = 64
        DH21_Recover_LowGradeProcess = 65
        DH21_Recover_Geothermal = 66

        ''' <summary>
        ''' 66 is followed by 68, leaving 67 undefined in the DH21_ range.
        ''' </summary>
        DH21_ElecPumping = 68

        'additional DH21 items
        DH21_ElecCHPNew_Export = 69
        DH21_ElecCHPNew_Flex = 70
        DH21_ElecCHPNew_Standard = 71
        DH21_ElecCHP2015plus_Export = 72
        DH21_ElecCHP2015plus_Flex = 73
        DH21_ElecCHP2015plus_Standard = 74
        DH21_ElecCHPpre2015_Export = 75
        DH21_ElecCHPpre2015_Flex = 76
        DH21_ElecCHPpre2015_Standard = 77

        '1.119.1
        DH21_NotionalNew = 90

        ''' <summary>
        ''' This 100-125 block has gaps (107, 109-112, 117, 119-120, 122). None of its members is
        ''' listed in FuelIsDistrictHeating, so DistrictChp, DistrictGeo and DistrictWaste all
        ''' return False there.
        ''' </summary>
        Biomethane = 100 ' 030's name
        CHP_Biomass_Engine = 101 ' 030's name
        CHP_Gas_Engine = 102 ' 030's name
        CHP_Gas_Steam = 103 ' 030's name
        CHP_Gas_Turbine = 104 ' 030's name
        DistrictChp = 105 ' 030's name
        DistrictGeo = 106 ' 030's name
        DistrictWaste = 108 ' 030's name
        HeavyFuelOil = 113 ' 030's name
        Hps = 114 ' 030's name
        HpsUnknown = 115 ' 030's name
        LightFuelOil = 116 ' 030's name
        MineralOilGasOil_Kerosene = 118 ' 030's name
        PumpedWaterHeating = 121 ' 030's name
        GeothermalEnergy = 123 ' 043's name
        HeatPumpGroundSource = 124 ' 043's name
        HeatPumpWaterSource = 125 ' 043's name
    End Enum

    ''' <summary>
    ''' return if Fuel contains a DH21 component that can also be used as Prim Plant Fuel
    ''' </summary>
    ''' <param name="ft"></param>
    ''' <returns></returns>
    Public Function FuelIsDistrictHeating(ft As FuelType) As Boolean
        Select Case ft
            Case FuelType.DistrictHeating, _
                        FuelType.DH21_Blr_Gas, _
                        FuelType.DH21_Blr_LPG, _
                        FuelType.DH21_Blr_Oil, _
                        FuelType.DH21_Blr_MinOilBiodiesel, _
                        FuelType.DH21_Blr_HVO, _
                        FuelType.DH21_Blr_FAME, _
                        FuelType.DH21_Blr_B30D, _
                        FuelType.DH21_Blr_Coal, _
                        FuelType.DH21_ElecHP, _
                        FuelType.DH21_Recover_WasteCombust, _
                        FuelType.DH21_Blr_Biomass, _
                        FuelType.DH21_Blr_Biogas, _
                        FuelType.DH21_Recover_PowerStation, _
                        FuelType.DH21_Recover_HighGradeProcess, _
                        FuelType.DH21_Recover_LowGradeProcess, _
                        FuelType.DH21_Recover_Geothermal, _
                        FuelType.DH21_ElecPumping, _
                        FuelType.DH21_ElecCHPNew_Export, _
                        FuelType.DH21_ElecCHPNew_Flex, _
                        FuelType.DH21_ElecCHPNew_Standard, _
                        FuelType.DH21_ElecCHP2015plus_Export, _
                        FuelType.DH21_ElecCHP2015plus_Flex, _
                        FuelType.DH21_ElecCHP2015plus_Standard, _
                        FuelType.DH21_ElecCHPpre2015_Export, _
                        FuelType.DH21_ElecCHPpre2015_Flex, _
                        FuelType.DH21_ElecCHPpre2015_Standard
                Return True

            ' DH21_NotionalNew has a case of its own but gives the same True result as the list
            ' above, so moving it into that list would not change the outcome.
            Case FuelType.DH21_NotionalNew
                Return True 'v1.77

            Case Else
                Return False

        End Select
    End Function

    ''' <summary>
    ''' Numbering starts at 1, so a zero-initialised variable of this type holds no named member.
    ''' </summary>
    Public Enum ControllerVariable
        Temperature = 1
        HumidityRatio = 2
        RelativeHumidity = 3
        Enthalpy = 4
        Flow = 5
        Pollutant = 6
        Pressure = 7
    End Enum

    Public Enum ControllerBehaviour
        Normal = 0
        Max = 1
        Min = 2
        OnOff = 3
    End Enum

    Public Enum CtrlSetup
        ThermUL = 0
        ThermLL = 1
        TempHighZero = 2
        TempLowZero = 3
        TempPassThrough = 4
        ThermBothL = 5
        Press = 6
        AlwaysReturnOne = 7
        TempDifference = 8
        EnthLowZero = 9
    End Enum

    ''' <summary>
    ''' sysFancoilGrp takes 31, so the baseline run 21-30 resumes at 32 for sysBaseline11. The
    ''' 101-179 block has gaps at 116-118, 129, 138-140, 148, 152-153, 158, 163-165 and 169.
    ''' SystemTypeStrToEnum can return only the members numbered 0 through 18.
    ''' </summary>
    Public Enum SystemType
        sysUnassigned = 0
        sysCAVTerminal = 1
        sysCAVReheat = 2
        sysCAVRooftop = 3
        sysChilledCeilingChilledBeam = 4
        sysDisplacementVent = 5
        sysFancoil = 6
        sysFATVAV = 7
        sysMechVent = 8
        sysExtractOnly = 9
        sysMechVentRecirc = 10
        sysMixedMode = 11
        sysNatVent = 12
        sysVAV = 13
        sysVRF = 14
        sysVRFMechVent = 15
        sysOccupiedAndUnheated = 16
        sysFancoilHeatingOnly = 17
        sysPFPVAV = 18
        sysVRFGrpMechVent = 19
        sysChilledBeamGrp = 20 'v1.83.1
        sysFancoilGrp = 31 'v1.93
        sysBaseline1 = 21
        sysBaseline2 = 22
        sysBaseline3 = 23
        sysBaseline4 = 24
        sysBaseline5 = 25
        sysBaseline6 = 26
        sysBaseline7 = 27
        sysBaseline8 = 28
        sysBaseline9 = 29
        sysBaseline10 = 30
        sysBaseline11 = 32 '1.100.1
        sysBaseline12 = 33 '1.100.1
        sysBaseline13 = 34 '1.126.1
        sysBaseline9Multi = 35
        sysBaseline10Multi = 36
        Astral = 101 ' 030's name
        CT = 102 ' 030's name
        Commercial_IAQ_fresh_air_unit_for_AC_and_space_heating = 103 ' 030's name
        Commercial_heating_only_ceiling_mounted_fan_forced_or_radiators = 104 ' 030's name
        Commercial_heating_only_fan_forced = 105 ' 030's name
        Commercial_heating_only_radiators = 106 ' 030's name
        Cooling = 107 ' 030's name
        DHWeDHW = 108 ' 030's name
        DHWeTWF = 109 ' 030's name
        DataElements = 110 ' 030's name
        DirectData = 111 ' 030's name
        Dishwasher = 112 ' 030's name
        Domestic_heating_only_point_gas_fired = 113 ' 030's name
        FanCoil4PipeSystem_VRFHeatCool = 114 ' 030's name
        FanCoil4PipeSystem_VRFHeatPump = 115 ' 030's name
        HVAC_SYS_COLDSTORAGE = 119 ' 030's name
        HVAC_SYS_COOLEMITTER_ONLY = 120 ' 030's name
        HVAC_SYS_DHWHEAT_ONLY = 121 ' 030's name
        HVAC_SYS_FLOORHEAT_ONLY = 122 ' 030's name
        HVAC_SYS_HEATEMITTER_ONLY = 123 ' 030's name
        HVAC_SYS_WARMAIR_ONLY = 124 ' 030's name
        HYBRID_DCV_NV_INLET = 125 ' 030's name
        HYBRID_MV_EXTRACT_NV_INLET = 126 ' 030's name
        Heat_Rejection = 127 ' 030's name
        HeatedMechanicalVentilationSystem = 128 ' 030's name
        Heating_e310 = 130 ' 030's name
        Heating_e340 = 131 ' 030's name
        HeatingonlySideLit = 132 ' 030's name
        HeatingonlyTopLit = 133 ' 030's name
        Lighting = 134 ' 030's name
        LocalCooling = 135 ' 030's name
        LocalHeating = 136 ' 030's name
        MECH = 137 ' 030's name
        NV_Cross_Vent = 141 ' 030's name
        NV_None = 142 ' 030's name
        NV_Open_Plan = 143 ' 030's name
        NV_Roof_Vent = 144 ' 030's name
        NV_Single_Aspect = 145 ' 030's name
        NV_Statchamber = 146 ' 030's name
        NV_Top_Lit_Shaft = 147 ' 030's name
        OnSiteFans = 149 ' 030's name
        Pumps = 150 ' 030's name
        TowersAndRecoolers = 151 ' 030's name
        Unknown = 154 ' 030's name
        Unoccupied = 155 ' 030's name
        UnoccupiedUnheated = 156 ' 030's name
        UnventedCavityTransfer = 157 ' 030's name
        eNatVent = 159 ' 030's name
        eSysOther = 160 ' 030's name
        gsFancoils_All = 161 ' 030's name
        gsSelfContained_Cooling = 162 ' 030's name
        stVRFmechventextsupp = 166 ' 030's name
        stVRFmechventsupp = 167 ' 030's name
        sysIdealLoads = 168 ' 030's name
        Warm_Air_Heating_System_With_Central_Heating_And_Hot_Water = 170 ' 043's name
        Warm_Air_Heating_System_Without_Central_Heating_And_Hot_Water = 171 ' 043's name
        Warm_Air_Heating_System_Without_Central_Heating_But_With_Hot_Water = 172 ' 043's name
        Warm_Air_Heating_System_With_Central_Heating_But_Without_Hot_Water = 173 ' 043's name
        Split_Or_Multi_Split_System = 174 ' 043's name
        Packaged_Cooling_System = 175 ' 043's name
        Fan_Coil_System_With_Central_System = 176 ' 043's name
        Sealed_Variable_Refrigerant_Volumne_With_Heat_Pump_Air_To_Air = 177 ' 043's name
        Multi_Split = 178 ' 043's name
        RefurbishmentSystem = 179 ' 043's name
    End Enum


    Public Enum TPDxSized
        Sized = -1
    End Enum

    ''' <summary>
    ''' Global method to convert string type as might be read from resource
    ''' into enum
    ''' Note: as persisted as string can never change the definitive particular language
    ''' </summary>
    ''' <param name="type">string to be converted - NOT case sensitive</param>
    ''' <returns></returns>
    Public Function SystemTypeStrToEnum(type As String) As SystemType
        ' The input is treated as a prefix of a label, not an exact match. Because the first case
        ' tested returns this same member, this value is returned both for text that prefixes the
        ' unassigned label and for text that matches nothing.
        SystemTypeStrToEnum = SystemType.sysUnassigned
        ' Reassigning the ByVal parameter leaves the caller's string untouched. A Nothing argument
        ' raises a NullReferenceException at this call. Both sides are lower-cased, so the match
        ' ignores case.
        type = type.ToLower

        ' Select Case True runs the first Case whose expression is True, so the list acts as an
        ' ordered chain of prefix tests. Reordering the cases can change which member a short
        ' prefix returns.
        Select Case True
            Case tpdxGlobals.RM.GetString("LBL_Unassigned").ToLower().StartsWith(type)
                Return SystemType.sysUnassigned
            Case tpdxGlobals.RM.GetString("LBL_CAVTerminal").ToLower().StartsWith(type)
                Return SystemType.sysCAVTerminal
            Case tpdxGlobals.RM.GetString("LBL_CAVWithReheat").ToLower().StartsWith(type)
                Return SystemType.sysCAVReheat
            ' LBL_CAV is tested after LBL_CAVTerminal and LBL_CAVWithReheat, so an input that
            ' prefixes either of those texts is claimed by them before it reaches this case.
            Case tpdxGlobals.RM.GetString("LBL_CAV").ToLower().StartsWith(type)
                Return SystemType.sysCAVRooftop
            Case tpdxGlobals.RM.GetString("LBL_ActiveChilledBeam").ToLower().StartsWith(type)
                Return SystemType.sysChilledCeilingChilledBeam
            Case tpdxGlobals.RM.GetString("LBL_DisplacementVentilation").ToLower().StartsWith(type)
                Return SystemType.sysDisplacementVent
            ' LBL_Fancoil is tested before LBL_FancoilHeatingOnly, so an input that prefixes both
            ' texts returns sysFancoil. Only an input that prefixes the heating-only text alone
            ' reaches the next case.
            Case tpdxGlobals.RM.GetString("LBL_Fancoil").ToLower().StartsWith(type)
                Return SystemType.sysFancoil
            Case tpdxGlobals.RM.GetString("LBL_FancoilHeatingOnly").ToLower().StartsWith(type)
                Return SystemType.sysFancoilHeatingOnly
            Case tpdxGlobals.RM.GetString("LBL_FATVAV").ToLower().StartsWith(type)
                Return SystemType.sysFATVAV
            ' LBL_MechanicalVentilation comes before LBL_MechanicalVentilationWithRecirc, so the
            ' same first-match rule sends a prefix shared by both texts to sysMechVent.
            Case tpdxGlobals.RM.GetString("LBL_MechanicalVentilation").ToLower().StartsWith(type)
                Return SystemType.sysMechVent
            Case tpdxGlobals.RM.GetString("LBL_ExtractOnly").ToLower().StartsWith(type)
                Return SystemType.sysExtractOnly
            Case tpdxGlobals.RM.GetString("LBL_MechanicalVentilationWithRecirc").ToLower().StartsWith(type)
                Return SystemType.sysMechVentRecirc
            Case tpdxGlobals.RM.GetString("LBL_MixedMode").ToLower().StartsWith(type)
                Return SystemType.sysMixedMode
            Case tpdxGlobals.RM.GetString("LBL_NaturalVentilation").ToLower().StartsWith(type)
                Return SystemType.sysNatVent
            Case tpdxGlobals.RM.GetString("LBL_VAV").ToLower().StartsWith(type)
                Return SystemType.sysVAV
            Case tpdxGlobals.RM.GetString("LBL_VRFWithNaturalVentilation").ToLower().StartsWith(type)
                Return SystemType.sysVRF
            Case tpdxGlobals.RM.GetString("LBL_VRFWithMechanicalVentilation").ToLower().StartsWith(type)
                Return SystemType.sysVRFMechVent
            Case tpdxGlobals.RM.GetString("LBL_PFPVAV").ToLower().StartsWith(type)
                Return SystemType.sysPFPVAV
            Case tpdxGlobals.RM.GetString("LBL_OccupiedAndUnheated").ToLower().StartsWith(type)
                Return SystemType.sysOccupiedAndUnheated
        End Select
    End Function

    ''' <summary>
    ''' The whole input is compared against each label text with Select Case equality, with no
    ''' lower-casing and no prefix matching, unlike SystemTypeStrToEnum. An unmatched value leaves
    ''' the implicit return at its default of 0, which is NotAshrae.
    ''' </summary>
    Public Function NPOVersionStrToEnum(value As String) As NPOVersion
        Select Case value
            Case tpdxGlobals.RM.GetString("LBL_NotApplicable")
                Return NPOVersion.NotAshrae
            Case tpdxGlobals.RM.GetString("LBL_NPO2007")
                Return NPOVersion.v2007
            Case tpdxGlobals.RM.GetString("LBL_NPO2010")
                Return NPOVersion.v2010
            Case tpdxGlobals.RM.GetString("LBL_NPO2013")
                Return NPOVersion.v2013
            Case tpdxGlobals.RM.GetString("LBL_NPO2016")
                Return NPOVersion.v2016
            Case tpdxGlobals.RM.GetString("LBL_NPO2019")
                Return NPOVersion.v2019
            Case tpdxGlobals.RM.GetString("LBL_NPO2022")
                Return NPOVersion.v2022
        End Select
    End Function

    ''' <summary>
    ''' This is the inverse of NPOVersionStrToEnum over the same seven keys, so a value passed
    ''' through both comes back unchanged as long as each key's text is distinct. A value outside
    ''' 0-6 returns the seeded empty string.
    ''' </summary>
    Public Function NPOVersionEnumToString(value As NPOVersion) As String
        NPOVersionEnumToString = ""
        Select Case value
            Case NPOVersion.NotAshrae
                Return tpdxGlobals.RM.GetString("LBL_NotApplicable")
            Case NPOVersion.v2007
                Return tpdxGlobals.RM.GetString("LBL_NPO2007")
            Case NPOVersion.v2010
                Return tpdxGlobals.RM.GetString("LBL_NPO2010")
            Case NPOVersion.v2013
                Return tpdxGlobals.RM.GetString("LBL_NPO2013")
            Case NPOVersion.v2016
                Return tpdxGlobals.RM.GetString("LBL_NPO2016")
            Case NPOVersion.v2019
                Return tpdxGlobals.RM.GetString("LBL_NPO2019")
            Case NPOVersion.v2022
                Return tpdxGlobals.RM.GetString("LBL_NPO2022")
        End Select
    End Function

    'v1.83.1
    Public Enum ChilledBeamType
        Passive = 0
        Active = 1
        ActiveWithHeating = 2
    End Enum

    'v1.85.2
    Public Enum LaunchClientType
        Systems = 0
        UKBRStudio = 1
        NPOStudio = 2
    End Enum

    Public Enum WSCtrlSetup
        Load = 0
        TempLowZero = 1
        TempDifference = 2
        TempHighZero = 3
    End Enum

    Public Enum PanelCalcType
        UseZoneSurface = 0
        SpecifyValues = 1
        EfficiencyMethod = 2 ' 030's name
    End Enum

    Public Enum PanelEfficiencyMethod
        StandardTestConditions = 0
        Detailed = 1
        ModuleEfficiency = 2 ' 030's name
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a zero-initialised variable of this type holds no named member.
    ''' </summary>
    Public Enum RenewableType
        PV = 1
        SHW = 2
        Turbine = 3
    End Enum

#End Region

End Module
