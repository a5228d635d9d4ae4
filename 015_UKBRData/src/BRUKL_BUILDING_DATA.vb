' Holds one building's summary results as flat properties and emits them in two forms:
' WriteOutData appends a text block of KEY = value lines to an open StreamWriter, and Serialise
' passes the stored values to an XmlWrapper. AREA_EXT and Q50_INF are text-facing properties over
' Double fields, so both outputs see numbers. WriteOutData calls SetPrimaryEnergy before writing
' PRIM-KWH/M2, so writing also recomputes and stores the primary energy total. Serialise therefore
' only sees a current total if one of those two ran after the inputs last changed.
Imports TPDx

Public Class BRUKL_BUILDING_DATA
    Implements IXmlSerialise

    ''' <summary>
    ''' Backing store for AREA_EXT, kept as Double so Serialise can record a number while the
    ''' property is read and set as text.
    ''' </summary>
    Private AREA_EXTField As Double
    ''' <summary>
    ''' Backing store for Q50_INF, with the same Double-behind-text arrangement as AREA_EXTField.
    ''' </summary>
    Private Q50_INFField As Double

    Public Property ANALYSIS As epcAnalysis
    Public Property AREA As Double
    ''' <summary>
    ''' Reading converts the Double to text in the current culture. Assigning converts the text to
    ''' Double, so a non-numeric value such as "abc" throws InvalidCastException and leaves the
    ''' field unchanged.
    ''' </summary>
    Public Property AREA_EXT As String
        Get
            Return AREA_EXTField
        End Get
        Set(value As String)
            AREA_EXTField = value
        End Set
    End Property
    Public Property WEATHER As WeatherFileEnum
    ''' <summary>
    ''' Same conversion rules as AREA_EXT: the text must parse as a number or the assignment throws.
    ''' </summary>
    Public Property Q50_INF As String
        Get
            Return Q50_INFField
        End Get
        Set(value As String)
            Q50_INFField = value
        End Set
    End Property
    Public Property BUILDING_WPerK As Double
    Public Property BUILDING_WPerM2K As Double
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
    Public Property KWHPerM2_DUELFUEL As Double
    Public Property KWHPerM2_BIOMASS As Double
    Public Property KWHPerM2_SUPELEC As Double
    Public Property KWHPerM2_WASTEHEAT As Double
    Public Property KWHPerM2_DISTRICT_HEATING As Double
    Public Property KWHPerM2_DISP As Double
    Public Property KWHPerM2_PVS As Double
    Public Property KWHPerM2_WIND As Double
    Public Property KWHPerM2_CHP As Double
    Public Property KWHPerM2_SES As Double
    Public Property KWHPerM2_HEAT_PUMP As Double
    Public Property ACT_AREA As String
    Public Property BuildingType As BuildFileType
    Public Property KWHPerM2_HEAT_DEMAND As Double
    Public Property KWHPerM2_COOL_DEMAND As Double
    Public Property KWHPerM2_DEMAND_ALL As Double
    Public Property KWHPerM2_CONSUM_ALL As Double
    Public Property KGPerM2_CO2 As Double
    Public Property PRIM_KWHperM2 As Double

    ''' <summary>
    ''' Recomputes PRIM_KWHperM2 from the per-fuel KWHPerM2 values already set, so call it after
    ''' those are filled; it reads no other state and runs on its own only when WriteOutData calls
    ''' it.
    ''' </summary>
    Public Sub SetPrimaryEnergy()

        ' Each listed fuel is scaled by its own multiplier and summed, and CHP is subtracted with
        ' the same multiplier SUPELEC is added with; DISTRICT_HEATING, PVS, WIND, SES and
        ' HEAT_PUMP take no part. Example: NATGAS 100 and SUPELEC 10 give 100 × 1.02 + 10 × 2.92 =
        ' 131.2.
        PRIM_KWHperM2 = KWHPerM2_NATGAS * 1.02 + KWHPerM2_LPG * 1.06 + KWHPerM2_BIOGAS * 1.1 + KWHPerM2_OIL * 1.06 + KWHPerM2_COAL * 1.02 + KWHPerM2_ANTHRACITE * 1.02 + KWHPerM2_SMOKELESS * 1.08 + KWHPerM2_DUELFUEL * 1.04 + KWHPerM2_BIOMASS * 1.07 + KWHPerM2_WASTEHEAT * 1.2 + KWHPerM2_SUPELEC * 2.92 - KWHPerM2_CHP * 2.92

        ' Clamps a negative total to zero; for example CHP 50 with every other fuel at 0 gives
        ' -146, which is stored as 0.
        If PRIM_KWHperM2 < 0 Then
            PRIM_KWHperM2 = 0
        End If
    End Sub

    ''' <summary>
    ''' Writes one block: a quoted header line, one KEY = value line per field in a fixed order,
    ''' then a closing " .." line. The writer is neither flushed nor closed here, so the caller owns
    ''' it. Fields other than AREA, AREA-EXT and ACT-AREA use Format with "0.00", giving two
    ''' decimals with the current culture's separator.
    ''' </summary>
    Public Sub WriteOutData(ByVal oWrite As System.IO.StreamWriter)

        Dim strWrite As String

        strWrite = """BUILDING_DATA"" = BUILDING-DATA"
        oWrite.WriteLine(strWrite)

        strWrite = "ANALYSIS = " & Functions.ANALYSISToString(ANALYSIS)
        oWrite.WriteLine(strWrite)

        ' CInt rounds half to even, so an AREA of 1234.5 is written as 1234 and 1235.5 as 1236.
        strWrite = "AREA = " & CInt(AREA)
        oWrite.WriteLine(strWrite)

        ' The text goes back through CDbl before CInt, so this value gets the same half-to-even
        ' rounding as AREA.
        strWrite = "AREA-EXT = " & CInt(CDbl(AREA_EXT))

        oWrite.WriteLine(strWrite)

        strWrite = "WEATHER = " & Functions.WeatherFileEnumToBRUKLString(WEATHER)
        oWrite.WriteLine(strWrite)


        strWrite = "Q50-INF = " & Format(CDbl(Q50_INF), "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "BUILDING-W/K = " & Format(BUILDING_WPerK, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "BUILDING-W/M2K = " & Format(BUILDING_WPerM2K, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "BUILDING-ALPHA = " & Format(BUILDING_ALPHA, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-HEAT = " & Format(KWHPerM2_HEAT, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-COOL = " & Format(KWHPerM2_COOL, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-AUX = " & Format(KWHPerM2_AUX, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-LIGHT = " & Format(KWHPerM2_LIGHT, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-DHW = " & Format(KWHPerM2_DHW, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-EQUP = " & Format(KWHPerM2_EQUP, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-NATGAS = " & Format(KWHPerM2_NATGAS, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-LPG = " & Format(KWHPerM2_LPG, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-BIOGAS = " & Format(KWHPerM2_BIOGAS, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-OIL = " & Format(KWHPerM2_OIL, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-COAL = " & Format(KWHPerM2_COAL, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-ANTHRACITE = " & Format(KWHPerM2_ANTHRACITE, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-SMOKELESS = " & Format(KWHPerM2_SMOKELESS, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-DUELFUEL = " & Format(KWHPerM2_DUELFUEL, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-BIOMASS = " & Format(KWHPerM2_BIOMASS, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-SUPELEC = " & Format(KWHPerM2_SUPELEC, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-WASTEHEAT = " & Format(KWHPerM2_WASTEHEAT, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-DISTRICT-HEATING = " & Format(KWHPerM2_DISTRICT_HEATING, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-DISP = " & Format(KWHPerM2_DISP, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-PVS = " & Format(KWHPerM2_PVS, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-WIND = " & Format(KWHPerM2_WIND, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-CHP = " & Format(KWHPerM2_CHP, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-SES = " & Format(KWHPerM2_SES, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-HEAT-PUMP = " & Format(KWHPerM2_HEAT_PUMP, "0.00")
        oWrite.WriteLine(strWrite)

        ' ACT_AREA is written as stored, with no numeric formatting; an unset value leaves nothing
        ' after the equals sign.
        strWrite = "ACT-AREA = " & ACT_AREA
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-HEAT-DEMAND = " & Format(KWHPerM2_HEAT_DEMAND, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-COOL-DEMAND = " & Format(KWHPerM2_COOL_DEMAND, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-DEMAND-ALL = " & Format(KWHPerM2_DEMAND_ALL, "0.00")
        oWrite.WriteLine(strWrite)

        ' Only the written figure has CHP removed and the stored KWHPerM2_CONSUM_ALL is unchanged.
        ' For example, CONSUM_ALL 200 and CHP 30 print 170.00 here, while Serialise still records
        ' 200.
        strWrite = "KWH/M2-CONSUM-ALL = " & Format(KWHPerM2_CONSUM_ALL - KWHPerM2_CHP, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KG/M2-CO2 = " & Format(KGPerM2_CO2, "0.00")


        oWrite.WriteLine(strWrite)

        ' Must run before the next line builds PRIM-KWH/M2, and it overwrites any PRIM_KWHperM2 a
        ' caller assigned.
        SetPrimaryEnergy()

        strWrite = "PRIM-KWH/M2 = " & Format(PRIM_KWHperM2, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)


    End Sub

    ''' <summary>
    ''' Records the stored values, using the Double backing fields rather than the text properties
    ''' for AREA_EXT and Q50_INF. BuildingType appears here but not in WriteOutData, and
    ''' KWHPerM2_CONSUM_ALL is recorded before any CHP deduction.
    ''' </summary>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("ANALYSIS", ANALYSIS)
        node.Serialise("AREA", AREA)
        node.Serialise("AREA_EXT", AREA_EXTField)
        node.SerialiseEnum("WEATHER", WEATHER)
        node.Serialise("Q50_INF", Q50_INFField)
        node.Serialise("BUILDING_WPerK", BUILDING_WPerK)
        node.Serialise("BUILDING_WPerM2K", BUILDING_WPerM2K)
        node.Serialise("BUILDING_ALPHA", BUILDING_ALPHA)
        node.Serialise("KWHPerM2_HEAT", KWHPerM2_HEAT)
        node.Serialise("KWHPerM2_COOL", KWHPerM2_COOL)
        node.Serialise("KWHPerM2_AUX", KWHPerM2_AUX)
        node.Serialise("KWHPerM2_LIGHT", KWHPerM2_LIGHT)
        node.Serialise("KWHPerM2_DHW", KWHPerM2_DHW)
        node.Serialise("KWHPerM2_EQUP", KWHPerM2_EQUP)
        node.Serialise("KWHPerM2_NATGAS", KWHPerM2_NATGAS)
        node.Serialise("KWHPerM2_LPG", KWHPerM2_LPG)
        node.Serialise("KWHPerM2_BIOGAS", KWHPerM2_BIOGAS)
        node.Serialise("KWHPerM2_OIL", KWHPerM2_OIL)
        node.Serialise("KWHPerM2_COAL", KWHPerM2_COAL)
        node.Serialise("KWHPerM2_ANTHRACITE", KWHPerM2_ANTHRACITE)
        node.Serialise("KWHPerM2_SMOKELESS", KWHPerM2_SMOKELESS)
        node.Serialise("KWHPerM2_DUELFUEL", KWHPerM2_DUELFUEL)
        node.Serialise("KWHPerM2_BIOMASS", KWHPerM2_BIOMASS)
        node.Serialise("KWHPerM2_SUPELEC", KWHPerM2_SUPELEC)
        node.Serialise("KWHPerM2_WASTEHEAT", KWHPerM2_WASTEHEAT)
        node.Serialise("KWHPerM2_DISTRICT_HEATING", KWHPerM2_DISTRICT_HEATING)
        node.Serialise("KWHPerM2_DISP", KWHPerM2_DISP)
        node.Serialise("KWHPerM2_PVS", KWHPerM2_PVS)
        node.Serialise("KWHPerM2_WIND", KWHPerM2_WIND)
        node.Serialise("KWHPerM2_CHP", KWHPerM2_CHP)
        node.Serialise("KWHPerM2_SES", KWHPerM2_SES)
        node.Serialise("KWHPerM2_HEAT_PUMP", KWHPerM2_HEAT_PUMP)
        node.Serialise("ACT_AREA", ACT_AREA)
        node.Serialise("KWHPerM2_HEAT_DEMAND", KWHPerM2_HEAT_DEMAND)
        node.Serialise("KWHPerM2_COOL_DEMAND", KWHPerM2_COOL_DEMAND)
        node.Serialise("KWHPerM2_DEMAND_ALL", KWHPerM2_DEMAND_ALL)
        node.Serialise("KWHPerM2_CONSUM_ALL", KWHPerM2_CONSUM_ALL)
        node.Serialise("KGPerM2_CO2", KGPerM2_CO2)
        node.Serialise("PRIM_KWHperM2", PRIM_KWHperM2)
        node.SerialiseEnum("BuildingType", BuildingType)
    End Sub

End Class
