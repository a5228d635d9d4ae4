' Holds one building's energy and carbon results, mostly as per-square-metre figures, and passes
' them on in three ways. Clone copies every property into an instance the caller supplies.
' WriteOutData prints them as a block of KEY = value lines. Serialise writes them through the
' TPDx2021 XML wrapper. The three read the same properties but not in the same way: the text block
' rounds the two areas to whole numbers, gives other numbers two decimals, subtracts CHP from the
' consumption total and leaves out the district heating factor and building type, while the XML
' path writes all of them unchanged.
Imports System.IO

''' <summary>
''' Plain property bag with no validation, so any value set here, including negatives or zero areas,
''' reaches the text and XML output unchanged.
''' </summary>
Public Class BRUKL_BUILDING_DATA
    Implements TPDx2021.IXmlSerialise

    Public Property ANALYSIS As EPCAnalysis
    ''' <summary>
    ''' Kept as a Double, but the text output rounds it to a whole number; the XML output keeps the
    ''' full value.
    ''' </summary>
    Public Property AREA As Double '  BUILDING AREA
    Public Property AREA_EXT As Double ' BUILDING Exposed AREA
    Public Property WEATHER As WeatherFile
    Public Property Q50_INF As Double
    Public Property BUILDING_WPerK As Double ' Total Heat Loss Coefficient (HLC - Btg / K)
    Public Property BUILDING_WPerM2K As Double ' Heat Loss Parameter (HLP or U)
    Public Property BUILDING_ALPHA As Double
    Public Property KWHPerM2_HEAT As Double
    Public Property KWHPerM2_COOL As Double
    Public Property KWHPerM2_AUX As Double
    Public Property KWHPerM2_LIGHT As Double
    Public Property KWHPerM2_DHW As Double
    Public Property KWHPerM2_EQUP As Double
    Public Property KWHPerM2_NATGAS As Double
    Public Property KWHPerM2_LPG As Double
    Public Property KWHPerM2_BIOGAS As Double
    Public Property KWHPerM2_OIL As Double
    Public Property KWHPerM2_COAL As Double
    Public Property KWHPerM2_ANTHRACITE As Double
    Public Property KWHPerM2_SMOKELESS As Double
    Public Property KWHPerM2_DualFUEL As Double
    Public Property KWHPerM2_BIOMASS As Double
    Public Property KWHPerM2_SUPELEC As Double
    Public Property KWHPerM2_WASTEHEAT As Double
    Public Property KWHPerM2_DISTRICT_HEATING As Double
    ''' <summary>
    ''' Copied by Clone and written to XML, but not part of the text block produced by WriteOutData.
    ''' </summary>
    Public Property DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR As Double
    Public Property KWHPerM2_DISP As Double
    Public Property KWHPerM2_PVS As Double
    Public Property KWHPerM2_WIND As Double
    Public Property KWHPerM2_CHP As Double
    Public Property KWHPerM2_SES As Double
    Public Property KWHPerM2_HEAT_PUMP As Double
    ''' <summary>
    ''' Free text that WriteOutData writes as it stands; if it is Nothing, VB string concatenation
    ''' treats it as empty, so the line becomes "ACT-AREA = " with no value.
    ''' </summary>
    Public Property ACT_AREA As String
    ''' <summary>
    ''' Copied and written to XML, but not printed by WriteOutData.
    ''' </summary>
    Public Property BuildingType As BuildFileType
    Public Property KWHPerM2_HEAT_DEMAND As Double
    Public Property KWHPerM2_COOL_DEMAND As Double
    Public Property KWHPerM2_DEMAND_ALL As Double
    Public Property KWHPerM2_CONSUM_ALL As Double
    Public Property KGPerM2_CO2 As Double
    Public Property PRIM_KWHperM2 As Double
    ''' <summary>
    ''' Copies all 41 properties onto the target instance passed in, field by field, rather than
    ''' creating a new object. The caller must supply a non-null instance. Any property added to the
    ''' class must also be added here, or copies will silently keep the target's old value.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_BUILDING_DATA As BRUKL_BUILDING_DATA)
        newBRUKL_BUILDING_DATA.ANALYSIS = Me.ANALYSIS
        newBRUKL_BUILDING_DATA.AREA = Me.AREA
        newBRUKL_BUILDING_DATA.AREA_EXT = Me.AREA_EXT
        newBRUKL_BUILDING_DATA.WEATHER = Me.WEATHER
        newBRUKL_BUILDING_DATA.Q50_INF = Me.Q50_INF
        newBRUKL_BUILDING_DATA.BUILDING_WPerK = Me.BUILDING_WPerK
        newBRUKL_BUILDING_DATA.BUILDING_WPerM2K = Me.BUILDING_WPerM2K
        newBRUKL_BUILDING_DATA.BUILDING_ALPHA = Me.BUILDING_ALPHA
        newBRUKL_BUILDING_DATA.KWHPerM2_HEAT = Me.KWHPerM2_HEAT
        newBRUKL_BUILDING_DATA.KWHPerM2_COOL = Me.KWHPerM2_COOL
        newBRUKL_BUILDING_DATA.KWHPerM2_AUX = Me.KWHPerM2_AUX
        newBRUKL_BUILDING_DATA.KWHPerM2_LIGHT = Me.KWHPerM2_LIGHT
        newBRUKL_BUILDING_DATA.KWHPerM2_DHW = Me.KWHPerM2_DHW
        newBRUKL_BUILDING_DATA.KWHPerM2_EQUP = Me.KWHPerM2_EQUP
        newBRUKL_BUILDING_DATA.KWHPerM2_NATGAS = Me.KWHPerM2_NATGAS
        newBRUKL_BUILDING_DATA.KWHPerM2_LPG = Me.KWHPerM2_LPG
        newBRUKL_BUILDING_DATA.KWHPerM2_BIOGAS = Me.KWHPerM2_BIOGAS
        newBRUKL_BUILDING_DATA.KWHPerM2_OIL = Me.KWHPerM2_OIL
        newBRUKL_BUILDING_DATA.KWHPerM2_COAL = Me.KWHPerM2_COAL
        newBRUKL_BUILDING_DATA.KWHPerM2_ANTHRACITE = Me.KWHPerM2_ANTHRACITE
        newBRUKL_BUILDING_DATA.KWHPerM2_SMOKELESS = Me.KWHPerM2_SMOKELESS
        newBRUKL_BUILDING_DATA.KWHPerM2_DualFUEL = Me.KWHPerM2_DualFUEL
        newBRUKL_BUILDING_DATA.KWHPerM2_BIOMASS = Me.KWHPerM2_BIOMASS
        newBRUKL_BUILDING_DATA.KWHPerM2_SUPELEC = Me.KWHPerM2_SUPELEC
        newBRUKL_BUILDING_DATA.KWHPerM2_WASTEHEAT = Me.KWHPerM2_WASTEHEAT
        newBRUKL_BUILDING_DATA.KWHPerM2_DISTRICT_HEATING = Me.KWHPerM2_DISTRICT_HEATING
        newBRUKL_BUILDING_DATA.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR = Me.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR
        newBRUKL_BUILDING_DATA.KWHPerM2_DISP = Me.KWHPerM2_DISP
        newBRUKL_BUILDING_DATA.KWHPerM2_PVS = Me.KWHPerM2_PVS
        newBRUKL_BUILDING_DATA.KWHPerM2_WIND = Me.KWHPerM2_WIND
        newBRUKL_BUILDING_DATA.KWHPerM2_CHP = Me.KWHPerM2_CHP
        newBRUKL_BUILDING_DATA.KWHPerM2_SES = Me.KWHPerM2_SES
        newBRUKL_BUILDING_DATA.KWHPerM2_HEAT_PUMP = Me.KWHPerM2_HEAT_PUMP
        newBRUKL_BUILDING_DATA.ACT_AREA = Me.ACT_AREA
        newBRUKL_BUILDING_DATA.KWHPerM2_HEAT_DEMAND = Me.KWHPerM2_HEAT_DEMAND
        newBRUKL_BUILDING_DATA.KWHPerM2_COOL_DEMAND = Me.KWHPerM2_COOL_DEMAND
        newBRUKL_BUILDING_DATA.KWHPerM2_DEMAND_ALL = Me.KWHPerM2_DEMAND_ALL
        newBRUKL_BUILDING_DATA.KWHPerM2_CONSUM_ALL = Me.KWHPerM2_CONSUM_ALL
        newBRUKL_BUILDING_DATA.KGPerM2_CO2 = Me.KGPerM2_CO2
        newBRUKL_BUILDING_DATA.PRIM_KWHperM2 = Me.PRIM_KWHperM2
        newBRUKL_BUILDING_DATA.BuildingType = Me.BuildingType
    End Sub

    ''' <summary>
    ''' Writes the block in a fixed order: a quoted header line, one KEY = value line per printed
    ''' property, then a closing " .." line. The caller owns the writer and must open it beforehand
    ''' and close it afterwards. Keys use hyphens where the properties use underscores and "/" where
    ''' they use "Per", so each key is spelled out explicitly rather than derived from the property
    ''' name.
    ''' </summary>
    Public Sub WriteOutData(ByVal oWrite As System.IO.StreamWriter)
        Dim sWRITE As String

        ' Produces the header line "BUILDING_DATA" = BUILDING-DATA, with the name in literal
        ' double quotes; the doubled quote inside a VB string yields one quote character.
        sWRITE = """" & "BUILDING_DATA" & """" & " = " & "BUILDING-DATA"
        oWrite.WriteLine(sWRITE)

        sWRITE = "ANALYSIS = " & ANALYSISToString(Me.ANALYSIS)
        oWrite.WriteLine(sWRITE)
        ' CInt rounds to the nearest integer, with halves going to the even neighbour: 120.5
        ' becomes 120, while 121.5 becomes 122. AREA-EXT on the next line is rounded the same way.
        sWRITE = "AREA = " & CInt(Me.AREA)
        oWrite.WriteLine(sWRITE)
        sWRITE = "AREA-EXT = " & CInt(Me.AREA_EXT)
        oWrite.WriteLine(sWRITE)


        ' Unlike the other values, the weather text comes from the enum's ToBRUKLString conversion
        ' rather than from Format.
        sWRITE = "WEATHER = " & Me.WEATHER.ToBRUKLString()
        oWrite.WriteLine(sWRITE)
        ' The "0.00" pattern always gives two decimals, for example 3.456 becomes "3.46" and 7
        ' becomes "7.00". Format follows the current culture, so the decimal separator may be a
        ' comma on some systems.
        sWRITE = "Q50-INF = " & Format(Me.Q50_INF, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "BUILDING-W/K = " & Format(Me.BUILDING_WPerK, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "BUILDING-W/M2K = " & Format(Me.BUILDING_WPerM2K, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "BUILDING-ALPHA = " & Format(Me.BUILDING_ALPHA, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-HEAT = " & Format(Me.KWHPerM2_HEAT, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-COOL = " & Format(Me.KWHPerM2_COOL, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-AUX = " & Format(Me.KWHPerM2_AUX, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-LIGHT = " & Format(Me.KWHPerM2_LIGHT, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-DHW = " & Format(Me.KWHPerM2_DHW, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-EQUP = " & Format(Me.KWHPerM2_EQUP, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-NATGAS = " & Format(Me.KWHPerM2_NATGAS, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-LPG = " & Format(Me.KWHPerM2_LPG, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-BIOGAS = " & Format(Me.KWHPerM2_BIOGAS, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-OIL = " & Format(Me.KWHPerM2_OIL, "0.00")
        oWrite.WriteLine(sWRITE)

        sWRITE = "KWH/M2-COAL = " & Format(Me.KWHPerM2_COAL, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-ANTHRACITE = " & Format(Me.KWHPerM2_ANTHRACITE, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-SMOKELESS = " & Format(Me.KWHPerM2_SMOKELESS, "0.00")
        oWrite.WriteLine(sWRITE)

        ' The key is written exactly as "KWH/M2-DUELFUEL", which differs from the property name,
        ' so any reader of this block has to match this exact spelling.
        sWRITE = "KWH/M2-DUELFUEL = " & Format(Me.KWHPerM2_DualFUEL, "0.00")
        oWrite.WriteLine(sWRITE)


        sWRITE = "KWH/M2-BIOMASS = " & Format(Me.KWHPerM2_BIOMASS, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-SUPELEC = " & Format(Me.KWHPerM2_SUPELEC, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-WASTEHEAT = " & Format(Me.KWHPerM2_WASTEHEAT, "0.00")
        oWrite.WriteLine(sWRITE)
        ' The district heating primary energy factor that goes with this figure is not written
        ' here; only the kWh per square metre value appears in the text block.
        sWRITE = "KWH/M2-DISTRICT-HEATING = " & Format(Me.KWHPerM2_DISTRICT_HEATING, "0.00")
        oWrite.WriteLine(sWRITE)

        sWRITE = "KWH/M2-DISP = " & Format(Me.KWHPerM2_DISP, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-PVS = " & Format(Me.KWHPerM2_PVS, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-WIND = " & Format(Me.KWHPerM2_WIND, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-CHP = " & Format(Me.KWHPerM2_CHP, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-SES = " & Format(Me.KWHPerM2_SES, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-HEAT-PUMP = " & Format(Me.KWHPerM2_HEAT_PUMP, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "ACT-AREA = " & Me.ACT_AREA
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-HEAT-DEMAND = " & Format(Me.KWHPerM2_HEAT_DEMAND, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-COOL-DEMAND = " & Format(Me.KWHPerM2_COOL_DEMAND, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KWH/M2-DEMAND-ALL = " & Format(Me.KWHPerM2_DEMAND_ALL, "0.00")
        oWrite.WriteLine(sWRITE)

        ' The printed total is consumption minus the CHP figure, not the stored value: CONSUM_ALL
        ' 150.00 with CHP 20.00 prints as "130.00". The stored property and the XML output keep
        ' the unreduced 150.
        sWRITE = "KWH/M2-CONSUM-ALL = " & Format(Me.KWHPerM2_CONSUM_ALL - Me.KWHPerM2_CHP, "0.00")
        oWrite.WriteLine(sWRITE)
        sWRITE = "KG/M2-CO2 = " & Format(Me.KGPerM2_CO2, "0.00")
        oWrite.WriteLine(sWRITE)


        sWRITE = "PRIM-KWH/M2 = " & Format(Me.PRIM_KWHperM2, "0.00")
        oWrite.WriteLine(sWRITE)
        ' The line holding only " .." marks the end of this building-data block in the text
        ' output.
        sWRITE = " .."
        oWrite.WriteLine(sWRITE)
    End Sub


    ''' <summary>
    ''' Writes every property under a name identical to its property name, in the same order as
    ''' Clone. Nothing is rounded or adjusted here, so the XML consumption total still includes CHP,
    ''' unlike the text block.
    ''' </summary>
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        ' Enum-typed properties (ANALYSIS, WEATHER and BuildingType) go through SerialiseEnum; the
        ' numeric and string properties use Serialise.
        node.SerialiseEnum("ANALYSIS", Me.ANALYSIS)
        node.Serialise("AREA", Me.AREA)
        node.Serialise("AREA_EXT", Me.AREA_EXT)
        node.SerialiseEnum("WEATHER", Me.WEATHER)
        node.Serialise("Q50_INF", Me.Q50_INF)
        node.Serialise("BUILDING_WPerK", Me.BUILDING_WPerK)
        node.Serialise("BUILDING_WPerM2K", Me.BUILDING_WPerM2K)
        node.Serialise("BUILDING_ALPHA", Me.BUILDING_ALPHA)
        node.Serialise("KWHPerM2_HEAT", Me.KWHPerM2_HEAT)
        node.Serialise("KWHPerM2_COOL", Me.KWHPerM2_COOL)
        node.Serialise("KWHPerM2_AUX", Me.KWHPerM2_AUX)
        node.Serialise("KWHPerM2_LIGHT", Me.KWHPerM2_LIGHT)
        node.Serialise("KWHPerM2_DHW", Me.KWHPerM2_DHW)
        node.Serialise("KWHPerM2_EQUP", Me.KWHPerM2_EQUP)
        node.Serialise("KWHPerM2_NATGAS", Me.KWHPerM2_NATGAS)
        node.Serialise("KWHPerM2_LPG", Me.KWHPerM2_LPG)
        node.Serialise("KWHPerM2_BIOGAS", Me.KWHPerM2_BIOGAS)
        node.Serialise("KWHPerM2_OIL", Me.KWHPerM2_OIL)
        node.Serialise("KWHPerM2_COAL", Me.KWHPerM2_COAL)
        node.Serialise("KWHPerM2_ANTHRACITE", Me.KWHPerM2_ANTHRACITE)
        node.Serialise("KWHPerM2_SMOKELESS", Me.KWHPerM2_SMOKELESS)
        node.Serialise("KWHPerM2_DualFUEL", Me.KWHPerM2_DualFUEL)
        node.Serialise("KWHPerM2_BIOMASS", Me.KWHPerM2_BIOMASS)
        node.Serialise("KWHPerM2_SUPELEC", Me.KWHPerM2_SUPELEC)
        node.Serialise("KWHPerM2_WASTEHEAT", Me.KWHPerM2_WASTEHEAT)
        node.Serialise("KWHPerM2_DISTRICT_HEATING", Me.KWHPerM2_DISTRICT_HEATING)
        ' Written here even though WriteOutData omits it, so the XML is the only output that keeps
        ' this factor.
        node.Serialise("DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR", Me.DISTRICT_HEATING_PRIMARY_ENERGY_FACTOR)
        node.Serialise("KWHPerM2_DISP", Me.KWHPerM2_DISP)
        node.Serialise("KWHPerM2_PVS", Me.KWHPerM2_PVS)
        node.Serialise("KWHPerM2_WIND", Me.KWHPerM2_WIND)
        node.Serialise("KWHPerM2_CHP", Me.KWHPerM2_CHP)
        node.Serialise("KWHPerM2_SES", Me.KWHPerM2_SES)
        node.Serialise("KWHPerM2_HEAT_PUMP", Me.KWHPerM2_HEAT_PUMP)
        node.Serialise("ACT_AREA", Me.ACT_AREA)
        node.Serialise("KWHPerM2_HEAT_DEMAND", Me.KWHPerM2_HEAT_DEMAND)
        node.Serialise("KWHPerM2_COOL_DEMAND", Me.KWHPerM2_COOL_DEMAND)
        node.Serialise("KWHPerM2_DEMAND_ALL", Me.KWHPerM2_DEMAND_ALL)
        node.Serialise("KWHPerM2_CONSUM_ALL", Me.KWHPerM2_CONSUM_ALL)
        node.Serialise("KGPerM2_CO2", Me.KGPerM2_CO2)
        node.Serialise("PRIM_KWHperM2", Me.PRIM_KWHperM2)
        ' BuildingType is written last, matching its position in Clone rather than its declaration
        ' order among the properties.
        node.SerialiseEnum("BuildingType", Me.BuildingType)

    End Sub
End Class
