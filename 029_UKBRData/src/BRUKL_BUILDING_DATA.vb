''' <summary>
''' This holds the Building Data Record from the input file
''' </summary>
''' <remarks></remarks>
Public Class BRUKL_BUILDING_DATA
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Leaves every value at its default: zero for the numbers and Nothing for ACT_AREA.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies every property into an existing instance rather than returning a new one, so the
    ''' argument must not be Nothing. A property added to the class has to be added here, in
    ''' WriteOutData and in Serialise, or it will be missing from one of them.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_BUILDING_DATA As BRUKL_BUILDING_DATA)
        ' Every assignment writes over the target's current value, so nothing from the target
        ' survives the call. The numbers and enums are value types and copy outright. ACT_AREA
        ' shares the same String reference, and because .NET strings are immutable, a later
        ' assignment on either instance leaves the other unchanged. The order follows the text
        ' record's order, with the district-heating factor placed straight after district heating.
        newBRUKL_BUILDING_DATA.ANALYSIS = ANALYSIS
        newBRUKL_BUILDING_DATA.AREA = AREA
        newBRUKL_BUILDING_DATA.AREA_EXT = AREA_EXT
        newBRUKL_BUILDING_DATA.WEATHER = WEATHER
        newBRUKL_BUILDING_DATA.Q50_INF = Q50_INF
        newBRUKL_BUILDING_DATA.BUILDING_WPerK = BUILDING_WPerK
        newBRUKL_BUILDING_DATA.BUILDING_WPerM2K = BUILDING_WPerM2K
        newBRUKL_BUILDING_DATA.BUILDING_ALPHA = BUILDING_ALPHA
        newBRUKL_BUILDING_DATA.KWHPerM2_HEAT = KWHPerM2_HEAT
        newBRUKL_BUILDING_DATA.KWHPerM2_COOL = KWHPerM2_COOL
        newBRUKL_BUILDING_DATA.KWHPerM2_AUX = KWHPerM2_AUX
        newBRUKL_BUILDING_DATA.KWHPerM2_LIGHT = KWHPerM2_LIGHT
        newBRUKL_BUILDING_DATA.KWHPerM2_DHW = KWHPerM2_DHW
        newBRUKL_BUILDING_DATA.KWHPerM2_EQUP = KWHPerM2_EQUP
        newBRUKL_BUILDING_DATA.KWHPerM2_NATGAS = KWHPerM2_NATGAS
        newBRUKL_BUILDING_DATA.KWHPerM2_LPG = KWHPerM2_LPG
        newBRUKL_BUILDING_DATA.KWHPerM2_BIOGAS = KWHPerM2_BIOGAS
        newBRUKL_BUILDING_DATA.KWHPerM2_OIL = KWHPerM2_OIL
        newBRUKL_BUILDING_DATA.KWHPerM2_COAL = KWHPerM2_COAL
        newBRUKL_BUILDING_DATA.KWHPerM2_ANTHRACITE = KWHPerM2_ANTHRACITE
        newBRUKL_BUILDING_DATA.KWHPerM2_SMOKELESS = KWHPerM2_SMOKELESS
        newBRUKL_BUILDING_DATA.KWHPerM2_DUELFUEL = KWHPerM2_DUELFUEL
        newBRUKL_BUILDING_DATA.KWHPerM2_BIOMASS = KWHPerM2_BIOMASS
        newBRUKL_BUILDING_DATA.KWHPerM2_SUPELEC = KWHPerM2_SUPELEC
        newBRUKL_BUILDING_DATA.KWHPerM2_WASTEHEAT = KWHPerM2_WASTEHEAT
        newBRUKL_BUILDING_DATA.KWHPerM2_DISTRICT_HEATING = KWHPerM2_DISTRICT_HEATING
        newBRUKL_BUILDING_DATA.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR
        newBRUKL_BUILDING_DATA.KWHPerM2_DISP = KWHPerM2_DISP
        newBRUKL_BUILDING_DATA.KWHPerM2_PVS = KWHPerM2_PVS
        newBRUKL_BUILDING_DATA.KWHPerM2_WIND = KWHPerM2_WIND
        newBRUKL_BUILDING_DATA.KWHPerM2_CHP = KWHPerM2_CHP
        newBRUKL_BUILDING_DATA.KWHPerM2_SES = KWHPerM2_SES
        newBRUKL_BUILDING_DATA.KWHPerM2_HEAT_PUMP = KWHPerM2_HEAT_PUMP
        newBRUKL_BUILDING_DATA.ACT_AREA = ACT_AREA
        newBRUKL_BUILDING_DATA.KWHPerM2_HEAT_DEMAND = KWHPerM2_HEAT_DEMAND
        newBRUKL_BUILDING_DATA.KWHPerM2_COOL_DEMAND = KWHPerM2_COOL_DEMAND
        newBRUKL_BUILDING_DATA.KWHPerM2_DEMAND_ALL = KWHPerM2_DEMAND_ALL
        newBRUKL_BUILDING_DATA.KWHPerM2_CONSUM_ALL = KWHPerM2_CONSUM_ALL
        newBRUKL_BUILDING_DATA.KGPerM2_CO2 = KGPerM2_CO2
        newBRUKL_BUILDING_DATA.PRIM_KWHperM2 = PRIM_KWHperM2
        ' BuildingType comes last here, as it does in Serialise, the only other routine that reads
        ' it.
        newBRUKL_BUILDING_DATA.BuildingType = BuildingType
    End Sub

    ''' <summary>
    ''' ANALYSIS starts at the enum member whose value is zero. The text record turns it into text
    ''' through ANALYSISToString, and the XML takes it through SerialiseEnum.
    ''' </summary>
    Private ANALYSISField As epcAnalysis
    Public Property ANALYSIS() As epcAnalysis
        Get
            Return Me.ANALYSISField
        End Get
        Set(ByVal value As epcAnalysis)
            Me.ANALYSISField = value
        End Set
    End Property

    ''' <summary>
    ''' AREA keeps its fractional part in memory and in the XML, but the text record rounds it to a
    ''' whole number, so 250.4 is written as 250.
    ''' </summary>
    Private AREAField As Double
    Public Property AREA() As Double
        Get
            Return Me.AREAField
        End Get
        Set(ByVal value As Double)
            Me.AREAField = value
        End Set
    End Property

    ''' <summary>
    ''' AREA_EXT follows the same rule as AREA: full precision in memory and XML, whole number in
    ''' the text record.
    ''' </summary>
    Private AREA_EXTField As Double
    Public Property AREA_EXT() As Double
        Get
            Return Me.AREA_EXTField
        End Get
        Set(ByVal value As Double)
            Me.AREA_EXTField = value
        End Set
    End Property

    ''' <summary>
    ''' WEATHER reaches the text record through WeatherFileEnumToBRUKLString and the XML through
    ''' SerialiseEnum. Its default is the member whose value is zero.
    ''' </summary>
    Private WEATHERField As WeatherFileEnum
    Public Property WEATHER() As WeatherFileEnum
        Get
            Return Me.WEATHERField
        End Get
        Set(ByVal value As WeatherFileEnum)
            Me.WEATHERField = value
        End Set
    End Property

    ''' <summary>
    ''' Q50_INF and the three BUILDING values after it are written to two decimals in the text
    ''' record, so 3.456 appears as 3.46 there but keeps its full value in memory and XML.
    ''' </summary>
    Private Q50_INFField As Double
    Public Property Q50_INF() As Double
        Get
            Return Me.Q50_INFField
        End Get
        Set(ByVal value As Double)
            Me.Q50_INFField = value
        End Set
    End Property

    Private BUILDING_WPerKField As Double
    ''' <summary>
    ''' BUILDING_WPerK and BUILDING_WPerM2K are stored separately. This class never divides one by
    ''' the other or by AREA, so each has to be set on its own.
    ''' </summary>
    Public Property BUILDING_WPerK() As Double
        Get
            Return Me.BUILDING_WPerKField
        End Get
        Set(ByVal value As Double)
            Me.BUILDING_WPerKField = value
        End Set
    End Property

    Private BUILDING_WPerM2KField As Double
    Public Property BUILDING_WPerM2K() As Double
        Get
            Return Me.BUILDING_WPerM2KField
        End Get
        Set(ByVal value As Double)
            Me.BUILDING_WPerM2KField = value
        End Set
    End Property

    Private BUILDING_ALPHAField As Double
    Public Property BUILDING_ALPHA() As Double
        Get
            Return Me.BUILDING_ALPHAField
        End Get
        Set(ByVal value As Double)
            Me.BUILDING_ALPHAField = value
        End Set
    End Property

    ''' <summary>
    ''' From here each KWHPerM2 property is a per-area energy figure held as a Double with no range
    ''' check. Negative values are accepted and written with their sign, so -2.5 appears as -2.50.
    ''' </summary>
    Private KWHPerM2_HEATField As Double
    Public Property KWHPerM2_HEAT() As Double
        Get
            Return Me.KWHPerM2_HEATField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_HEATField = value
        End Set
    End Property

    Private KWHPerM2_COOLField As Double
    Public Property KWHPerM2_COOL() As Double
        Get
            Return Me.KWHPerM2_COOLField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_COOLField = value
        End Set
    End Property

    Private KWHPerM2_AUXField As Double
    Public Property KWHPerM2_AUX() As Double
        Get
            Return Me.KWHPerM2_AUXField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_AUXField = value
        End Set
    End Property

    Private KWHPerM2_LIGHTField As Double
    Public Property KWHPerM2_LIGHT() As Double
        Get
            Return Me.KWHPerM2_LIGHTField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_LIGHTField = value
        End Set
    End Property

    Private KWHPerM2_DHWField As Double
    Public Property KWHPerM2_DHW() As Double
        Get
            Return Me.KWHPerM2_DHWField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_DHWField = value
        End Set
    End Property

    Private KWHPerM2_EQUPField As Double
    Public Property KWHPerM2_EQUP() As Double
        Get
            Return Me.KWHPerM2_EQUPField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_EQUPField = value
        End Set
    End Property

    ''' <summary>
    ''' SetPrimaryEnergy weights natural gas by 1.22, so 50 here adds 61 to PRIM_KWHperM2 when that
    ''' routine runs.
    ''' </summary>
    Private KWHPerM2_NATGASField As Double
    Public Property KWHPerM2_NATGAS() As Double
        Get
            Return Me.KWHPerM2_NATGASField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_NATGASField = value
        End Set
    End Property

    ''' <summary>
    ''' LPG is weighted by 1.09 in the primary sum, so 10 adds 10.9.
    ''' </summary>
    Private KWHPerM2_LPGField As Double
    Public Property KWHPerM2_LPG() As Double
        Get
            Return Me.KWHPerM2_LPGField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_LPGField = value
        End Set
    End Property

    ''' <summary>
    ''' BIOGAS and OIL share the factor 1.1, so 40 of each adds 88 in total.
    ''' </summary>
    Private KWHPerM2_BIOGASField As Double
    Public Property KWHPerM2_BIOGAS() As Double
        Get
            Return Me.KWHPerM2_BIOGASField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_BIOGASField = value
        End Set
    End Property

    Private KWHPerM2_OILField As Double
    Public Property KWHPerM2_OIL() As Double
        Get
            Return Me.KWHPerM2_OILField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_OILField = value
        End Set
    End Property

    ''' <summary>
    ''' COAL and ANTHRACITE count at exactly 1, so their kWh pass into the primary sum unchanged.
    ''' </summary>
    Private KWHPerM2_COALField As Double
    Public Property KWHPerM2_COAL() As Double
        Get
            Return Me.KWHPerM2_COALField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_COALField = value
        End Set
    End Property

    Private KWHPerM2_ANTHRACITEField As Double
    Public Property KWHPerM2_ANTHRACITE() As Double
        Get
            Return Me.KWHPerM2_ANTHRACITEField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_ANTHRACITEField = value
        End Set
    End Property

    ''' <summary>
    ''' In SetPrimaryEnergy, SMOKELESS counts at 1.21, DUELFUEL at 1.02 and BIOMASS at 1.01.
    ''' </summary>
    Private KWHPerM2_SMOKELESSField As Double
    Public Property KWHPerM2_SMOKELESS() As Double
        Get
            Return Me.KWHPerM2_SMOKELESSField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_SMOKELESSField = value
        End Set
    End Property

    Private KWHPerM2_DUELFUELField As Double
    Public Property KWHPerM2_DUELFUEL() As Double
        Get
            Return Me.KWHPerM2_DUELFUELField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_DUELFUELField = value
        End Set
    End Property

    Private KWHPerM2_BIOMASSField As Double
    Public Property KWHPerM2_BIOMASS() As Double
        Get
            Return Me.KWHPerM2_BIOMASSField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_BIOMASSField = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only figure scaled by the caller's fPowerFactorCorrection. With 20 here and a
    ''' correction of 1.1, the primary sum gains 20 × 3.07 × 1.1 = 67.54.
    ''' </summary>
    Private KWHPerM2_SUPELECField As Double
    Public Property KWHPerM2_SUPELEC() As Double
        Get
            Return Me.KWHPerM2_SUPELECField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_SUPELECField = value
        End Set
    End Property

    ''' <summary>
    ''' Waste heat counts at 1.34 in the primary sum, so 10 adds 13.4.
    ''' </summary>
    Private KWHPerM2_WASTEHEATField As Double
    Public Property KWHPerM2_WASTEHEAT() As Double
        Get
            Return Me.KWHPerM2_WASTEHEATField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_WASTEHEATField = value
        End Set
    End Property

    ''' <summary>
    ''' Its primary weight is not a fixed number but is read from
    ''' DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR. With 50 here and a factor of 1.5 it adds 75; with
    ''' the default factor of zero it adds nothing.
    ''' </summary>
    Private KWHPerM2_DISTRICT_HEATINGField As Double
    Public Property KWHPerM2_DISTRICT_HEATING() As Double
        Get
            Return Me.KWHPerM2_DISTRICT_HEATINGField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_DISTRICT_HEATINGField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class assigns the factor, so a caller has to set it before SetPrimaryEnergy
    ''' for district heating to count at all.
    ''' </summary>
    Private DISTRICT_HEATING_PRIMARY_ENERGY_FACTORField As Double
    Public Property DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR() As Double
        Get
            Return Me.DISTRICT_HEATING_PRIMARY_ENERGY_FACTORField
        End Get
        Set(ByVal value As Double)
            Me.DISTRICT_HEATING_PRIMARY_ENERGY_FACTORField = value
        End Set
    End Property

    ''' <summary>
    ''' DISP, PVS, WIND and SES are only carried through Clone, the text record and the XML.
    ''' Changing them moves no derived value in this class.
    ''' </summary>
    Private KWHPerM2_DISPField As Double
    Public Property KWHPerM2_DISP() As Double
        Get
            Return Me.KWHPerM2_DISPField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_DISPField = value
        End Set
    End Property

    Private KWHPerM2_PVSField As Double
    Public Property KWHPerM2_PVS() As Double
        Get
            Return Me.KWHPerM2_PVSField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_PVSField = value
        End Set
    End Property

    Private KWHPerM2_WINDField As Double
    Public Property KWHPerM2_WIND() As Double
        Get
            Return Me.KWHPerM2_WINDField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_WINDField = value
        End Set
    End Property

    ''' <summary>
    ''' CHP is read in three ways. SetPrimaryEnergy subtracts it at 3.07, the text record subtracts
    ''' it from KWHPerM2_CONSUM_ALL, and the XML stores it as given. A change to its meaning has to
    ''' be checked against all three.
    ''' </summary>
    Private KWHPerM2_CHPField As Double
    Public Property KWHPerM2_CHP() As Double
        Get
            Return Me.KWHPerM2_CHPField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_CHPField = value
        End Set
    End Property

    Private KWHPerM2_SESField As Double
    Public Property KWHPerM2_SES() As Double
        Get
            Return Me.KWHPerM2_SESField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_SESField = value
        End Set
    End Property

    Private KWHPerM2_HEAT_PUMPField As Double
    Public Property KWHPerM2_HEAT_PUMP() As Double
        Get
            Return Me.KWHPerM2_HEAT_PUMPField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_HEAT_PUMPField = value
        End Set
    End Property

    ''' <summary>
    ''' ACT_AREA is the one text value among these properties and starts as Nothing. WriteOutData
    ''' writes it verbatim, while Serialise passes the String to the wrapper.
    ''' </summary>
    Private ACT_AREAField As String
    Public Property ACT_AREA() As String
        Get
            Return Me.ACT_AREAField
        End Get
        Set(ByVal value As String)
            Me.ACT_AREAField = value
        End Set
    End Property

    ''' <summary>
    ''' BuildingType starts at the enum member whose value is zero. Only Clone and Serialise read
    ''' it.
    ''' </summary>
    Private BuildingTypeField As BuildFileType

    Public Property BuildingType() As BuildFileType
        Get
            Return Me.BuildingTypeField
        End Get
        Set(ByVal value As BuildFileType)
            Me.BuildingTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' The demand figures are written to two decimals and serialised raw. Nothing in this class
    ''' derives them from the per-fuel values, so the caller has to keep them consistent.
    ''' </summary>
    Private KWHPerM2_HEAT_DEMANDField As Double
    Public Property KWHPerM2_HEAT_DEMAND() As Double
        Get
            Return Me.KWHPerM2_HEAT_DEMANDField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_HEAT_DEMANDField = value
        End Set
    End Property

    Private KWHPerM2_COOL_DEMANDField As Double
    Public Property KWHPerM2_COOL_DEMAND() As Double
        Get
            Return Me.KWHPerM2_COOL_DEMANDField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_COOL_DEMANDField = value
        End Set
    End Property

    Private KWHPerM2_DEMAND_ALLField As Double
    Public Property KWHPerM2_DEMAND_ALL() As Double
        Get
            Return Me.KWHPerM2_DEMAND_ALLField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_DEMAND_ALLField = value
        End Set
    End Property

    ''' <summary>
    ''' This is stored gross of CHP. WriteOutData writes it minus KWHPerM2_CHP, while Clone and
    ''' Serialise keep the gross figure, so a copy made by Clone still holds the gross value and
    ''' each WriteOutData call subtracts CHP once from it.
    ''' </summary>
    Private KWHPerM2_CONSUM_ALLField As Double
    Public Property KWHPerM2_CONSUM_ALL() As Double
        Get
            Return Me.KWHPerM2_CONSUM_ALLField
        End Get
        Set(ByVal value As Double)
            Me.KWHPerM2_CONSUM_ALLField = value
        End Set
    End Property

    ''' <summary>
    ''' KGPerM2_CO2 is only stored and reported. SetPrimaryEnergy does not touch it.
    ''' </summary>
    Private KGPerM2_CO2Field As Double
    Public Property KGPerM2_CO2() As Double
        Get
            Return Me.KGPerM2_CO2Field
        End Get
        Set(ByVal value As Double)
            Me.KGPerM2_CO2Field = value
        End Set
    End Property

    ''' <summary>
    ''' This holds whatever was assigned last. SetPrimaryEnergy overwrites it outright, and a direct
    ''' assignment made afterwards lasts until SetPrimaryEnergy runs again.
    ''' </summary>
    Private PRIM_KWHperM2Field As Double
    Public Property PRIM_KWHperM2() As Double
        Get
            Return Me.PRIM_KWHperM2Field
        End Get
        Set(ByVal value As Double)
            Me.PRIM_KWHperM2Field = value
        End Set
    End Property


    ''' <summary>
    ''' This overwrites PRIM_KWHperM2 from the current fuel values. It must run after those values
    ''' are set and before WriteOutData or Serialise, because both only read the stored result.
    ''' </summary>
    Public Sub SetPrimaryEnergy(ByVal fPowerFactorCorrection As Single)
        ' Each fuel's kWh/m2 is weighted by a fixed factor and the results are summed. Only
        ' supplied electricity is scaled by fPowerFactorCorrection, and district heating uses its
        ' own stored factor. CHP output is subtracted at 3.07 without the correction. DISP, PVS,
        ' WIND, SES and HEAT_PUMP do not enter the sum. For example, 100 of natural gas and 20 of
        ' supplied electricity with a correction of 1 give 100 × 1.22 + 20 × 3.07 = 183.4. Adding
        ' 10 of CHP lowers that to 183.4 − 30.7 = 152.7.
        PRIM_KWHperM2 = KWHPerM2_NATGAS * 1.22 + KWHPerM2_LPG * 1.09 + KWHPerM2_BIOGAS * 1.1 + KWHPerM2_OIL * 1.1 + KWHPerM2_COAL * 1 + KWHPerM2_ANTHRACITE * 1 + KWHPerM2_SMOKELESS * 1.21 + KWHPerM2_DUELFUEL * 1.02 + KWHPerM2_BIOMASS * 1.01 + KWHPerM2_WASTEHEAT * 1.34 + KWHPerM2_SUPELEC * 3.07 * fPowerFactorCorrection + KWHPerM2_DISTRICT_HEATING * DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR - KWHPerM2_CHP * 3.07

        ' A large CHP deduction can push the total below zero, so it is clamped and the stored
        ' primary energy is never negative.
        If PRIM_KWHperM2 < 0 Then
            ' With 10 of natural gas and 20 of CHP, the sum is 12.2 − 61.4 = −49.2, which becomes
            ' zero here.
            PRIM_KWHperM2 = 0.0#
        End If
    End Sub

    ''' <summary>
    ''' Writes one BUILDING-DATA record as "KEY = value" lines in a fixed order, ending with the "
    ''' .." line. DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR and BuildingType are not written here; they
    ''' go only to XML. The caller owns the writer, and this routine neither flushes nor closes it.
    ''' </summary>
    Public Sub WriteOutData(ByVal oWrite As System.IO.StreamWriter)

        ' s holds one line at a time and is replaced before each WriteLine, so the order of these
        ' pairs is the order of the output.
        Dim s As String

        ' The header line names the record in quotes and then gives its type keyword. The
        ' CHECK2-DHW record uses the same form.
        s = """BUILDING_DATA"" = BUILDING-DATA"
        oWrite.WriteLine(s)
        ' ANALYSIS follows straight after the header. The keys in the lines that follow use
        ' hyphens and slashes, unlike the property names, and keep a fixed order.
        s = "ANALYSIS = " & ANALYSISToString(ANALYSIS)
        oWrite.WriteLine(s)
        ' CInt rounds to the nearest whole number and sends halves to the even neighbour, so 120.5
        ' is written as 120 and 121.5 as 122. A value beyond the Integer range raises an
        ' OverflowException.
        s = "AREA = " & CInt(AREA)
        oWrite.WriteLine(s)
        ' This uses the same rounding as AREA: 0.5 becomes 0 and 1.5 becomes 2.
        s = "AREA-EXT = " & CInt(AREA_EXT)
        oWrite.WriteLine(s)
        ' The weather line takes whatever text WeatherFileEnumToBRUKLString returns for the stored
        ' enum.
        s = "WEATHER = " & WeatherFileEnumToBRUKLString(WEATHER)
        oWrite.WriteLine(s)
        ' Format uses the current culture, so the decimal separator in these "0.00" values follows
        ' the machine's regional settings.
        s = "Q50-INF = " & Format(CDbl(Q50_INF), "0.00")
        oWrite.WriteLine(s)
        s = "BUILDING-W/K = " & Format(CDbl(BUILDING_WPerK), "0.00")
        oWrite.WriteLine(s)
        s = "BUILDING-W/M2K = " & Format(CDbl(BUILDING_WPerM2K), "0.00")
        oWrite.WriteLine(s)
        s = "BUILDING-ALPHA = " & Format(CDbl(BUILDING_ALPHA), "0.00")
        oWrite.WriteLine(s)

        ' From here each energy figure uses the same two-decimal pattern. The "0.00" pattern has
        ' no thousands separator, so 12345.6 is written as 12345.60.
        s = "KWH/M2-HEAT = " & Format(CDbl(KWHPerM2_HEAT), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-COOL = " & Format(CDbl(KWHPerM2_COOL), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-AUX = " & Format(CDbl(KWHPerM2_AUX), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-LIGHT = " & Format(CDbl(KWHPerM2_LIGHT), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-DHW = " & Format(CDbl(KWHPerM2_DHW), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-EQUP = " & Format(CDbl(KWHPerM2_EQUP), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-NATGAS = " & Format(CDbl(KWHPerM2_NATGAS), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-LPG = " & Format(CDbl(KWHPerM2_LPG), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-BIOGAS = " & Format(CDbl(KWHPerM2_BIOGAS), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-OIL = " & Format(CDbl(KWHPerM2_OIL), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-COAL = " & Format(CDbl(KWHPerM2_COAL), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-ANTHRACITE = " & Format(CDbl(KWHPerM2_ANTHRACITE), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-SMOKELESS = " & Format(CDbl(KWHPerM2_SMOKELESS), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-DUELFUEL = " & Format(CDbl(KWHPerM2_DUELFUEL), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-BIOMASS = " & Format(CDbl(KWHPerM2_BIOMASS), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-SUPELEC = " & Format(CDbl(KWHPerM2_SUPELEC), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-WASTEHEAT = " & Format(CDbl(KWHPerM2_WASTEHEAT), "0.00")
        oWrite.WriteLine(s)
        ' Only the district-heating amount appears in the text, not the factor that weighted it,
        ' so PRIM-KWH/M2 below cannot be recomputed from this record alone.
        s = "KWH/M2-DISTRICT-HEATING = " & Format(CDbl(KWHPerM2_DISTRICT_HEATING), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-DISP = " & Format(CDbl(KWHPerM2_DISP), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-PVS = " & Format(CDbl(KWHPerM2_PVS), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-WIND = " & Format(CDbl(KWHPerM2_WIND), "0.00")
        oWrite.WriteLine(s)
        ' CHP is written as stored, even though it is also subtracted inside the CONSUM-ALL line
        ' and was subtracted in PRIM-KWH/M2.
        s = "KWH/M2-CHP = " & Format(CDbl(KWHPerM2_CHP), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-SES = " & Format(CDbl(KWHPerM2_SES), "0.00")
        oWrite.WriteLine(s)

        s = "KWH/M2-HEAT-PUMP = " & Format(CDbl(KWHPerM2_HEAT_PUMP), "0.00")
        oWrite.WriteLine(s)

        ' ACT_AREA is written as it stands, with no number formatting. A Nothing value leaves the
        ' line ending after the equals sign.
        s = "ACT-AREA = " & ACT_AREA
        oWrite.WriteLine(s)

        s = "KWH/M2-HEAT-DEMAND = " & Format(CDbl(KWHPerM2_HEAT_DEMAND), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-COOL-DEMAND = " & Format(CDbl(KWHPerM2_COOL_DEMAND), "0.00")
        oWrite.WriteLine(s)
        s = "KWH/M2-DEMAND-ALL = " & Format(CDbl(KWHPerM2_DEMAND_ALL), "0.00")
        oWrite.WriteLine(s)
        ' The text record reports consumption net of CHP, while Serialise stores
        ' KWHPerM2_CONSUM_ALL unadjusted. With 150 in total and 10 of CHP, this line shows 140.00.
        s = "KWH/M2-CONSUM-ALL = " & Format(KWHPerM2_CONSUM_ALL - KWHPerM2_CHP, "0.00")
        oWrite.WriteLine(s)

        s = "KG/M2-CO2 = " & Format(CDbl(KGPerM2_CO2), "0.00")
        oWrite.WriteLine(s)

        ' This prints the stored value, which is zero on a fresh instance until SetPrimaryEnergy
        ' or the setter changes it.
        s = "PRIM-KWH/M2 = " & Format(CDbl(PRIM_KWHperM2), "0.00")
        oWrite.WriteLine(s)

        ' This line marks the end of the record, so it must stay the last line written.
        s = " .."

        ' The terminator keeps its leading space.
        oWrite.WriteLine(s)
    End Sub

    ''' <summary>
    ''' Writes every property under a key matching its name, including the two that the text record
    ''' omits. KWHPerM2_CONSUM_ALL goes out without the CHP deduction that WriteOutData applies.
    ''' </summary>
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        ' Serialise reads the backing fields directly rather than the properties, which gives the
        ' same values because every getter just returns its field. Enums go through SerialiseEnum
        ' and everything else through the Serialise overloads, in the same order Clone uses.
        node.SerialiseEnum("ANALYSIS", Me.ANALYSISField)
        node.Serialise("AREA", Me.AREAField)
        node.Serialise("AREA_EXT", Me.AREA_EXTField)
        node.SerialiseEnum("WEATHER", Me.WEATHERField)
        node.Serialise("Q50_INF", Me.Q50_INFField)
        node.Serialise("BUILDING_WPerK", Me.BUILDING_WPerKField)
        node.Serialise("BUILDING_WPerM2K", Me.BUILDING_WPerM2KField)
        node.Serialise("BUILDING_ALPHA", Me.BUILDING_ALPHAField)
        node.Serialise("KWHPerM2_HEAT", Me.KWHPerM2_HEATField)
        node.Serialise("KWHPerM2_COOL", Me.KWHPerM2_COOLField)
        node.Serialise("KWHPerM2_AUX", Me.KWHPerM2_AUXField)
        node.Serialise("KWHPerM2_LIGHT", Me.KWHPerM2_LIGHTField)
        node.Serialise("KWHPerM2_DHW", Me.KWHPerM2_DHWField)
        node.Serialise("KWHPerM2_EQUP", Me.KWHPerM2_EQUPField)
        node.Serialise("KWHPerM2_NATGAS", Me.KWHPerM2_NATGASField)
        node.Serialise("KWHPerM2_LPG", Me.KWHPerM2_LPGField)
        node.Serialise("KWHPerM2_BIOGAS", Me.KWHPerM2_BIOGASField)
        node.Serialise("KWHPerM2_OIL", Me.KWHPerM2_OILField)
        node.Serialise("KWHPerM2_COAL", Me.KWHPerM2_COALField)
        node.Serialise("KWHPerM2_ANTHRACITE", Me.KWHPerM2_ANTHRACITEField)
        node.Serialise("KWHPerM2_SMOKELESS", Me.KWHPerM2_SMOKELESSField)
        node.Serialise("KWHPerM2_DUELFUEL", Me.KWHPerM2_DUELFUELField)
        node.Serialise("KWHPerM2_BIOMASS", Me.KWHPerM2_BIOMASSField)
        node.Serialise("KWHPerM2_SUPELEC", Me.KWHPerM2_SUPELECField)
        node.Serialise("KWHPerM2_WASTEHEAT", Me.KWHPerM2_WASTEHEATField)
        node.Serialise("KWHPerM2_DISTRICT_HEATING", Me.KWHPerM2_DISTRICT_HEATINGField)
        ' Here the factor is stored beside the district-heating amount, which the text record does
        ' not do.
        node.Serialise("DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR", Me.DISTRICT_HEATING_PRIMARY_ENERGY_FACTORField)
        node.Serialise("KWHPerM2_DISP", Me.KWHPerM2_DISPField)
        node.Serialise("KWHPerM2_PVS", Me.KWHPerM2_PVSField)
        node.Serialise("KWHPerM2_WIND", Me.KWHPerM2_WINDField)
        ' The XML holds CHP and CONSUM_ALL separately and has no net consumption figure.
        node.Serialise("KWHPerM2_CHP", Me.KWHPerM2_CHPField)
        node.Serialise("KWHPerM2_SES", Me.KWHPerM2_SESField)
        node.Serialise("KWHPerM2_HEAT_PUMP", Me.KWHPerM2_HEAT_PUMPField)
        node.Serialise("ACT_AREA", Me.ACT_AREAField)
        node.Serialise("KWHPerM2_HEAT_DEMAND", Me.KWHPerM2_HEAT_DEMANDField)
        node.Serialise("KWHPerM2_COOL_DEMAND", Me.KWHPerM2_COOL_DEMANDField)
        node.Serialise("KWHPerM2_DEMAND_ALL", Me.KWHPerM2_DEMAND_ALLField)
        node.Serialise("KWHPerM2_CONSUM_ALL", Me.KWHPerM2_CONSUM_ALLField)
        node.Serialise("KGPerM2_CO2", Me.KGPerM2_CO2Field)
        ' SetPrimaryEnergy cannot leave this negative because of its clamp, but a direct
        ' assignment can still store a negative value, and it is written as it stands.
        node.Serialise("PRIM_KWHperM2", Me.PRIM_KWHperM2Field)
        ' BuildingType closes the node, matching its last place in Clone.
        node.SerialiseEnum("BuildingType", Me.BuildingTypeField)
    End Sub
End Class
