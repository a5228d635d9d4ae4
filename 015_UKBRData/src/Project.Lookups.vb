' Produces reference values for the project from fixed tables and from the HVAC model: an average
' infiltration rate interpolated from a table keyed by sub-table index and AP, six solar-limit
' constants per weather location, and the fuel type feeding the first heating or cooling group of
' an HVAC system. The infiltration path refills the shared LookupTable from hard-coded rows and
' then reads it, so callers need no separate setup call. The fuel lookups walk from the system, or
' its first member, to the coil's group, then to that group's circuit, then to a boiler, CHP or
' chiller fuel source. Whenever a step is not recognised, they fall back to FuelType.Unassigned.
' Option Strict Off lets some member casts in the fuel lookups happen implicitly.
Option Strict Off
Option Explicit On

Imports Ionic.Zip
Imports TPDx
Imports TPDx.tpdxEnums
Imports EDSL.CSVWriter
Imports UKBRData.HelperClasses

Partial Public Class Project
    Implements TPDx.IXmlSerialise


#Region " Lookup Tables "

    ''' <summary>
    ''' Stores one AIR value in row intSubTable of LookupTable and picks the column from AP: 20, 10,
    ''' 7, 5 and 3 go to columns 1 to 5, and anything else goes to column 0. The AP is kept beside
    ''' the AIR so that AverageInfiltrationRate can read back both ends of an interpolation segment.
    ''' </summary>
    Private Sub FillLookupCell(ByVal intSubTable As Integer, ByVal AP As Double, ByVal AIR As Double)
        Dim n As Integer
        ' Int floors the value before matching, so 20.6 lands in column 1 and 2.9 lands in column
        ' 0, while the unfloored AP is what gets stored.
        Dim APp As Double = Int(AP)
        If APp = 20 Then
            n = 1
        ElseIf APp = 10 Then
            n = 2
        ElseIf APp = 7 Then
            n = 3
        ElseIf APp = 5 Then
            n = 4
        ElseIf APp = 3 Then
            n = 5
        Else
            n = 0
        End If
        ' Writing a cell replaces its previous values, so filling the table again gives the same
        ' contents.
        LookupTable(intSubTable, n).AIR = AIR
        LookupTable(intSubTable, n).AP = AP
    End Sub
    ''' <summary>
    ''' Writes columns 1 to 5 of one row; the arguments are the AIR values for AP 20, 10, 7, 5 and 3
    ''' in that order. Column 0 is not touched here.
    ''' </summary>
    Private Sub FillFiveLookupCells(ByVal intSubTable As Integer, ByVal at20 As Double, ByVal at10 As Double, ByVal at7 As Double, ByVal at5 As Double, ByVal at3 As Double)
        FillLookupCell(intSubTable, 20, at20)
        FillLookupCell(intSubTable, 10, at10)
        FillLookupCell(intSubTable, 7, at7)
        FillLookupCell(intSubTable, 5, at5)
        FillLookupCell(intSubTable, 3, at3)
    End Sub
    ''' <summary>
    ''' Hard-codes rows 0 to 37, and no row beyond 37 is filled here. Within each row AIR never
    ''' increases from one column to the next; row 0, for example, falls from 0.9 at AP 20 to 0.15
    ''' at AP 3.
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
        FillFiveLookupCells(35, 1.0, 0.5, 0.35, 0.25, 0.15)
        FillFiveLookupCells(36, 1.4, 0.7, 0.5, 0.35, 0.25)
        FillFiveLookupCells(37, 1.6, 0.8, 0.55, 0.4, 0.25)
    End Sub

    ''' <summary>
    ''' Returns the AIR for row intSubTable at the given AP. An exact match on 20, 10, 7, 5 or 3
    ''' returns the stored value. Any other AP is interpolated linearly between two neighbouring
    ''' columns of that row, or extrapolated when AP is above 20.
    ''' </summary>
    Public Function AverageInfiltrationRate(ByVal intSubTable As Integer, ByVal AP As Double) As Double
        Dim AP1 As Double
        Dim AP2 As Double
        Dim AIR1 As Double
        Dim AIR2 As Double
        Dim apColumn As Integer
        Dim x As Integer
        Dim y As Integer
        ' Rebuilds the whole table on every call, so the result does not depend on anything having
        ' filled LookupTable beforehand.
        FillLookupTable()
        apColumn = -1 ' -1 flag value
        ' Matching uses exact Double equality, so a value such as 19.9999 takes the interpolation
        ' path instead.
        If (AP = 20) Then apColumn = 1
        If (AP = 10) Then apColumn = 2
        If (AP = 7) Then apColumn = 3
        If (AP = 5) Then apColumn = 4
        If (AP = 3) Then apColumn = 5
        If (apColumn = -1) Then
            ' Above 20 the 10 to 20 segment is extended. For row 0 at AP 25, the slope is
            ' (25-10)/(20-10) = 1.5 and the AIR is 1.5 × (0.9-0.45) + 0.45 = 1.125.
            If (AP > 20) Then
                x = 2 : y = 1
            End If

            ' The same 10 to 20 segment serves values strictly between them; for row 0 at AP 15,
            ' the slope is 0.5 and the AIR is 0.675.
            If (AP < 20 And AP > 10) Then
                x = 2 : y = 1
            End If

            If (AP < 10 And AP > 7) Then
                x = 3 : y = 2
            End If

            If (AP < 7 And AP > 5) Then
                x = 4 : y = 3
            End If

            If (AP < 5 And AP > 3) Then
                x = 5 : y = 4
            End If

            ' Below 3 the lower endpoint comes from column 0, which FillLookupTable never writes.
            ' The segment therefore runs from whatever AP and AIR that cell holds up to the stored
            ' AP 3 value.
            If (AP < 3 And AP >= 0) Then
                x = 0 : y = 5
            End If

            ' x is the column supplying the segment's starting point and y the column supplying
            ' its far end. For 10 < AP < 20, x is the AP 10 column and y is the AP 20 column.
            AP1 = LookupTable(intSubTable, x).AP
            AP2 = LookupTable(intSubTable, y).AP
            Dim slope As Double
            ' The slope is the fraction of the way from AP1 to AP2: 0 at AP1, 1 at AP2, and above
            ' 1 when extrapolating past 20.
            slope = (AP - AP1) / (AP2 - AP1)
            AIR1 = LookupTable(intSubTable, x).AIR
            AIR2 = LookupTable(intSubTable, y).AIR
            ' For row 9 at AP 6, columns 4 and 3 give AP 5 and 7 with AIR 0.13 and 0.18. The slope
            ' is (6-5)/(7-5) = 0.5, so the result is 0.5 × 0.05 + 0.13 = 0.155.
            AverageInfiltrationRate = slope * (AIR2 - AIR1) + AIR1
        Else
            ' For row 12 at AP 7, this returns column 3's stored 0.12 without interpolating.
            AverageInfiltrationRate = LookupTable(intSubTable, apColumn).AIR
        End If

    End Function

    ''' <summary>
    ''' Returns a new SolarLimitData built from six fixed constants for the given weather location.
    ''' Any WeatherFileEnum value not listed reaches Case Else and yields Nothing, so callers must
    ''' check the result before using it.
    ''' </summary>
    Public Function SolarLimitDataLookup(ByVal Weather As WeatherFileEnum) As SolarLimitData
        Select Case Weather
            Case WeatherFileEnum.Belfast
                Return New SolarLimitData(2165431.39, 240.6, 12932459.88, 32.33, 16822206.69, 42.06)
            Case WeatherFileEnum.Birmingham
                Return New SolarLimitData(2222982.19, 247.0, 13300694.23, 33.25, 17321684.39, 43.3)
            Case WeatherFileEnum.Cardiff
                Return New SolarLimitData(2301489.63, 255.72, 14526163.01, 36.32, 18919384.99, 47.3)
            Case WeatherFileEnum.Edinburgh
                Return New SolarLimitData(2121799.34, 235.76, 12296082.98, 30.74, 15982337.78, 39.96)
            Case WeatherFileEnum.Glasgow
                Return New SolarLimitData(2086220.33, 231.8, 12800414.66, 32, 16636040.12, 41.59)
            Case WeatherFileEnum.Leeds
                Return New SolarLimitData(2252424.81, 250.27, 12833093.53, 32.08, 16682830.41, 41.71)
            Case WeatherFileEnum.London
                Return New SolarLimitData(2355529.26, 261.73, 13757599.25, 34.39, 17913699.68, 44.78)
            Case WeatherFileEnum.Manchester
                Return New SolarLimitData(2163617.34, 240.4, 13146924.88, 32.87, 17101610.25, 42.75)
            Case WeatherFileEnum.Newcastle
                Return New SolarLimitData(2054114.51, 228.23, 12467083.16, 31.17, 16215418.82, 40.54)
            Case WeatherFileEnum.Norwich
                Return New SolarLimitData(2419922.98, 268.88, 14100518.33, 35.25, 18330411.4, 45.83)
            Case WeatherFileEnum.Nottingham
                Return New SolarLimitData(2392874.71, 265.87, 13852668.49, 34.63, 18023422.84, 45.06)
            Case WeatherFileEnum.Plymouth
                Return New SolarLimitData(2327650.78, 258.63, 14157097.44, 35.39, 18448262.01, 46.12)
            Case WeatherFileEnum.Southampton
                Return New SolarLimitData(2241092.87, 249.01, 13827496.12, 34.57, 18008567.14, 45.02)
            Case WeatherFileEnum.Swindon
                Return New SolarLimitData(2383851.29, 264.87, 14067076.45, 35.17, 18320293.56, 45.8)
            Case Else
                Return Nothing
        End Select

    End Function

#End Region
#Region "Core Default Enums"

    ''' <summary>
    ''' Finds the heating group of the system's coil, using the first member's coil for member-based
    ''' systems, and follows that group's circuit to a fuel source. The FuelType is returned boxed
    ''' as Object. Any path that cannot reach a boiler or CHP fuel source returns
    ''' FuelType.Unassigned.
    ''' </summary>
    Public Function GetFirstHeatingFuelType(ByVal _system As HVACSystem) As Object
        Dim rd As FuelType = Nothing
        Dim hg As HeatGroup = Nothing
        Select Case _system.Type
            Case SystemType.sysCAVReheat
                hg = DirectCast(_system, sysCAVReheat).HeatingCoil.HeatingGroup
            Case SystemType.sysCAVRooftop
                ' Only Members(0) is inspected, here and in every other Members(0) case, so later
                ' members with different heating groups do not affect the result. These cases
                ' expect the system to have at least one member.
                hg = DirectCast(DirectCast(_system, sysCAVRooftop).Members(0), sysCAVRooftopMember).HeatingCoil.HeatingGroup
            Case SystemType.sysCAVTerminal
                hg = DirectCast(_system, sysCAVTerminal).HeatingCoil.HeatingGroup
            Case SystemType.sysChilledCeilingChilledBeam
                hg = DirectCast(DirectCast(_system, sysChilledCeilingChilledBeam).Members(0), sysChilledCeilingChilledBeamMember).HeatingCoil.HeatingGroup
            Case SystemType.sysDisplacementVent
                hg = DirectCast(DirectCast(_system, sysDisplacementVent).Members(0), sysDisplacementVentMember).HeatingCoil.HeatingGroup
            Case SystemType.sysExtractOnly
                ' Option Strict Off allows this narrowing assignment without DirectCast. Only
                ' radiator zone heating is followed, as in the MechVent and NatVent cases; any
                ' other zone heating component leaves hg as Nothing and the result as Unassigned.
                Dim s As sysExtractOnlyMember = DirectCast(_system, sysExtractOnly).Members(0)
                If s.ZoneHeating.ComponentType = ComponentType.Radiator Then
                    hg = s.ZoneHeating.Group
                End If
            Case SystemType.sysFancoil
                hg = DirectCast(DirectCast(_system, sysFancoil).Members(0), sysFancoilMember).HeatingCoil.HeatingGroup
            Case SystemType.sysFATVAV
                hg = DirectCast(_system, sysFATVAV).HeatingCoil.HeatingGroup
            Case SystemType.sysMechVent
                Dim s As sysMechVentMember = DirectCast(_system, sysMechVent).Members(0)
                If s.ZoneHeating.ComponentType = ComponentType.Radiator Then
                    hg = s.ZoneHeating.Group
                End If
            Case SystemType.sysMechVentRecirc
                hg = DirectCast(_system, sysMechVentRecirc).HeatingCoil.HeatingGroup
            Case SystemType.sysMixedMode
                hg = DirectCast(DirectCast(_system, sysMixedMode).Members(0), sysMixedModeMember).HeatingCoil.HeatingGroup
            Case SystemType.sysNatVent
                Dim s As sysNatVentMember = DirectCast(_system, sysNatVent).Members(0)
                If s.ZoneHeating.ComponentType = ComponentType.Radiator Then
                    hg = s.ZoneHeating.Group
                End If
            Case SystemType.sysUnassigned
                Return FuelType.Unassigned
            Case SystemType.sysVAV
                hg = DirectCast(_system, sysVAV).HeatingCoil.HeatingGroup
            Case SystemType.sysVRF
                hg = DirectCast(DirectCast(_system, sysVRF).Members(0), sysVRFMember).HeatingCoil.HeatingGroup
            Case SystemType.sysVRFMechVent
                hg = DirectCast(DirectCast(_system, sysVRFMechVent).Members(0), sysVRFMechVentMember).HeatingCoil.HeatingGroup
            Case Else
                Return FuelType.Unassigned
        End Select

        ' This is reached for the three ventilation types when the first member has no radiator,
        ' and for any coil whose HeatingGroup is Nothing.
        If hg Is Nothing Then Return FuelType.Unassigned
        Dim c As BaseCircuit = hg.Circuit
        Select Case c.Type
            Case tpdxEnums.CircuitType.H_BoilerPort
                ' Both boiler circuit types report the fuel of their boiler's first profile,
                ' BoilerProfiles(0); the other profiles are not consulted.
                rd = DirectCast(c, hcircBoilerPort).Boiler.BoilerProfiles(0).FuelSource.Type
            Case tpdxEnums.CircuitType.H_OneBoiler
                rd = DirectCast(c, hcircOneBoiler).Boiler.BoilerProfiles(0).FuelSource.Type
            Case tpdxEnums.CircuitType.H_BoilerCHPPort
                ' A boiler-and-CHP circuit reports the CHP unit's fuel source, not a boiler's.
                rd = DirectCast(c, hcircBoilerCHPPort).CHP.FuelSource.Type
            ' Any other circuit type yields Unassigned.
            Case Else
                Return FuelType.Unassigned
        End Select
        Return rd
    End Function
    ''' <summary>
    ''' Finds the cool group of the system's cooling coil, using the first member's coil for
    ''' member-based systems, and reads a fuel from that group's circuit. It returns
    ''' FuelType.Unassigned for system types without a cooling coil here, for unknown types, for a
    ''' missing group, and for any circuit other than a single chiller.
    ''' </summary>
    Public Function GetFirstCoolingFuelType(ByVal _system As HVACSystem) As Object

        Dim cg As CoolGroup
        Select Case _system.Type
            Case SystemType.sysCAVReheat
                cg = DirectCast(_system, sysCAVReheat).CoolingCoil.CoolGroup
            Case SystemType.sysCAVRooftop
                cg = DirectCast(DirectCast(_system, sysCAVRooftop).Members(0), sysCAVRooftopMember).CoolingCoil.CoolGroup
            Case SystemType.sysCAVTerminal
                cg = DirectCast(_system, sysCAVTerminal).CoolingCoil.CoolGroup
            Case SystemType.sysChilledCeilingChilledBeam
                cg = DirectCast(DirectCast(_system, sysChilledCeilingChilledBeam).Members(0), sysChilledCeilingChilledBeamMember).CoolingCoil.CoolGroup
            Case SystemType.sysDisplacementVent
                cg = DirectCast(DirectCast(_system, sysDisplacementVent).Members(0), sysDisplacementVentMember).CoolingCoil.CoolGroup
            ' The types that return directly here are the only ones that skip assigning cg, so cg
            ' is always set before the Nothing check below.
            Case SystemType.sysExtractOnly
                Return FuelType.Unassigned
            Case SystemType.sysFancoil
                cg = DirectCast(DirectCast(_system, sysFancoil).Members(0), sysFancoilMember).CoolingCoil.CoolGroup
            Case SystemType.sysFATVAV
                cg = DirectCast(_system, sysFATVAV).CoolingCoil.CoolGroup
            Case SystemType.sysMechVent
                Return FuelType.Unassigned
            Case SystemType.sysMechVentRecirc
                Return FuelType.Unassigned
            Case SystemType.sysMixedMode
                cg = DirectCast(DirectCast(_system, sysMixedMode).Members(0), sysMixedModeMember).CoolingCoil.CoolGroup
            Case SystemType.sysNatVent
                Return FuelType.Unassigned
            Case SystemType.sysUnassigned
                Return FuelType.Unassigned
            Case SystemType.sysVAV
                cg = DirectCast(_system, sysVAV).CoolingCoil.CoolGroup
            Case SystemType.sysVRF
                cg = DirectCast(DirectCast(_system, sysVRF).Members(0), sysVRFMember).CoolingCoil.CoolGroup
            Case SystemType.sysVRFMechVent
                cg = DirectCast(DirectCast(_system, sysVRFMechVent).Members(0), sysVRFMechVentMember).CoolingCoil.CoolGroup
            Case Else
                Return FuelType.Unassigned
        End Select
        If cg Is Nothing Then Return FuelType.Unassigned

        Dim c As BaseCircuit = cg.Circuit
        'just doing compressor fuel, not sure what else used for cooling
        Dim ft As FuelType
        Select Case c.Type
            Case tpdxEnums.CircuitType.C_OneChiller
                ' Only the first chiller profile's fuel source is read.
                ft = DirectCast(c, ccircOneChiller).Chiller.ChillerProfiles(0).FuelSource.Type
            Case Else
                Return FuelType.Unassigned
        End Select
        Return ft
    End Function
#End Region
End Class
