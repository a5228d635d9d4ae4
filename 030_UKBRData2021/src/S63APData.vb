' Holds the Section 63 action plan inputs and nested writers for the blocks of the generator input
' file. The actual building data and general data are held here, next to the user's tick boxes and
' the prescriptive carbon and energy figures. S63_S63 writes a fixed header block. S63BuildingData
' writes a building block for Actual or Prescriptive analysis, and its SetMeasures turns the tick
' boxes and zone lighting into seven 0/1 measure flags. S63General writes the project and assessor
' block. Each block starts with a quoted name set to its block type, continues with key = value
' lines, and ends with a " .." line.
Imports TPDx2021
Imports EDSL.Controls
Imports UKBRData2021.Functions

Partial Public Class S63APData
    Inherits EPC
    Implements IXmlSerialise

    ''' <summary>
    ''' Written as the Actual block. WriteS63File also copies it to build the Prescriptive block.
    ''' </summary>
    Public S63BuildingDataActual As New S63BuildingData
    Public S63GeneralData As New S63General
    ''' <summary>
    ''' The tick boxes feed SetMeasures: the old boiler gives m6, heating controls together with the
    ''' old boiler give m1, the water tank gives m4, and roof access gates m7.
    ''' </summary>
    Public TickedHeatingControls As Boolean
    Public TickedUninsulatedWaterTank As Boolean
    Public TickedRoofSpaceAccess As Boolean
    Public TickedOldBoiler As Boolean
    ''' <summary>
    ''' In the Prescriptive block these replace the computed figures for CONSUM-ALL and KG/M2-CO2.
    ''' </summary>
    Public PrescriptiveCarbon As Double
    Public PrescriptiveEnergy As Double

    ''' <summary>
    ''' Writes a block made entirely of literal values; nothing from the project changes it.
    ''' </summary>
    Public Class S63_S63
        Public Sub WriteComponent(ByVal oWrite As System.IO.StreamWriter)
            Dim strMsg As String = ""

            strMsg = Chr(34) & "TAS" & Chr(34) & " = S63"
            oWrite.WriteLine(strMsg)

            strMsg = "TYPE = Scotland Section 63 Action Plan"
            oWrite.WriteLine(strMsg)

            strMsg = "S63-STAGE = Prescriptive scenario"
            oWrite.WriteLine(strMsg)

            strMsg = "PLAN-COMMIS-BY = Owner"
            oWrite.WriteLine(strMsg)

            strMsg = "DELEG-PROT = NO"
            oWrite.WriteLine(strMsg)

            strMsg = "ACCEPT-PRES = YES"
            oWrite.WriteLine(strMsg)

            strMsg = "OPERAT-RATING = NO"
            oWrite.WriteLine(strMsg)

            strMsg = "DEC-LODG-DISP = NO"
            oWrite.WriteLine(strMsg)

            strMsg = "TER-2002 = 112.474"
            oWrite.WriteLine(strMsg)

            strMsg = "PASS-TER-2002 = NO"
            oWrite.WriteLine(strMsg)

            ' The " .." line ends the block, the same terminator the other writers use.
            strMsg = " .."
            oWrite.WriteLine(strMsg)

        End Sub
    End Class


    ''' <summary>
    ''' Adds the seven measure flags and the prescriptive carbon and energy figures to the base
    ''' building data, and writes them out in the generator's key = value form.
    ''' </summary>
    Public Class S63BuildingData
        Inherits BRUKL_BUILDING_DATA

        ''' <summary>
        ''' Each flag holds 0 or 1. They are written in order m1 to m7 as S63-VALID-MEASURES in the
        ''' Prescriptive block.
        ''' </summary>
        Public m1 As Byte
        Public m2 As Byte
        Public m3 As Byte
        Public m4 As Byte
        Public m5 As Byte
        Public m6 As Byte
        Public m7 As Byte
        Public co2 As Double
        Public consumption As Double

        ''' <summary>
        ''' Reads the tick boxes from data63 and the lighting of every zone in the building. It must
        ''' run before WriteOutData so the Prescriptive block gets these values.
        ''' </summary>
        Public Sub SetMeasures(fs As FileSet, data63 As S63APData)
            Me.co2 = data63.PrescriptiveCarbon
            Me.consumption = data63.PrescriptiveEnergy

            ' For example, a Q50_INF of 15.2 gives m3 = 1, while exactly 14 gives 0.
            Me.m3 = b01(Me.Q50_INF > 14)

            ' m2 starts at 1 and is cleared by the first zone with one of the listed daylight or
            ' APD controls. m5 starts at 0 and is set by the first tungsten lamp.
            Me.m2 = 1

            Me.m5 = 0
            For Each ss In fs.ParentRun.Parent.Building.SourceSets
                ' Once m2 is 0 and m5 is 1, neither can change again, so both loops stop early.
                If Me.m2 = 0 AndAlso Me.m5 = 1 Then Exit For
                For Each z In ss.Zones
                    If Me.m2 = 0 AndAlso Me.m5 = 1 Then Exit For
                    Dim li = z.CurrentLights
                    ' The Byte is converted to Boolean, so any nonzero value counts as True. Zones
                    ' are no longer checked for m2 once it is cleared.
                    If Me.m2 Then
                        Select Case li.DaylightControl
                            Case DaylightControlType.Manual, DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                                Me.m2 = 0
                        End Select

                        Select Case li.APD
                            Case APDType.AutoOn_Dimmed, APDType.AutoOn_AutoOff, APDType.ManualOn_Dimmed, APDType.ManualOn_AutoOff, APDType.ManualOnOff_WithAutoSweepingExtinctionSignal
                                Me.m2 = 0
                        End Select
                    End If
                    If Me.m5 <> 1 Then
                        Select Case li.LampType
                            Case ZoneLampType.Tungsten
                                Me.m5 = 1
                        End Select
                    End If
                Next
            Next
            Me.m6 = b01(data63.TickedOldBoiler)
            Me.m1 = 0
            ' Both ticks are needed. For example, heating controls ticked with no old boiler gives
            ' m1 = 0.
            If data63.TickedHeatingControls AndAlso Me.m6 = 1 Then Me.m1 = 1
            Me.m4 = b01(data63.TickedUninsulatedWaterTank)
            ' If roof access is not ticked, m7 is 0. Otherwise m7 is 1 when any of the three roof
            ' U maximums exceeds 1, checked in the order F_, P_, then plain. If none does, m7 is
            ' not assigned here.
            If data63.TickedRoofSpaceAccess = False Then
                Me.m7 = 0
            ElseIf fs.ParentRun.Parent.BRUKLData.Check2.F_ROOF_U_MAX > 1 Then
                Me.m7 = 1
            ElseIf fs.ParentRun.Parent.BRUKLData.Check2.P_ROOF_U_MAX > 1 Then
                Me.m7 = 1
            ElseIf fs.ParentRun.Parent.BRUKLData.Check2.ROOF_U_MAX > 1 Then
                Me.m7 = 1
            End If
        End Sub

        ''' <summary>
        ''' Maps True to 1 and False to 0. IIf returns Object, which is narrowed to Byte on return.
        ''' </summary>
        Private Function b01(b As Boolean) As Byte
            Return IIf(b, 1, 0)
        End Function

        ''' <summary>
        ''' Most values are formatted "0.00"; for example, 12.3456 is written as "12.35". Keys are
        ''' built by joining the parts, giving lines like "KWH/M2-HEAT = 12.35".
        ''' </summary>
        Public Sub WriteOutData(oWrite As System.IO.StreamWriter)

            Dim strMsg As String

            strMsg = Chr(34) & "BUILDING_DATA" & Chr(34) & " = BUILDING-DATA"
            oWrite.WriteLine(strMsg)

            strMsg = "ANALYSIS = " & ANALYSISToString(Me.ANALYSIS)
            oWrite.WriteLine(strMsg)

            ' CInt rounds half to even, so an area of 12.5 is written as 12 and 13.5 as 14.
            strMsg = "AREA = " & CInt(Me.AREA)
            oWrite.WriteLine(strMsg)

            strMsg = "AREA-EXT = " & CInt(Me.AREA_EXT)
            oWrite.WriteLine(strMsg)

            strMsg = "WEATHER = " & WeatherFileHelperMethods.ToBRUKLString(Me.WEATHER)
            oWrite.WriteLine(strMsg)

            strMsg = "Q50-INF = " & Format(Me.Q50_INF, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "BUILDING-W/K = " & Format(Me.BUILDING_WPerK, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "BUILDING-W/M2K = " & Format(Me.BUILDING_WPerM2K, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "BUILDING-ALPHA = " & Format(Me.BUILDING_ALPHA, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "HEAT" & " = " & Format(Me.KWHPerM2_HEAT, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "COOL" & " = " & Format(Me.KWHPerM2_COOL, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "AUX" & " = " & Format(Me.KWHPerM2_AUX, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "LIGHT" & " = " & Format(Me.KWHPerM2_LIGHT, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "DHW" & " = " & Format(Me.KWHPerM2_DHW, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "EQUP" & " = " & Format(Me.KWHPerM2_EQUP, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "NATGAS" & " = " & Format(Me.KWHPerM2_NATGAS, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "LPG" & " = " & Format(Me.KWHPerM2_LPG, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "BIOGAS" & " = " & Format(Me.KWHPerM2_BIOGAS, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "OIL" & " = " & Format(Me.KWHPerM2_OIL, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "COAL" & " = " & Format(Me.KWHPerM2_COAL, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "ANTHRACITE" & " = " & Format(Me.KWHPerM2_ANTHRACITE, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "SMOKELESS" & " = " & Format(Me.KWHPerM2_SMOKELESS, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "DUELFUEL" & " = " & Format(Me.KWHPerM2_DualFUEL, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "BIOMASS" & " = " & Format(Me.KWHPerM2_BIOMASS, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "SUPELEC" & " = " & Format(Me.KWHPerM2_SUPELEC, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "WASTEHEAT" & " = " & Format(Me.KWHPerM2_WASTEHEAT, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "DISTRICT-HEATING" & " = " & Format(Me.KWHPerM2_DISTRICT_HEATING, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "DISP" & " = " & Format(Me.KWHPerM2_DISP, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "PVS" & " = " & Format(Me.KWHPerM2_PVS, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "WIND" & " = " & Format(Me.KWHPerM2_WIND, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "CHP" & " = " & Format(Me.KWHPerM2_CHP, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "SES" & " = " & Format(Me.KWHPerM2_SES, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "HEAT-PUMP" & " = " & Format(Me.KWHPerM2_HEAT_PUMP, "0.00")
            oWrite.WriteLine(strMsg)

            ' ACT-AREA uses the default number-to-string conversion, not the fixed two-decimal
            ' format.
            strMsg = "ACT-AREA" & " = " & Me.ACT_AREA
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "HEAT-DEMAND" & " = " & Format(Me.KWHPerM2_HEAT_DEMAND, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "COOL-DEMAND" & " = " & Format(Me.KWHPerM2_COOL_DEMAND, "0.00")
            oWrite.WriteLine(strMsg)

            strMsg = "KWH" & "/" & "M2" & "-" & "DEMAND-ALL" & " = " & Format(Me.KWHPerM2_DEMAND_ALL, "0.00")
            oWrite.WriteLine(strMsg)

            ' Actual writes consumption less the CHP share; for example, 150.00 minus 20.00 gives
            ' "130.00". Prescriptive writes the figures that SetMeasures copied in.
            Select Case ANALYSIS
                Case EPCAnalysis.Actual
                    strMsg = "KWH" & "/" & "M2" & "-" & "CONSUM-ALL" & " = " & Format(Me.KWHPerM2_CONSUM_ALL - Me.KWHPerM2_CHP, "0.00")
                    oWrite.WriteLine(strMsg)
                    strMsg = "KG/M2-CO2 = " & Format((Me.KGPerM2_CO2), "0.00")
                    oWrite.WriteLine(strMsg)
                Case EPCAnalysis.Prescriptive
                    strMsg = "KWH" & "/" & "M2" & "-" & "CONSUM-ALL" & " = " & Format(Me.consumption, "0.00")
                    oWrite.WriteLine(strMsg)
                    strMsg = "KG/M2-CO2 = " & Format(Me.co2, "0.00")
                    oWrite.WriteLine(strMsg)
                Case Else
                    ' This is reached for any other ANALYSIS value, and WriteS63File catches it.
                    Throw New Exception
            End Select

            strMsg = "PRIM-KWH" & "/" & "M2" & " = " & Format(Me.PRIM_KWHperM2, "0.00")
            oWrite.WriteLine(strMsg)

            ' For Actual, both measure lists are all zeros. For Prescriptive, every measure is
            ' marked as proposed, and the valid list comes from the flags; for example, m2 = 1 and
            ' m3 = 1 give "{ 0, 1, 1, 0, 0, 0, 0 }".
            Select Case Me.ANALYSIS
                Case EPCAnalysis.Actual
                    strMsg = "S63-PRES-MEASURES = { 0, 0, 0, 0, 0, 0, 0 }"
                    oWrite.WriteLine(strMsg)
                    strMsg = "S63-VALID-MEASURES = { 0, 0, 0, 0, 0, 0, 0 }"
                    oWrite.WriteLine(strMsg)
                Case EPCAnalysis.Prescriptive
                    strMsg = "S63-PRES-MEASURES = { 1, 1, 1, 1, 1, 1, 1 }"
                    oWrite.WriteLine(strMsg)
                    Dim s = String.Format("{0}, {1}, {2}, {3}, {4}, {5}, {6}", Me.m1, Me.m2, Me.m3, Me.m4, Me.m5, Me.m6, Me.m7)
                    strMsg = "S63-VALID-MEASURES = { " & s & " }"
                    oWrite.WriteLine(strMsg)
                Case Else
                    Throw New Exception
            End Select

            strMsg = " .."
            oWrite.WriteLine(strMsg)

        End Sub


    End Class

    ''' <summary>
    ''' Writes the project and assessor block. EPCCountryType decides which optional keys appear and
    ''' how the UPRN is labelled.
    ''' </summary>
    Public Class S63General
        Inherits EPC_GENERAL

        Public Overrides Sub WriteComponent(ByVal oWrite As System.IO.StreamWriter, ByVal EPCCountryType As epcType)

            Dim strMsg As String = ""

            strMsg = Chr(34) & "S63-PROJECT" & Chr(34) & " = GENERAL"
            oWrite.WriteLine(strMsg)

            strMsg = "P-NAME = " & Chr(34) & Me.P_Name & Chr(34)
            oWrite.WriteLine(strMsg)

            ' For Scottish output the UPRN is written as it is. Otherwise its length decides the
            ' key: 10 or 12 characters give a "UPRN-" prefix, 24 characters give a previous RRN
            ' with an "RRN-" prefix, and any other length writes neither.
            If EPCCountryType = epcType.Scottish Then
                strMsg = "UPRN = " & Chr(34) & Me.UPRN & Chr(34)
                oWrite.WriteLine(strMsg)
            Else
                If Me.UPRN.Length = 10 Or Me.UPRN.Length = 12 Then
                    strMsg = "UPRN = " & Chr(34) & "UPRN" & "-" & Me.UPRN & Chr(34)
                    oWrite.WriteLine(strMsg)
                ElseIf Me.UPRN.Length = 24 Then
                    strMsg = "RRN-EPC-PREVIOUS" & " = " & Chr(34) & "RRN" & "-" & Me.UPRN & Chr(34)
                    oWrite.WriteLine(strMsg)
                End If
            End If

            ' Comparing with Nothing tests for the default Date. An unset inspection date is
            ' replaced by today's date and stored back on the object. Year, month and day are
            ' written without zero padding.
            If Me.B_INSP_DATE = Nothing Then Me.B_INSP_DATE = Today()

            strMsg = "B-INSP-DATE = {" & Me.B_INSP_DATE.Year.ToString & "," & Me.B_INSP_DATE.Month.ToString() & "," & Me.B_INSP_DATE.Day.ToString() & "}"
            oWrite.WriteLine(strMsg)

            strMsg = "B-TYPE = " & Me.B_Type.ToFullString
            oWrite.WriteLine(strMsg)

            strMsg = "RENEWABLE-MAIN = " & Functions.RENEWABLE_MAINToString(Me.RENEWABLE_MAIN)
            oWrite.WriteLine(strMsg)

            strMsg = "B-ADDRESS-0 = " & Chr(34) & Me.B_ADDRESS_0 & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "B-ADDRESS-1 = " & Chr(34) & Me.B_ADDRESS_1 & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "B-ADDRESS-2 = " & Chr(34) & Me.B_ADDRESS_2 & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "B-ADDRESS-3 = " & Chr(34) & Me.B_ADDRESS_3 & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "B-ADDRESS-4 = " & Chr(34) & Me.B_ADDRESS_4 & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "B-ADDRESS-5 = " & Chr(34) & Me.B_ADDRESS_5 & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "B-LOC-DESCRIPTION = " & Chr(34) & Me.B_LOC_DESCRIPTION & Chr(34)
            oWrite.WriteLine(strMsg)


            strMsg = "BUILDING-AREA = " & Format(Me.BUILDING_AREA, "0")
            oWrite.WriteLine(strMsg)

            strMsg = "C-NAME = " & Chr(34) & Me.C_NAME & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-TELEPHONE = " & Chr(34) & Me.C_TELEPHONE & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-ADDRESS = " & Chr(34) & Me.C_ADDRESS & Chr(34)
            oWrite.WriteLine(strMsg)

            If EPCCountryType = epcType.Scottish Then
                strMsg = "C-EMAIL = " & Chr(34) & Me.C_EMAIL & Chr(34)
                oWrite.WriteLine(strMsg)
            End If

            strMsg = "C-CITY = " & Chr(34) & Me.C_CITY & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-POSTCODE = " & Chr(34) & Me.C_POSTCODE & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-ACCRED-SCHEME = " & Chr(34) & Me.C_ACCRED_SCHEME & Chr(34)
            oWrite.WriteLine(strMsg)

            If EPCCountryType = epcType.Scottish Then
                strMsg = "C-PROTOCOL-ORG = " & Chr(34) & Me.C_PROTOCOL_ORG & Chr(34)
                oWrite.WriteLine(strMsg)

                strMsg = "C-PROTOCOL-ORG-WEB = " & Chr(34) & Me.C_PROTOCOL_ORG_WEB & Chr(34)
                oWrite.WriteLine(strMsg)
            End If

            ' The registration number is always upper-cased.
            strMsg = "C-REG-NUMBER = " & Chr(34) & UCase(Me.C_REG_NUMBER) & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-EMP-TRAD-NAME = " & Chr(34) & Me.C_EMP_TRAD_NAME & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-EMP-TRAD-ADDRESS = " & Chr(34) & Me.C_EMP_TRAD_ADDRESS & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-REL-PART-DISC = " & Functions.C_REL_PART_DISCToString(Me.C_REL_PART_DISC)
            oWrite.WriteLine(strMsg)

            ' The qualification is always written as NOS5, whatever the object holds.
            strMsg = "C-QUALIFICATIONS = " & Functions.C_QUALIFICATIONSToString(epcQualifications.NOS5)
            oWrite.WriteLine(strMsg)

            strMsg = "C-INSURER = " & Chr(34) & Me.C_INSURER & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-INS-POL-NUMBER = " & Chr(34) & Me.C_INS_POL_NUMBER & Chr(34)
            oWrite.WriteLine(strMsg)

            ' Unset insurance dates default to today and to one year from today. Both are stored
            ' back on the object and written as yyyy-MM-dd.
            If Me.C_INS_EFF_DATE = Nothing Then Me.C_INS_EFF_DATE = Today()

            strMsg = "C-INS-EFF-DATE = " & Chr(34) & Format(Me.C_INS_EFF_DATE, "yyyy-MM-dd") & Chr(34)
            oWrite.WriteLine(strMsg)

            If Me.C_INS_EXP_DATE = Nothing Then Me.C_INS_EXP_DATE = Today.AddYears(1)

            strMsg = "C-INS-EXP-DATE = " & Chr(34) & Format(Me.C_INS_EXP_DATE, "yyyy-MM-dd") & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "C-INS-PI-LIMIT = " & Chr(34) & Me.C_INS_PI_LIMIT & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "CENGINE = " & Chr(34) & Me.CENGINE & Chr(34)
            oWrite.WriteLine(strMsg)

            ' The engine and interface version strings are fixed literals, not read from the
            ' object.
            strMsg = "CENGINE-VERSION = " & Chr(34) & "v9.5.7" & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "CENGINE-VAL = " & "TAS"
            oWrite.WriteLine(strMsg)

            strMsg = "INTERFACE = " & Chr(34) & Me.strINTERFACE & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "INTERFACE-VERSION = " & Chr(34) & "v9.5.7" & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "SOFT-COMP-NAME = " & "CYDAFEN"
            oWrite.WriteLine(strMsg)

            strMsg = "PATH-FILE-INTERFACE = " & Chr(34) & Me.PATH_FILE_INTERFACE & Chr(34)
            oWrite.WriteLine(strMsg)

            strMsg = "PATH-FILE-ENGINE = " & Chr(34) & Me.PATH_FILE_ENGINE & Chr(34)
            oWrite.WriteLine(strMsg)

            ' PAUSE-KNOWN-ERRORS and PRODUCE-MESSAGES are written with the default conversion of
            ' their values and without quotes.
            strMsg = "PAUSE-KNOWN-ERRORS = " & Me.PAUSE_KNOWN_ERRORS
            oWrite.WriteLine(strMsg)

            strMsg = "PRODUCE-MESSAGES = " & Me.PRODUCE_MESSAGES
            oWrite.WriteLine(strMsg)

            strMsg = "RRN-EPC = " & Chr(34) & "0000-0000-0000-0000-0000" & Chr(34)
            oWrite.WriteLine(strMsg)

            ' The " .." line closes the general block before the fixed header block is written.
            strMsg = " .."
            oWrite.WriteLine(strMsg)

        End Sub

    End Class

End Class
