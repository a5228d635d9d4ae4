''' <summary>
''' Declares Int32-backed enumerations in which every member has an explicit number, so that number,
''' not the member's position, is its value. The XML wrappers' SerialiseEnum stores such an enum as
''' its integer and turns it back without checking that it is defined, so renumbering a member
''' changes what saved data means.
''' </summary>
Public Enum AirFlowRegulationType
    DamperControl = 0
    SpeedControl = 1
    Optimiser = 2
End Enum

Public Enum DemandControlType
    None = 0
    ControlOccupancySensor = 1
    ControlGasSensor = 2
    EnhancedNaturalVentilation = 3
End Enum

Public Enum ShellAssumedType
    NA = 0
    Yes = 1
    No = 2
    Type1 = 3
End Enum

Public Enum enumPumpConfig
    CSP = 0
    VSPSensorAcrossPump = 1
    VSPSensorInSystem = 2
    VSPMultipleSensorsInSystem = 3
End Enum

Public Enum enumPumpPower
    None = 0
    LTHWOnly = 1
    BothLTHWAndCHW = 2
End Enum

Public Enum hvacHeatSource
    LTHWb = 0
    MTHWb = 1
    HTHWb = 2
    Ah = 3
    Ugwah = 4
    Unitaryrh = 5
    Radianth = 6
    Unfluedrh = 7
    Dseh = 8
    Hpeas = 9
    Hpegws = 10
    Roomh = 11
    Dh = 12
    Dgf = 13
    Hpgoas = 14
    Hpgogws = 15
End Enum

''' <summary>
''' Values run from 0 to 32 and overlap the DHW and cooling numbers, so this numbering is separate
''' from those enums.
''' </summary>
Public Enum hvacType
    NHC = 0
    Chuwr = 1
    Chuwc = 2
    Chuwfh = 3
    Chuad = 4
    Olrhf = 5
    Olrhu = 6
    Urh = 7
    Frh = 8
    Mrh = 9
    Ffcah = 10
    Ufcah = 11
    SdVAV = 12
    DdVAV = 13
    IpcVAV = 14
    Fcs = 15
    InductionSystem = 16
    Cvsffar = 17
    Cvsvfar = 18
    Mhdcd = 19
    Trcv = 20
    Ddcv = 21
    Ccpcbdv = 22
    Acb = 23
    Wlhp = 24
    Smss = 25
    Srcs = 26
    NVType1 = 27
    NVType2 = 28
    NVType4 = 29
    NoFan_Gravity = 30
    NoFan_RoofMonitor = 31
    NoFan_Other = 32
End Enum

Public Enum hvacTypeCooling
    Pacsdt = 28
    Pacot = 29
    SmsaciVRF = 30
    VCccwc = 31
    VCccac = 32
    ''' <summary>
    ''' Wlhp is 33 here but 24 in hvacType, so casting a number from one enum to the other does not
    ''' match up same-named members.
    ''' </summary>
    Wlhp = 33
    Acc = 34
    GfVRFVRF = 35
End Enum

Public Enum hvacTypeDHW
    DFng = 21
    DFLPGf = 22
    DFof = 23
    IFdhwbng = 24
    IFdhwbLPGf = 25
    IFdhwbof = 26
    EDHWH = 27
End Enum

Public Enum hvacTypeFan
    NBcmvihchr = 36
    NBcmvhc = 37
    NBaocs = 38
    NBlvousora = 39
    NBlvourasor = 40
    NBolufcurwa = 41
    EBcmvihchr = 42
    EBcmvhc = 43
    EBaocs = 44
    EBlvousora = 45
    EBlvourfasor = 46
    EBolusfcurwa = 47
End Enum

''' <summary>
''' Heating 1 to 20, DHW 21 to 27, cooling 28 to 35 and fan 36 to 47 together fill 1 to 47 with no
''' gaps or overlaps.
''' </summary>
Public Enum hvacTypeHeating
    BNBNG = 1
    BNBLPG = 2
    BNBO = 3
    BEBNG = 4
    BEBLPG = 5
    BEBO = 6
    WASgfchwf = 7
    WASgffafc = 8
    WASdgffch = 9
    WASoffc = 10
    RHlu = 11
    RHnlu = 12
    RHnlf = 13
    RHmbrh = 14
    HPateage = 15
    HPahp = 16
    HPgedhp = 17
    CHPat = 18
    EPHb = 19
    EPHwa = 20
End Enum
