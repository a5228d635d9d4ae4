' Holds the zone classifications and fixed lookup tables used by the building data calculations.
' The two zone tests find the matching TPDx zone by GUID in the building's TPDx source and pass
' its HVAC system type to the system-type checks. The notional air permeability lookup uses those
' checks, the zone's activity data, the building's gross internal area and its country. The
' infiltration rate lookup refills a shared two-dimensional LookupTable on every call, then reads
' it directly or interpolates between columns. The other functions map a weather file to solar
' limits, an HVAC system to its first heating or cooling fuel, and CHP inputs to a linear score.
Imports UKBRData.HelperClasses
Imports TPDx
Imports System.Math
Imports System.Windows.Forms

Partial Public Class Project : Implements IXmlSerialise

    ''' <summary>
    ''' Returns False when the zone has no GUID match in the TPDx source, so an unmatched zone
    ''' counts as not heated-only.
    ''' </summary>
    Public Function IsZoneHeatedOnly(ByVal myZone As Zone) As Boolean
        Dim bResult As Boolean = False
        ' The dictionary is rebuilt on every call; ToDictionary throws if two TPDx zones share a
        ' GUID.
        Dim my_tpdxSource As Dictionary(Of String, TPDx.Zone) = myProject.Building.TPDxSource.Zones.ToDictionary(Function(x) x.GUID)
        Dim myZn As TPDx.Zone = Nothing
        ' Guarding with ContainsKey avoids the KeyNotFoundException the indexer would raise for an
        ' unknown GUID.
        If my_tpdxSource.ContainsKey(myZone.GUID) Then
            myZn = my_tpdxSource(myZone.GUID) : If Not IsNothing(myZn) Then bResult = IsTPDxZoneHeatedOnly(myZn)
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Same lookup path as IsZoneHeatedOnly, but it applies the narrower NatVent/None system test.
    ''' </summary>
    Public Function IsZoneHeatedAndNatVent(ByVal myZone As Zone) As Boolean
        Dim bResult As Boolean = False
        Dim my_tpdxSource As Dictionary(Of String, TPDx.Zone) = myProject.Building.TPDxSource.Zones.ToDictionary(Function(x) x.GUID)
        Dim myZn As TPDx.Zone = Nothing
        If my_tpdxSource.ContainsKey(myZone.GUID) Then
            myZn = my_tpdxSource(myZone.GUID) : If Not IsNothing(myZn) Then bResult = IsTPDxZoneHeatedAndNatVent(myZn)
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' A zone with no System object gives False, even though system type None itself gives True.
    ''' </summary>
    Public Function IsTPDxZoneHeatedOnly(ByVal tpdxZone As TPDx.Zone) As Boolean
        Dim bResult As Boolean = False
        If IsNothing(tpdxZone.System) = False Then
            With tpdxZone.System
                Select Case .Type
                    ' Every type accepted by IsTPDxZoneHeatedAndNatVent (NatVent, None) is also in
                    ' this list, so any zone that passes that test also passes this one.
                    Case (tpdxEnums.SystemType.MechVent), (tpdxEnums.SystemType.ExtractOnly), (tpdxEnums.SystemType.MechVentRecirc), (tpdxEnums.SystemType.NatVent), (tpdxEnums.SystemType.None), (tpdxEnums.SystemType.HeatingOnly)
                        bResult = True
                    Case Else
                End Select
            End With
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Accepts only NatVent and None system types; every other type, and a missing System, gives
    ''' False.
    ''' </summary>
    Public Function IsTPDxZoneHeatedAndNatVent(ByVal tpdxZone As TPDx.Zone) As Boolean
        Dim bResult As Boolean = False
        If IsNothing(tpdxZone.System) = False Then
            With tpdxZone.System
                Select Case .Type
                    Case (tpdxEnums.SystemType.NatVent), (tpdxEnums.SystemType.None)
                        bResult = True
                    Case Else
                End Select
            End With
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Picks a notional permeability of 7, 5 or 3 from four area bands, the lit type and the
    ''' country; Wales branches on the heated-only test and Scotland on the NatVent test.
    ''' </summary>
    Public Function AirPermNotionalLookupv5_2a(ByVal myZone As Zone) As Single
        ' 7 is kept whenever no branch assigns a value, for example a country other than England,
        ' Wales or Scotland in a side-lit zone.
        Dim returnPerm As Single = 7
        Dim mbd As Boolean = IsZoneHeatedOnly(myZone)
        Dim mba As Boolean = IsZoneHeatedAndNatVent(myZone)
        Dim activityData As ActivityData = ActivityLookupv5_2(myZone.ActivityID)
        Dim thisMC As Boolean = activityData.isMetalClad
        Dim thisLS As LitType = activityData.TopLitSideLit
        Dim myGIA As Single = myProject.Building.GrossInternalArea
        ' Metal-clad activities are always routed down the roof-lit branch, whatever TopLitSideLit
        ' says.
        If thisMC Then thisLS = LitType.Roof_Lit
        ' The Case Is bands are tested in order, so the first match wins: 250 falls in the first
        ' band and 3500 in the third (3500 up to under 10000).
        Select Case myGIA
            Case Is <= 250
                Select Case thisLS
                    Case LitType.Roof_Lit : returnPerm = 7
                    Case Else
                        Select Case myProject.Building.Country
                            ' In the smallest band Wales gets 5 whatever the zone's system; the
                            ' heated-only test only matters for Wales in larger bands.
                            Case CountryType.England, CountryType.Wales : returnPerm = 5
                            ' mba is True only for NatVent or None systems. Example: a Scottish
                            ' side-lit zone with a MechVent system gets 3.
                            Case CountryType.Scotland : If mba = True Then returnPerm = 5 Else returnPerm = 3
                        End Select
                End Select
            Case Is < 3500
                Select Case thisLS
                    Case LitType.Roof_Lit : returnPerm = 7
                    Case Else
                        Select Case myProject.Building.Country
                            Case CountryType.England : returnPerm = 3
                            ' Example: GIA 2000, side-lit, Wales, system HeatingOnly makes mbd
                            ' True, giving 3; a CAVReheat system would give 5.
                            Case CountryType.Wales : If mbd = True Then returnPerm = 3 Else returnPerm = 5
                            Case CountryType.Scotland : If mba = True Then returnPerm = 5 Else returnPerm = 3
                        End Select
                End Select
            Case Is < 10000
                Select Case thisLS
                    ' Roof-lit values fall as the building grows: 7 up to under 3500, 5 up to
                    ' under 10000, then 3.
                    Case LitType.Roof_Lit : returnPerm = 5
                    Case Else
                        Select Case myProject.Building.Country
                            Case CountryType.England : returnPerm = 3
                            Case CountryType.Wales : If mbd = True Then returnPerm = 3 Else returnPerm = 5
                            Case CountryType.Scotland : If mba = True Then returnPerm = 5 Else returnPerm = 3
                        End Select
                End Select
            ' Catches everything from 10000 up; a NaN area matches no band and leaves the default
            ' 7.
            Case Is >= 10000
                Select Case thisLS
                    Case LitType.Roof_Lit : returnPerm = 3
                    Case Else
                        Select Case myProject.Building.Country
                            Case CountryType.England : returnPerm = 3
                            Case CountryType.Wales : If mbd = True Then returnPerm = 3 Else returnPerm = 5
                            Case CountryType.Scotland : If mba = True Then returnPerm = 5 Else returnPerm = 3
                        End Select
                End Select
        End Select

        Return returnPerm
    End Function
    ''' <summary>
    ''' Stores one AP/AIR pair in row intSubTable of LookupTable, with the column chosen from the
    ''' truncated AP.
    ''' </summary>
    Private Sub FillLookupCell(ByVal intSubTable As Integer, ByVal AP As Double, ByVal AIR As Double)
        Dim intAPfirstdigit As Integer
        'this column on the table in the table of the air permeabilities is set by the first digit ONLY
        Select Case Int(AP)
            Case 20 : intAPfirstdigit = 1
            Case 10 : intAPfirstdigit = 2
            Case 7 : intAPfirstdigit = 3
            Case 5 : intAPfirstdigit = 4
            Case 3 : intAPfirstdigit = 5
            ' Only AP values 20, 10, 7, 5 and 3 reach columns 1 to 5; any other value writes
            ' column 0.
            Case Else : intAPfirstdigit = 0
        End Select
        LookupTable(intSubTable, intAPfirstdigit).AIR = AIR
        LookupTable(intSubTable, intAPfirstdigit).AP = AP
    End Sub
    ''' <summary>
    ''' Writes columns 1 to 5 of one row, in falling AP order 20, 10, 7, 5, 3.
    ''' </summary>
    Private Sub FillFiveLookupCells(ByVal intSubTable As Integer, ByVal at20 As Double, ByVal at10 As Double, ByVal at7 As Double, ByVal at5 As Double, ByVal at3 As Double)
        FillLookupCell(intSubTable, 20, at20)
        FillLookupCell(intSubTable, 10, at10)
        FillLookupCell(intSubTable, 7, at7)
        FillLookupCell(intSubTable, 5, at5)
        FillLookupCell(intSubTable, 3, at3)
    End Sub
    ''' <summary>
    ''' Fills rows 0 to 37, five AIR values per row; column 0 is never written here.
    ''' </summary>
    Private Sub FillLookupTable()
        FillFiveLookupCells(0, 0.9, 0.45, 0.3, 0.25, 0.15)
        FillFiveLookupCells(1, 0.7, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(2, 0.55, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(3, 0.55, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(4, 0.7, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(5, 0.6, 0.3, 0.25, 0.15, 0.1)
        FillFiveLookupCells(6, 0.55, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(7, 0.55, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(8, 0.6, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(9, 0.52, 0.26, 0.18, 0.13, 0.08)
        FillFiveLookupCells(10, 0.55, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(11, 0.6, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(12, 0.34, 0.17, 0.12, 0.08, 0.05)
        FillFiveLookupCells(13, 0.35, 0.2, 0.15, 0.1, 0.05)
        FillFiveLookupCells(14, 0.45, 0.25, 0.15, 0.15, 0.1)
        FillFiveLookupCells(15, 0.5, 0.25, 0.2, 0.15, 0.1)
        FillFiveLookupCells(16, 0.65, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(17, 0.65, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(18, 0.65, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(19, 0.45, 0.25, 0.15, 0.15, 0.1)
        FillFiveLookupCells(20, 0.35, 0.2, 0.15, 0.1, 0.05)
        FillFiveLookupCells(21, 0.3, 0.15, 0.1, 0.1, 0.05)
        FillFiveLookupCells(22, 0.7, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(23, 0.65, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(24, 0.5, 0.25, 0.2, 0.15, 0.1)
        FillFiveLookupCells(25, 0.45, 0.25, 0.2, 0.15, 0.1)
        FillFiveLookupCells(26, 0.6, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(27, 0.45, 0.25, 0.15, 0.15, 0.1)
        FillFiveLookupCells(28, 0.45, 0.25, 0.15, 0.15, 0.1)
        FillFiveLookupCells(29, 0.6, 0.3, 0.25, 0.15, 0.1)
        FillFiveLookupCells(30, 0.85, 0.45, 0.3, 0.2, 0.15)
        FillFiveLookupCells(31, 0.65, 0.35, 0.25, 0.2, 0.1)
        FillFiveLookupCells(32, 0.6, 0.3, 0.2, 0.15, 0.1)
        FillFiveLookupCells(33, 0.65, 0.3, 0.25, 0.15, 0.1)
        FillFiveLookupCells(34, 1.15, 0.6, 0.4, 0.3, 0.2)
        FillFiveLookupCells(35, 1, 0.5, 0.35, 0.25, 0.15)
        FillFiveLookupCells(36, 1.4, 0.7, 0.5, 0.35, 0.25)
        FillFiveLookupCells(37, 1.6, 0.8, 0.55, 0.4, 0.25)
    End Sub
    ''' <summary>
    ''' Returns the AIR value for the given row, reading it directly at the five listed AP values
    ''' and interpolating linearly between neighbouring columns otherwise.
    ''' </summary>
    Public Function AverageInfiltrationRate(ByVal intSubTable As Integer, ByVal AP As Double) As Double
        ' The table is refilled before every read, so the result does not depend on any earlier
        ' call having filled it.
        FillLookupTable()
        Dim returnAir As Double
        Dim intFirstIndexLookup As Integer = -1 'driver 5.3.5 - for non lookup value
        If AP = 20 Then intFirstIndexLookup = 1
        If AP = 10 Then intFirstIndexLookup = 2
        If AP = 7 Then intFirstIndexLookup = 3
        If AP = 5 Then intFirstIndexLookup = 4
        If AP = 3 Then intFirstIndexLookup = 5
        ' Only non-listed AP values reach this branch, so exact 20, 10, 7, 5 and 3 never hit a
        ' division.
        If intFirstIndexLookup = -1 Then
            Dim AP1 As Integer
            Dim AP2 As Integer
            ' Above 20 the same 10/20 pair as the next band is used, so the line through those two
            ' points is extended (extrapolated) upwards.
            If AP > 20 Then
                AP1 = 2
                AP2 = 1
            End If
            If AP < 20 And AP > 10 Then
                AP1 = 2
                AP2 = 1
            End If
            If AP < 10 And AP > 7 Then
                AP1 = 3
                AP2 = 2
            End If
            If AP < 7 And AP > 5 Then
                AP1 = 4
                AP2 = 3
            End If
            If AP < 5 And AP > 3 Then
                AP1 = 5
                AP2 = 4
            End If
            ' Below 3 the pair is column 0 and column 5 (AP 3); FillLookupTable writes only
            ' columns 1 to 5.
            If AP < 3 And AP >= 0 Then
                AP1 = 0
                AP2 = 5
            End If
            Dim AP_H As Double = LookupTable(intSubTable, AP1).AP
            Dim AP_L As Double = LookupTable(intSubTable, AP2).AP
            ' Lambda is 0 at AP_H and 1 at AP_L. Example: AP 15 uses AP_H 10 and AP_L 20, so
            ' Lambda = (15-10)/(20-10) = 0.5.
            Dim Lambda As Double = (AP - AP_H) / (AP_L - AP_H)
            Dim AIR_H As Double = LookupTable(intSubTable, AP1).AIR
            Dim AIR_L As Double = LookupTable(intSubTable, AP2).AIR
            ' Continuing the example for row 0: 0.5 × (0.9 - 0.45) + 0.45 = 0.675.
            returnAir = Lambda * (AIR_L - AIR_H) + AIR_H
        Else
            returnAir = LookupTable(intSubTable, intFirstIndexLookup).AIR
        End If
        Return returnAir
    End Function
    ''' <summary>
    ''' Each listed weather file gets its own fixed set of six values passed to the SolarLimitData
    ''' constructor.
    ''' </summary>
    Public Function SolarLimitDataLookup(ByVal Weather As WeatherFileEnum) As SolarLimitData
        Dim returnData As SolarLimitData
        Select Case Weather
            Case UKBRData.WeatherFileEnum.Belfast : returnData = New SolarLimitData(2165431.39, 240.6, 12932459.88, 32.33, 16822206.69, 42.06)
            Case UKBRData.WeatherFileEnum.Birmingham : returnData = New SolarLimitData(2222982.19, 247, 13300694.23, 33.25, 17321684.39, 43.3)
            Case UKBRData.WeatherFileEnum.Cardiff : returnData = New SolarLimitData(2301489.63, 255.72, 14526163.01, 36.32, 18919384.99, 47.3)
            Case UKBRData.WeatherFileEnum.Edinburgh : returnData = New SolarLimitData(2121799.34, 235.76, 12296082.98, 30.74, 15982337.78, 39.96)
            Case UKBRData.WeatherFileEnum.Glasgow : returnData = New SolarLimitData(2086220.33, 231.8, 12800414.66, 32, 16636040.12, 41.59)
            Case UKBRData.WeatherFileEnum.Leeds : returnData = New SolarLimitData(2252424.81, 250.27, 12833093.53, 32.08, 16682830.41, 41.71)
            Case UKBRData.WeatherFileEnum.London : returnData = New SolarLimitData(2355529.26, 261.73, 13757599.25, 34.39, 17913699.68, 44.78)
            Case UKBRData.WeatherFileEnum.Manchester : returnData = New SolarLimitData(2163617.34, 240.4, 13146924.88, 32.87, 17101610.25, 42.75)
            Case UKBRData.WeatherFileEnum.Newcastle : returnData = New SolarLimitData(2054114.51, 228.23, 12467083.16, 31.17, 16215418.82, 40.54)
            Case UKBRData.WeatherFileEnum.Norwich : returnData = New SolarLimitData(2419922.98, 268.88, 14100518.33, 35.25, 18330411.4, 45.83)
            Case UKBRData.WeatherFileEnum.Nottingham : returnData = New SolarLimitData(2392874.71, 265.87, 13852668.49, 34.63, 18023422.84, 45.06)
            Case UKBRData.WeatherFileEnum.Plymouth : returnData = New SolarLimitData(2327650.78, 258.63, 14157097.44, 35.39, 18448262.01, 46.12)
            Case UKBRData.WeatherFileEnum.Southampton : returnData = New SolarLimitData(2241092.87, 249.01, 13827496.12, 34.57, 18008567.14, 45.02)
            Case UKBRData.WeatherFileEnum.Swindon : returnData = New SolarLimitData(2383851.29, 264.87, 14067076.45, 35.17, 18320293.56, 45.8)
            ' Any unlisted weather file returns Nothing, so callers must check the result before
            ' using it.
            Case Else : returnData = Nothing
        End Select
        Return returnData
    End Function
    ''' <summary>
    ''' With no declared return type the function returns Object, holding a FuelType value; None is
    ''' returned whenever the chain from system to fuel breaks.
    ''' </summary>
    Public Function GetFirstHeatingFuelType(ByVal _system As TPDx.HVACSystem)
        Dim myFuel As TPDx.tpdxEnums.FuelType = tpdxEnums.FuelType.None
        Dim myHG As TPDx.HeatGroup = Nothing
        ' Multi-member systems are read through Members(0) only, so only the first member's
        ' heating coil decides the fuel.
        Select Case _system.Type
            Case tpdxEnums.SystemType.CAVReheat : myHG = CType(_system, TPDx.sysCAVReheat).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.CAVRooftop : myHG = CType(CType(_system, TPDx.sysCAVRooftop).Members(0), TPDx.sysCAVRooftopMember).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.CAVTerminal : myHG = CType(_system, TPDx.sysCAVTerminal).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.ChilledCeilingChilledBeam : myHG = CType(CType(_system, TPDx.sysChilledCeilingChilledBeam).Members(0), TPDx.sysChilledCeilingChilledBeamMember).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.DisplacementVentilation : myHG = CType(CType(_system, TPDx.sysDisplacementVent).Members(0), TPDx.sysDisplacementVentMember).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.ExtractOnly
                Dim thisExt As TPDx.sysExtractOnlyMember = CType(CType(_system, TPDx.sysExtractOnly).Members(0), TPDx.sysExtractOnlyMember)
                ' Extract-only, MechVent and NatVent members only yield a heat group when their
                ' ZoneHeating component is of type Zone_Heating; otherwise myHG stays Nothing.
                If thisExt.ZoneHeating.ComponentType = tpdxEnums.ComponentType.Zone_Heating Then myHG = CType(thisExt.ZoneHeating.Group, TPDx.HeatGroup)
            Case tpdxEnums.SystemType.Fancoil : myHG = CType(CType(_system, TPDx.sysFancoil).Members(0), TPDx.sysFancoilMember).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.FATVAV : myHG = CType(_system, TPDx.sysFATVAV).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.MechVent
                Dim thisMV As TPDx.sysMechVentMember = CType(CType(_system, TPDx.sysMechVent).Members(0), TPDx.sysMechVentMember)
                If thisMV.ZoneHeating.ComponentType = tpdxEnums.ComponentType.Zone_Heating Then myHG = CType(thisMV.ZoneHeating.Group, TPDx.HeatGroup)
            Case tpdxEnums.SystemType.MechVentRecirc : myHG = CType(_system, TPDx.sysMechVentRecirc).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.MixedMode : myHG = CType(CType(_system, TPDx.sysMixedMode).Members(0), TPDx.sysMixedModeMember).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.NatVent
                Dim thisNV As TPDx.sysNatVentMember = CType(CType(_system, TPDx.sysNatVent).Members(0), TPDx.sysNatVentMember)
                If thisNV.ZoneHeating.ComponentType = tpdxEnums.ComponentType.Zone_Heating Then myHG = CType(thisNV.ZoneHeating.Group, TPDx.HeatGroup)
            ' System types with no heating path return None at once, before any circuit is read.
            Case tpdxEnums.SystemType.None : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.Undefined : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.VariableAirVolume : myHG = CType(_system, TPDx.sysVAV).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.VariableRefrigerantFlow : myHG = CType(CType(_system, TPDx.sysVRF).Members(0), TPDx.sysVRFMember).HeatingCoil.HeatingGroup
            Case tpdxEnums.SystemType.VariableRefrigerantFlowMechVent : myHG = CType(CType(_system, TPDx.sysVRFMechVent).Members(0), TPDx.sysVRFMechVentMember).HeatingCoil.HeatingGroup
            Case Else : Return tpdxEnums.FuelType.None
        End Select
        ' Guards the circuit read for the three member types whose zone heating was not
        ' Zone_Heating.
        If IsNothing(myHG) Then Return tpdxEnums.FuelType.None
        ' Only boiler and boiler-CHP circuits give a fuel; every other circuit type returns None.
        Select Case myHG.Circuit.Type
            ' A boiler-port circuit is read as a one-boiler circuit, and only the first boiler
            ' profile's fuel source is used.
            Case tpdxEnums.CircuitType.cBoilerPort : myFuel = CType(CType(myHG.Circuit, TPDx.hcircBoilerPort), TPDx.hcircOneBoiler).Boiler.BoilerProfiles(0).FuelSource.Type
            Case tpdxEnums.CircuitType.hBoiler : myFuel = CType(myHG.Circuit, TPDx.hcircOneBoiler).Boiler.BoilerProfiles(0).FuelSource.Type
            ' For a boiler-CHP circuit, the CHP unit's fuel source decides the result, not any
            ' boiler.
            Case tpdxEnums.CircuitType.cBoilerCHPPort : myFuel = CType(myHG.Circuit, TPDx.hcircBoilerCHPPort).CHP.FuelSource.Type
            Case Else : Return tpdxEnums.FuelType.None
        End Select
        Return myFuel
    End Function
    ''' <summary>
    ''' Mirrors GetFirstHeatingFuelType for cooling: first member's cooling coil, its cool group,
    ''' then its circuit.
    ''' </summary>
    Public Function GetFirstCoolingFuelType(ByVal _system As TPDx.HVACSystem)
        Dim myFuel As TPDx.tpdxEnums.FuelType = tpdxEnums.FuelType.None
        Dim myCG As TPDx.CoolGroup
        Select Case _system.Type
            Case tpdxEnums.SystemType.CAVReheat : myCG = CType(_system, TPDx.sysCAVReheat).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.CAVRooftop : myCG = CType(CType(_system, TPDx.sysCAVRooftop).Members(0), TPDx.sysCAVRooftopMember).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.CAVTerminal : myCG = CType(_system, TPDx.sysCAVTerminal).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.ChilledCeilingChilledBeam : myCG = CType(CType(_system, TPDx.sysChilledCeilingChilledBeam).Members(0), TPDx.sysChilledCeilingChilledBeamMember).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.DisplacementVentilation : myCG = CType(CType(_system, TPDx.sysDisplacementVent).Members(0), TPDx.sysDisplacementVentMember).CoolingCoil.CoolGroup
            ' Extract-only, MechVent, MechVentRecirc and NatVent systems have no cooling coil path
            ' here and return None.
            Case tpdxEnums.SystemType.ExtractOnly : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.Fancoil : myCG = CType(CType(_system, TPDx.sysFancoil).Members(0), TPDx.sysFancoilMember).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.FATVAV : myCG = CType(_system, TPDx.sysFATVAV).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.MechVent : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.MechVentRecirc : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.MixedMode : myCG = CType(CType(_system, TPDx.sysMixedMode).Members(0), TPDx.sysMixedModeMember).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.NatVent : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.None : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.Undefined : Return tpdxEnums.FuelType.None
            Case tpdxEnums.SystemType.VariableAirVolume : myCG = CType(_system, TPDx.sysVAV).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.VariableRefrigerantFlow : myCG = CType(CType(_system, TPDx.sysVRF).Members(0), TPDx.sysVRFMember).CoolingCoil.CoolGroup
            Case tpdxEnums.SystemType.VariableRefrigerantFlowMechVent : myCG = CType(CType(_system, TPDx.sysVRFMechVent).Members(0), TPDx.sysVRFMechVentMember).CoolingCoil.CoolGroup
            Case Else : Return tpdxEnums.FuelType.None
        End Select
        If IsNothing(myCG) Then Return tpdxEnums.FuelType.None
        ' Only one-chiller circuits give a fuel, taken from the first chiller profile; any other
        ' circuit type returns None.
        Select Case myCG.Circuit.Type
            Case tpdxEnums.CircuitType.cChiller : myFuel = CType(myCG.Circuit, TPDx.ccircOneChiller).Chiller.ChillerProfiles(0).FuelSource.Type
            Case Else : Return tpdxEnums.FuelType.None
        End Select
        Return myFuel
    End Function
    ''' <summary>
    ''' Linear sum of two weighted terms. Example: X 195, Epower 0.3, Y 115, Eheat 0.5 gives 58.5 +
    ''' 57.5 = 116.
    ''' </summary>
    Public Function CHPQICalc(ByVal X As Double, ByVal Epower As Double, ByVal Y As Double, ByVal Eheat As Double)
        Dim myOut As Double
        myOut = X * Epower + Y * Eheat
        Return myOut
    End Function
    ''' <summary>
    ''' Chooses the X and Y weights for CHPQICalc from the fuel and from TPCMW bands, then returns
    ''' the weighted sum.
    ''' </summary>
    Public Function CHPQILookup(ByVal TPCMW As Double, ByVal Epower As Double, ByVal Eheat As Double, ByVal fuel As TPDx.tpdxEnums.FuelType)
        Dim myOut As Double
        Select Case fuel
            ' The bands are tested top-down, so TPCMW 5 takes the "<= 10" band (X 195), and
            ' anything over 500 takes X 172; Y stays 115 for this fuel.
            Case TPDx.tpdxEnums.FuelType.BGas99_2 : Select Case TPCMW : Case Is <= 1 : myOut = CHPQICalc(249, Epower, 115, Eheat) : Case Is <= 10 : myOut = CHPQICalc(195, Epower, 115, Eheat) : Case Is <= 25 : myOut = CHPQICalc(191, Epower, 115, Eheat) : Case Is <= 50 : myOut = CHPQICalc(186, Epower, 115, Eheat) : Case Is <= 100 : myOut = CHPQICalc(179, Epower, 115, Eheat) : Case Is <= 200 : myOut = CHPQICalc(176, Epower, 115, Eheat) : Case Is <= 500 : myOut = CHPQICalc(173, Epower, 115, Eheat) : Case Else : myOut = CHPQICalc(172, Epower, 115, Eheat) : End Select
            ' Propane and ULPG share the same three bands and weights.
            Case TPDx.tpdxEnums.FuelType.Propane99_9 : Select Case TPCMW : Case Is <= 1 : myOut = CHPQICalc(249, Epower, 115, Eheat) : Case Is <= 25 : myOut = CHPQICalc(191, Epower, 115, Eheat) : Case Else : myOut = CHPQICalc(176, Epower, 115, Eheat) : End Select
            Case TPDx.tpdxEnums.FuelType.ULPG : Select Case TPCMW : Case Is <= 1 : myOut = CHPQICalc(249, Epower, 115, Eheat) : Case Is <= 25 : myOut = CHPQICalc(191, Epower, 115, Eheat) : Case Else : myOut = CHPQICalc(176, Epower, 115, Eheat) : End Select
            ' Diesel and fuel oil use Y 120 and three bands split at 1 and 25.
            Case TPDx.tpdxEnums.FuelType.Diesel : Select Case TPCMW : Case Is <= 1 : myOut = CHPQICalc(238, Epower, 120, Eheat) : Case Is <= 25 : myOut = CHPQICalc(225, Epower, 120, Eheat) : Case Else : myOut = CHPQICalc(193, Epower, 120, Eheat) : End Select
            Case TPDx.tpdxEnums.FuelType.FuelOil : Select Case TPCMW : Case Is <= 1 : myOut = CHPQICalc(329, Epower, 120, Eheat) : Case Is <= 25 : myOut = CHPQICalc(299, Epower, 120, Eheat) : Case Else : myOut = CHPQICalc(193, Epower, 120, Eheat) : End Select
            ' Any other fuel returns -6666 instead of a weighted sum, so callers can tell that the
            ' fuel has no weights.
            Case Else : Return -6666
        End Select
        Return myOut
    End Function

End Class
