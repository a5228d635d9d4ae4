''' <summary>
''' Declares the shared enumerations for HVAC system kinds, zone heating, fuels, plant circuits,
''' components, controller setups and related options, plus two helpers that convert between enum
''' values and localised display text. Both helpers read labels through the module-level
''' ResourceManager rm. CircuitTypeToString maps a circuit value to its label. SystemTypeStrToEnum
''' goes the other way, matching typed text against labels by case-insensitive prefix. Many enums
''' rely on implicit numbering, so inserting a member mid-list shifts the integer value of every
''' later member.
''' </summary>
Public Module tpdxEnums
    ''' <summary>SystemType enumeration</summary>
    Public Enum SystemType
        ''' <summary>
        ''' All values are explicit and run without gaps from 0 to 90, so each member has its own
        ''' integer. sysUnassigned is 0, which is what an uninitialised SystemType variable holds
        ''' and what SystemTypeStrToEnum returns when nothing matches.
        ''' </summary>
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
        sysPFPVAV = 18      'added 30jul13
        sysVRFGrpMechVent = 19   'added 4Mar15
        sysChilledBeamGrp = 20   'added 23may16

        'Use sysBaseline1-8 instead of a set named text for TM14,111 or 268 to avoid hard coded text in code (May 2016)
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
        sysFancoilGrp = 31

        ''' <summary>
        ''' Numbering continues from sysFancoilGrp (31) in a second naming style. A new member needs
        ''' the next unused number (91), because VB accepts duplicate enum values without complaint
        ''' and two names would then share one integer.
        ''' </summary>
        CENTRALHEATING = 32
        CHILLER_PEOPLECOOLING_CHCT = 33
        CHILLER_PEOPLECOOLING_CHCT_Both = 34
        CHW = 35
        ChilledBeam = 36
        Combined = 37
        CooledOccupiedUnheated = 38
        Cooling = 39
        DECENTRALISED_MECH_VENTILATION = 40
        DehumidificationSystem = 41
        DirectExpansion = 42
        DuctBeam = 43
        EvaporativeCooler = 44
        FANCOILS = 45
        Fan = 46
        FanCoilPIU = 47
        Heating = 48
        HeatingCooled = 49
        LocalExtract = 50
        OpenableWindows = 51
        REFURB_VENTILATION = 52
        Supply = 53
        SystemFullAir = 54
        SystemLocalElectric = 55
        SystemLocalFuel = 56
        SystemSupplyExtract = 57
        UNDERFLOOR_HEATING = 58
        UNFlOODEDPIPESAIR = 59
        VRF_PEOPLECOOLING = 60
        VRF_PEOPLECOOLING_Both = 61
        VRF_PEOPLECOOLING_CHCT = 62
        VRF_PEOPLECOOLING_CHCT_Both = 63
        Ventilation = 64
        WATERLOOP_VRF = 65
        WATERLOOP_VRF_AirToWaterHP_WLHP_VRFHP = 66
        WATERLOOP_VRF_AirToWaterHeatPump_VRFHeatPump = 67
        stFourPipeUnregulatedNonVAV = 68
        stFourPipeUnregulatedVAV = 69
        stMicroBore = 70
        stNaturalCirculationLoops = 71
        stPositiveRelVent = 72
        stTwoPipeAndTwoWireCapability = 73
        stTwoPipeUnregulatedNonVAV = 74
        stTwoPipeUnregulatedVAV = 75
        PSZ = 76
        MSZ = 77
        CAV = 78
        VAVDisplacement = 79
        UFAD = 80
        FCU = 81
        FCU2P = 82
        FCU4P = 83
        FCU3PChewD = 84
        FCU4PChewD = 85
        Cassette4Way = 86
        VRFSnowmeltSource = 87
        IdealLoads = 88
        WetFCU = 89
        Zonal = 90
    End Enum


    ''' <summary>State of Zone heating</summary>
    Public Enum ZoneHeatingType
        ''' <summary>
        ''' Only Radiator is given a value, so DirectElectric, BeamHeating and Furnace take 1, 2 and
        ''' 3.
        ''' </summary>
        Radiator = 0
        DirectElectric
        BeamHeating
        Furnace
    End Enum


    ''' <summary>Type of Fuel</summary>
    Public Enum FuelType
        ''' <summary>
        ''' Implicit numbering starts at 0, so Unassigned is the default value and
        ''' ftMonitoredElectric is 21.
        ''' </summary>
        Unassigned
        Biomass
        Biogas
        WasteHeat
        NaturalGas
        LPG
        FuelOil
        Anthracite
        MineralWood
        ManufacturedSmokelessFuel
        Coal
        GridSuppliedElectricity
        GridDisplacedElectricity
        DistrictHeating
        Custom
        Imported
        Wood
        Peat
        StandardCharcoal
        DualPurposeCoke
        HighGradeCoal
        ftMonitoredElectric
    End Enum

    ''' <summary>Circuit Type</summary>
    Public Enum CircuitType
        ''' <summary>
        ''' Implicit numbering gives Unassigned 0 through C_Abs 20, in declaration order; for
        ''' example H_OneBoiler is 1 and D_OneBoiler is 7.
        ''' </summary>
        Unassigned

        ' Heating circuits:
        H_OneBoiler
        H_Serial
        H_Parrallel

        ' Cooling circuits:
        C_OneChiller
        C_Serial
        C_Parrallel

        ' DHW circuits:
        D_OneBoiler
        HD_BoilerTank
        H_BoilerPort
        D_Tank
        D_2Tank
        HD_Boiler2TankSHW
        SHW_Port
        HD_BoilerTankSHW
        H_BoilerCHPPort
        D_BoilerExch

        ' LTHW Circuits
        HD_BoilerCHP
        HDC_CHP
        H_BoilerCHP2Port
        C_Abs
        ''' <summary>
        ''' C_NPOWSChiller is forced to 26, and the following HC_HP = 21 resets the count. The
        ''' members then run C_Abs 20, HC_HP 21 to HC_HPSlinky 25, C_NPOWSChiller 26 and Abs 27, so
        ''' every value from 0 to 51 is used exactly once.
        ''' </summary>
        C_NPOWSChiller = 26

        'Heat pump circuit
        HC_HP = 21 'Air Source Heat Pump
        HC_GSHP 'Heat Pump brine coil feeding VBHEX
        HC_HPCoolTower  'GSHP and Cooling Tower
        HC_HPDryCooler  'GSHP and Dry Cooler
        HC_HPSlinky  'GSHP and Slinky coil
        ''' <summary>
        ''' From here every member is numbered explicitly, up to thdcircWaterBodyHP = 51, so
        ''' reordering these lines does not change their values.
        ''' </summary>
        Abs = 27
        DirectExpansion = 28
        HeatExchanger = 29
        dcircBoilerPlate = 30
        dcircLocalBasin = 31
        dcircLocalShower = 32
        dcircPoolEvap = 33
        dcircTankSHW = 34
        thccircAbsorption = 35
        thccircDistributionHotCold = 36
        thccircVapourCompression = 37
        thcircDistributionExt = 38
        thcircMainsCold = 39
        thcircMainsHot = 40
        thdcicrAirHPHRC = 41
        thdcircAirHP = 42
        thdcircBoilerTrigenCHPPort = 43
        thdcircDistributionHotCold = 44
        thdcircDistributionMain = 45
        thdcircFourPipeAirHP = 46
        thdcircFourPipeAirHPHRC = 47
        thdcircGeothermalHP = 48
        thdcircVRF = 49
        thdcircVRFHRC = 50
        thdcircWaterBodyHP = 51
    End Enum

    ''' <summary>
    ''' Implicitly numbered from Unassigned = 0 to bgrHeatPump = 28, so position in the list is the
    ''' value.
    ''' </summary>
    Public Enum ComponentType
        Unassigned
        Boiler
        Chiller
        CoolCoil
        Exchanger
        Fan
        HeatCoil
        Pump
        Radiator
        Tank
        Damper
        DirectElectric
        CHP
        PlantExchanger
        AbsChiller
        Optimiser '22feb19
        ASHP  'Air Source Heat Pump 7Feb17
        WSHP 'Water Source Heat Pump
        VerticalBorehole
        CoolingTower
        Slinky
        DryCooler
        ChilledBeam
        WSChiller
        Abs
        CuFa
        DX
        Pipe
        bgrHeatPump
    End Enum

    Public Enum BoilerControlStrategy
        Serial
        Parallel
        SerialPlus
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 (ThermUL) to 9 (EnthLowZero).
    ''' </summary>
    Public Enum CtrlSetup 'Controller variable setups
        ThermUL
        ThermLL
        TempHighZero
        TempLowZero
        TempPassThrough
        ThermBothL
        Press
        AlwaysReturnOne
        TempDifference
        EnthLowZero
    End Enum

    Public Enum ZoneCompPositionType
        InZone
        Terminal 'type Boolean originally
        ParrallelTerminal
    End Enum


    Public Enum DesignConditionType
        Standard
        HeatingDay
        CoolingDay
        Imported
    End Enum

    Public Enum FanType
        LitrePerSecForced
        LitrePerSec
        LitrePerSecPerMetreSq
        AirChangesPerHour
        Sized
    End Enum

    Enum FlowRateType
        FreshAir
        AHUSized
        TerminalUnit
    End Enum

    Enum InitType
        Standard
        Notional
        fromCountry
    End Enum

    Enum MixingBoxType
        MixingBox
        Optimiser
    End Enum

    Enum ControllerBehaviour
        Normal
        Max
        Min
        OnOff 'added 24may16
    End Enum

    Enum ControllerVariable
        ''' <summary>
        ''' Numbering starts at 1, so the default value 0 of a ControllerVariable matches no named
        ''' member. Later members run up to Pressure = 7.
        ''' </summary>
        Temperature = 1
        HumidityRatio
        RelativeHumidity
        Enthalpy
        Flow
        Pollutant
        Pressure
    End Enum

    Enum ExtractFanType
        Remote
        Local
        None
    End Enum
    Enum EnergyGroupType
        ''' <summary>
        ''' Group1 follows None and takes 1.
        ''' </summary>
        None = 0
        Group1
    End Enum

    Enum GroupType                 'GasTurbine added 02oct14 "FlowMeasurementType" and codes values.
        ''' <summary>
        ''' Cooling follows Heating and takes 2, so every member is a distinct power of two. A
        ''' combined value such as Heating Or DHW = 5 can therefore be split back into its parts by
        ''' bit tests.
        ''' </summary>
        Heating = 1
        Cooling
        DHW = 4
        Fuel = 8
        Steam = 16
        Refrigerant = 32
        Electrical = 64
    End Enum

    ' Enumerations for Gain_Source tables and Zone screen
    Public Enum PanelCalcType
        UseZoneSurface
        SpecifyValues
    End Enum

    ' options for testing regulations
    Public Enum RegsType
        ''' <summary>
        ''' Values are explicit and 3 is not assigned to any member.
        ''' </summary>
        NotRegs = 0
        EnglandAndWales = 1
        Scotland = 2
        NI = 4
        England = 5
        Wales = 6
        ROI = 7
    End Enum

    Public Enum FanSizeMethod
        DeltaT
        MinFreshAir
    End Enum

    Public Enum HeatExchangerBypassType
        None
        Left
        Right
    End Enum

    Public Enum LaunchClientType
        Systems = 0
        UKBRStudio = 1
        NPOStudio = 2
        IESVE = 3
        VersionIndependant = 4
    End Enum

    '----------------------------------------------------
    'Unitary heat pumps
    Public Enum ASHPType        '07feb17
        SingleSplit = 0
        MultiSplit = 1
        VRF = 2
    End Enum

    Public Enum TrigenPriorityType
        ''' <summary>
        ''' The six members are the six orderings of cooling, heating and DHW, with implicit values
        ''' 0 to 5.
        ''' </summary>
        CoolingHeatingDHW
        CoolingDHWHeating
        HeatingCoolingDHW
        HeatingDHWCooling
        DHWCoolingHeating
        DHWHeatingCooling
    End Enum

    Public Enum HPRatioType
        CoolingOnly = 0
        HeatingOnly = -1000
        NotUsed = -2000
    End Enum

    Public Enum PriorityType
        Heating
        DHW
    End Enum

    Public Enum CHPSizeMethod
        All
        Heating
        DHW
        Cooling
        User
    End Enum


    '----------------------------------------------------
    Public Enum ChilledBeamType
        Passive
        Active
        ActiveWithHeating 'Active beam with Additional Heating system (Passive with an auxillary terminal heat rejection unit or slot diffuser)
    End Enum

    Public Enum RenewableType
        ''' <summary>
        ''' Starting at 1 gives SHW 2 and Turbine 3, matching the values noted beside them; 0 is not
        ''' a named member.
        ''' </summary>
        PV = 1
        SHW ' = 2
        Turbine ' = 3
    End Enum

    Public Enum TPDxSized
        ''' <summary>
        ''' This is the only member, and its value is -1.
        ''' </summary>
        Sized = -1
    End Enum

    ''' <summary>
    ''' Looks up the localised label for the given circuit through rm. Unassigned, and any circuit
    ''' with no Case here, returns an empty string. Examples are C_NPOWSChiller and all members from
    ''' Abs (27) onward.
    ''' </summary>
    Public Function CircuitTypeToString(ByVal type As CircuitType) As String
        ' Starting with an empty string means any value that falls through the Select returns ""
        ' rather than Nothing.
        Dim result = ""
        Select Case type
            Case CircuitType.H_OneBoiler
                result = rm.GetString("LBL_HeatingSingleBoiler")
            Case CircuitType.H_Serial
                result = rm.GetString("LBL_HeatingSerialBoilers")
            Case CircuitType.H_Parrallel
                result = rm.GetString("LBL_HeatingParallelBoilers")
            Case CircuitType.C_OneChiller
                result = rm.GetString("LBL_CoolingSingleChiller")
            Case CircuitType.C_Serial
                result = rm.GetString("LBL_CoolingSerialChillers")
            Case CircuitType.C_Parrallel
                result = rm.GetString("LBL_CoolingParallelChillers")
            Case CircuitType.D_OneBoiler
                result = rm.GetString("LBL_DHWSingleBoiler")
            Case CircuitType.HD_BoilerTank
                result = rm.GetString("LBL_HeatingDHWSingleBoilerAndTank")
            Case CircuitType.D_Tank
                result = rm.GetString("LBL_DHWTank")
            Case CircuitType.H_BoilerPort
                result = rm.GetString("LBL_HeatingBoilerWithSecondaryCircuit")
            Case CircuitType.D_2Tank
                result = rm.GetString("LBL_DHWDualTanks")
            Case CircuitType.HD_Boiler2TankSHW
                result = rm.GetString("LBL_HeatingDHWSingleBoilerDualTanks")
            Case CircuitType.HD_BoilerTankSHW
                result = rm.GetString("LBL_HeatingDHWSingleBoilerTanks")
            Case CircuitType.H_BoilerCHP2Port
                result = rm.GetString("LBL_HeatingCoolingDHWCHP")
            Case CircuitType.SHW_Port
                result = rm.GetString("LBL_SHWCircuit")
            Case CircuitType.D_BoilerExch
                result = rm.GetString("LBL_DHWExchanger")
            Case CircuitType.H_BoilerCHPPort
                result = rm.GetString("LBL_HeatingCHPWithSecondaryCircuit")
            Case CircuitType.HD_BoilerCHP
                result = rm.GetString("LBL_HeatingDHWCHPBackupBoilers")
            Case CircuitType.HDC_CHP
                result = rm.GetString("LBL_HeatingCoolingDHWCHP")
            Case CircuitType.C_Abs
                result = rm.GetString("LBL_CoolingAbsorptionChillerAndBackup")
            Case CircuitType.HC_HP
                result = rm.GetString("LBL_RefrigerantAirSourceHeatPump")
            Case CircuitType.HC_GSHP
                result = rm.GetString("LBL_RefrigerantHeatPumpVerticalBoreholes")
            Case CircuitType.HC_HPCoolTower
                result = rm.GetString("LBL_RefrigerantHeatPumpCoolingTowers")
            Case CircuitType.HC_HPDryCooler
                result = rm.GetString("LBL_RefrigerantHeatPumpDryCoolers")
            Case CircuitType.HC_HPSlinky
                result = rm.GetString("LBL_RefrigerantHeatPumpSlinkyCoil")
            ' This Case has no body, so Unassigned leaves result empty, the same as an unmatched
            ' value.
            Case CircuitType.Unassigned
        End Select

        Return result

    End Function

    ''' <summary>
    ''' This is the shared resource lookup used by both conversion functions. GetString resolves
    ''' keys for the current UI culture, so the labels returned and matched follow the user's
    ''' language. A key missing from the resources makes GetString return Nothing, and the .ToLower
    ''' calls in SystemTypeStrToEnum would then throw.
    ''' </summary>
    Friend rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager
    ''' <summary>
    ''' Returns the first system type whose localised label starts with the given text, ignoring
    ''' case. Only 19 system types can be returned. Any text matching no label gives sysUnassigned,
    ''' and a Nothing argument throws at the ToLower call.
    ''' </summary>
    Public Function SystemTypeStrToEnum(ByVal type As String) As SystemType
        Dim result As SystemType = SystemType.sysUnassigned
        ' Lower-casing both the input and each label makes the prefix test case-insensitive under
        ' the current culture.
        type = type.ToLower
        ' Select Case True evaluates the cases top to bottom and takes only the first one that is
        ' True. The order of these cases therefore decides which system wins when the text is a
        ' prefix of several labels.
        Select Case True
            ' An empty input string is a prefix of every label, so it always matches this first
            ' case and returns sysUnassigned.
            Case rm.GetString("LBL_Unassigned").ToLower.StartsWith(type)
                result = SystemType.sysUnassigned
            Case rm.GetString("LBL_CAVTerminal").ToLower.StartsWith(type)
                result = SystemType.sysCAVTerminal
            Case rm.GetString("LBL_CAVWithReheat").ToLower.StartsWith(type)
                result = SystemType.sysCAVReheat
            Case rm.GetString("LBL_CAV").ToLower.StartsWith(type)
                result = SystemType.sysCAVRooftop
            Case rm.GetString("LBL_ActiveChilledBeam").ToLower.StartsWith(type)
                result = SystemType.sysChilledCeilingChilledBeam
            Case rm.GetString("LBL_DisplacementVentilation").ToLower.StartsWith(type)
                result = SystemType.sysDisplacementVent
            Case rm.GetString("LBL_Fancoil").ToLower.StartsWith(type)
                result = SystemType.sysFancoil
            ' Text that is a prefix of both this label and the plain fancoil label stops at the
            ' earlier fancoil case and returns sysFancoil. This value is reached only when the
            ' text goes beyond the shared start of the two labels.
            Case rm.GetString("LBL_FancoilHeatingOnly").ToLower.StartsWith(type)
                result = SystemType.sysFancoilHeatingOnly
            Case rm.GetString("LBL_FATVAV").ToLower.StartsWith(type)
                result = SystemType.sysFATVAV
            Case rm.GetString("LBL_MechanicalVentilation").ToLower.StartsWith(type)
                result = SystemType.sysMechVent
            Case rm.GetString("LBL_ExtractOnly").ToLower.StartsWith(type)
                result = SystemType.sysExtractOnly
            Case rm.GetString("LBL_MechanicalVentilationWithRecirc").ToLower.StartsWith(type)
                result = SystemType.sysMechVentRecirc
            Case rm.GetString("LBL_MixedMode").ToLower.StartsWith(type)
                result = SystemType.sysMixedMode
            Case rm.GetString("LBL_NaturalVentilation").ToLower.StartsWith(type)
                result = SystemType.sysNatVent
            Case rm.GetString("LBL_VAV").ToLower.StartsWith(type)
                result = SystemType.sysVAV
            Case rm.GetString("LBL_VRFWithNaturalVentilation").ToLower.StartsWith(type)
                result = SystemType.sysVRF
            Case rm.GetString("LBL_VRFWithMechanicalVentilation").ToLower.StartsWith(type)
                result = SystemType.sysVRFMechVent
            Case rm.GetString("LBL_PFPVAV").ToLower.StartsWith(type)
                result = SystemType.sysPFPVAV
            Case rm.GetString("LBL_OccupiedAndUnheated").ToLower.StartsWith(type)
                result = SystemType.sysOccupiedAndUnheated
        End Select
        ' result keeps sysUnassigned when no label starts with the text, including input longer
        ' than every label.
        Return result
    End Function

End Module
