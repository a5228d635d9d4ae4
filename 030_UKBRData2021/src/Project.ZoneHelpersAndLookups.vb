' Partial Project class with helpers for zone HVAC classification, air infiltration lookup, solar
' limit data, first heating and cooling fuel types, and CHP quality index calculation. The zone
' checks find the TPDx zone with the same GUID in myProject.Building.TPDxSource.Zones, then
' classify it by the type of its HVAC system. AverageInfiltrationRate refills the shared
' LookupTable on every call through FillLookupTable, FillFiveLookupCells and FillLookupCell, then
' reads a cell directly or interpolates between two columns. SolarLimitDataLookup depends on the
' Country setting, while the fuel and CHP helpers work only on their arguments.
Imports System.Linq
Imports System
Imports TPDx2021
Imports UKBRData2021.tpdxEnums
Imports UKBRData2021.HelperClasses
Imports Tas3D

Partial Public Class Project
  Implements TPDx2021.IXmlSerialise


#Region " Zone running helper functions "
  ''' <summary>
  ''' Returns True only when a TPDx zone with the same GUID exists and IsTPDxZoneHeatedOnly accepts
  ''' its system; a zone with no match returns False.
  ''' </summary>
  Public Function IsZoneHeatedOnly(myZone As Zone) As Boolean

    Dim bFound As Boolean = False

    ' The dictionary is rebuilt from every TPDx zone on each call, and ToDictionary throws
    ' ArgumentException if two TPDx zones share a GUID.
    Dim tpdxZoneDict As Dictionary(Of String, TPDx2021.Zone) = myProject.Building.TPDxSource.Zones.ToDictionary(Function(x) x.GUID)
    Dim tpdxZone As TPDx2021.Zone = Nothing
    If tpdxZoneDict.ContainsKey(myZone.GUID) Then
      tpdxZone = tpdxZoneDict.Item(myZone.GUID)
      If tpdxZone IsNot Nothing Then
        bFound = IsTPDxZoneHeatedOnly(tpdxZone)
      End If
    End If

    Return bFound
  End Function


  ''' <summary>
  ''' Same GUID lookup as IsZoneHeatedOnly, but it delegates to the narrower
  ''' IsTPDxZoneHeatedAndNatVent test.
  ''' </summary>
  Public Function IsZoneHeatedAndNatVent(myZone As Zone) As Boolean
    Dim bFound As Boolean = False

    Dim tpdxZoneDict As Dictionary(Of String, TPDx2021.Zone) = myProject.Building.TPDxSource.Zones.ToDictionary(Function(x) x.GUID)
    Dim tpdxZone As TPDx2021.Zone = Nothing

    If tpdxZoneDict.ContainsKey(myZone.GUID) Then
      tpdxZone = tpdxZoneDict.Item(myZone.GUID)
      If tpdxZone IsNot Nothing Then
        bFound = IsTPDxZoneHeatedAndNatVent(tpdxZone)
      End If
    End If

    Return bFound
  End Function


  ''' <summary>
  ''' Accepts six system types: mechanical vent, extract only, mechanical vent with recirculation,
  ''' both natural vent types, and unassigned. Any other type, or a zone with no system, gives
  ''' False. tpdxZone itself must not be Nothing, because its System property is read directly.
  ''' </summary>
  Public Function IsTPDxZoneHeatedOnly(tpdxZone As TPDx2021.Zone) As Boolean
    Dim bFound As Boolean = False

    If tpdxZone.System IsNot Nothing Then
      Select Case tpdxZone.System.Type
        Case TPDx2021.tpdxEnums.SystemType.sysMechVent
          bFound = True

        Case TPDx2021.tpdxEnums.SystemType.sysExtractOnly
          bFound = True

        Case TPDx2021.tpdxEnums.SystemType.sysMechVentRecirc
          bFound = True

        Case TPDx2021.tpdxEnums.SystemType.sysNatVent
          bFound = True

        Case TPDx2021.tpdxEnums.SystemType.sysUnassigned
          bFound = True

        Case TPDx2021.tpdxEnums.SystemType.eNatVent
          bFound = True

      End Select
    End If

    Return bFound
  End Function

  ''' <summary>
  ''' Accepts only sysNatVent and sysUnassigned, so every zone it accepts is also accepted by
  ''' IsTPDxZoneHeatedOnly, but not the reverse.
  ''' </summary>
  Public Function IsTPDxZoneHeatedAndNatVent(tpdxZone As TPDx2021.Zone) As Boolean
    Dim bFound As Boolean = False

    If tpdxZone.System IsNot Nothing Then
      Select Case tpdxZone.System.Type
        Case TPDx2021.tpdxEnums.SystemType.sysNatVent
          bFound = True
        Case TPDx2021.tpdxEnums.SystemType.sysUnassigned
          bFound = True

      End Select
    End If

    Return bFound
  End Function

#End Region

  ''' <summary>
  ''' Stores one AP and AIR pair in LookupTable. AP picks the column and intSubTable picks the row.
  ''' </summary>
  Private Sub FillLookupCell(ByVal intSubTable As Integer, ByVal AP As Double, ByVal [AIR] As Double)
    Dim AP_COLUMN As Integer
    ' Int truncates AP, so 7.9 is treated as 7 and goes to column 3. Values outside the five
    ' listed ones fall to column 0.
    Select Case Int(AP)
      Case 20
        AP_COLUMN = 1
      Case 10
        AP_COLUMN = 2
      Case 7
        AP_COLUMN = 3
      Case 5
        AP_COLUMN = 4
      Case 3
        AP_COLUMN = 5
      Case Else
        AP_COLUMN = 0
    End Select

    LookupTable(intSubTable, AP_COLUMN).AIR = AIR
    LookupTable(intSubTable, AP_COLUMN).AP = AP

  End Sub

  ''' <summary>
  ''' Writes the rates for AP 20, 10, 7, 5 and 3 into columns 1 to 5 of one row, in that order.
  ''' </summary>
  Private Sub FillFiveLookupCells(ByVal intSubTable As Integer, ByVal at20 As Double, ByVal at10 As Double, ByVal at7 As Double, ByVal at5 As Double, ByVal at3 As Double)
    FillLookupCell(intSubTable, 20, at20)
    FillLookupCell(intSubTable, 10, at10)
    FillLookupCell(intSubTable, 7, at7)
    FillLookupCell(intSubTable, 5, at5)
    FillLookupCell(intSubTable, 3, at3)
  End Sub

  ''' <summary>
  ''' Fills rows 0 to 37, each with five AIR values ordered by AP from 20 down to 3. Column 0 of
  ''' each row is never passed to FillLookupCell from here.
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
  ''' intSubTable must be one of the rows 0 to 37 filled by FillLookupTable. For sub-table 0, AP 10
  ''' returns 0.45 directly, and AP 15 is interpolated as described below.
  ''' </summary>
  Public Function AverageInfiltrationRate(ByVal intSubTable As Integer, ByVal AP As Double) As Double
    ' Runs on every call, so the table is always reset to the fixed values before it is read.
    FillLookupTable()

    Dim AP_COLUMN As Integer
    ' Compares the Double exactly, so only the whole values 20, 10, 7, 5 and 3 read a cell
    ' directly. Any other AP, such as 7.5, takes the interpolation path.
    Select Case AP
      Case 20
        AP_COLUMN = 1
      Case 10
        AP_COLUMN = 2
      Case 7
        AP_COLUMN = 3
      Case 5
        AP_COLUMN = 4
      Case 3
        AP_COLUMN = 5
      Case Else
        AP_COLUMN = -1
    End Select

    'range amendment - input            begin
    If AP_COLUMN = -1 Then
      Dim NAextremes As Double
      Dim HAextremes As Double
      Dim NAfactor As Double
      Dim HAfactor As Integer
      Dim NAupper As Integer
      Dim NAlower As Integer
      Dim HAupper As Double
      Dim HAlower As Double

      ' For AP above 20 it reuses the 10-to-20 pair and extends that line past 20. For sub-table 0
      ' at AP 30: (30 - 10) / (20 - 10) = 2, then 2 * (0.9 - 0.45) + 0.45 = 1.35.
      If AP > 20 Then
        NAupper = 2
        NAlower = 1
      End If
      If AP < 20 And AP > 10 Then
        NAupper = 2
        NAlower = 1
      End If
      ' Each band sets NAupper to the column of the lower AP bound and NAlower to the column of
      ' the higher one. For example, AP 8 uses column 3 (AP 7) and column 2 (AP 10).
      If AP < 10 And AP > 7 Then
        NAupper = 3
        NAlower = 2
      End If
      If AP < 7 And AP > 5 Then
        NAupper = 4
        NAlower = 3
      End If
      If AP < 5 And AP > 3 Then
        NAupper = 5
        NAlower = 4
      End If
      ' Below 3, the pair is column 0 and column 5.
      If AP < 3 And AP >= 0 Then

        NAupper = 0
        NAlower = 5
      End If
      ' NAextremes is the AP at the lower bound and HAextremes the AP at the upper bound; both are
      ' read back from the table rather than written as constants.
      NAextremes = LookupTable(intSubTable, NAupper).AP
      HAextremes = LookupTable(intSubTable, NAlower).AP

      ' NAfactor is the fraction of the way from the lower AP to the upper AP. AP 8 gives (8 - 7)
      ' / (10 - 7) = 1/3.
      NAfactor = (AP - NAextremes) / (HAextremes - NAextremes)

      HAupper = LookupTable(intSubTable, NAupper).AIR
      HAlower = LookupTable(intSubTable, NAlower).AIR

      ' Linear interpolation from the AIR at the lower AP. For sub-table 0 at AP 8: 1/3 * (0.45 -
      ' 0.3) + 0.3 = 0.35. At AP 15: 0.5 * (0.9 - 0.45) + 0.45 = 0.675.
      AverageInfiltrationRate = NAfactor * (HAlower - HAupper) + HAupper
    Else
      AverageInfiltrationRate = LookupTable(intSubTable, AP_COLUMN).AIR
    End If
    'range amendment - input          end


  End Function

  ''' <summary>
  ''' Returns a SolarLimitData picked first by the project's Country and then by the weather file.
  ''' The three numbers for each case are fixed constants passed to the SolarLimitData constructor.
  ''' </summary>
  Public Function SolarLimitDataLookup(ByVal Weather As WeatherFile) As SolarLimitData
    Select Case Country
      Case CountryType.England
        Select Case Weather
          Case WeatherFile.Belfast
            Return New SolarLimitData(1291832, 7657386, 7563142)
          Case WeatherFile.Birmingham
            Return New SolarLimitData(1374360, 8129241, 8031835)
          Case WeatherFile.Cardiff
            Return New SolarLimitData(1443461, 8747890, 8641980)
          Case WeatherFile.Edinburgh
            Return New SolarLimitData(1250569, 7037342, 6947762)
          Case WeatherFile.Glasgow
            Return New SolarLimitData(1269693, 7510975, 7416625)
          Case WeatherFile.Leeds
            Return New SolarLimitData(1353925, 8041553, 7942080)
          Case WeatherFile.London
            Return New SolarLimitData(1413073, 8364639, 8262633)
          Case WeatherFile.Manchester
            Return New SolarLimitData(1285228, 7784992, 7689906)
          Case WeatherFile.Newcastle
            Return New SolarLimitData(1192529, 7143353, 7055695)
          Case WeatherFile.Norwich
            Return New SolarLimitData(1471055, 8504966, 8400371)
          Case WeatherFile.Nottingham
            Return New SolarLimitData(1370061, 7933257, 7834989)
          Case WeatherFile.Plymouth
            Return New SolarLimitData(1457831, 8953403, 8846087)
          Case WeatherFile.Southampton
            Return New SolarLimitData(1494281, 8946251, 8839018)
          Case WeatherFile.Swindon
            Return New SolarLimitData(1355938, 7988802, 7892472)
          Case Else
            ' A weather file not listed for England leaves the outer Select, so the function ends
            ' without an explicit Return.
            Exit Select
        End Select
      Case CountryType.Wales
        Select Case Weather
          Case WeatherFile.Cardiff
            ' Cardiff under Wales has the same first value as under England, but different second
            ' and third values.
            Return New SolarLimitData(1443461, 10896670, 9569771)
          Case Else
            ' Any other weather file under Wales shows a message box and returns Nothing, so
            ' callers must handle a Nothing result.
            MsgBox("Welsh Regulations must use Cardiff Weather Data.")
            Return Nothing
        End Select
      Case CountryType.Scotland
        Select Case Weather
          Case WeatherFile.Glasgow
            ' Glasgow under Scotland shares the first two values with England and differs only in
            ' the third.
            Return New SolarLimitData(1269693, 7510975, 16598110)
          Case Else
            MsgBox("Scottish Regulations must use Glasgow Weather Data.")
            Return Nothing
        End Select
      Case Else
        ' Countries other than England, Wales and Scotland throw NotImplementedException.
        Throw New NotImplementedException
    End Select
  End Function

  ''' <summary>
  ''' No return type is declared, so the FuelType comes back as Object. Only the first member, or
  ''' the single system-level heating coil, is examined, so other members with different fuels are
  ''' ignored.
  ''' </summary>
  Public Function GetFirstHeatingFuelType(_system As TPDx2021.HVACSystem)
    Dim thisHeatType As TPDx2021.tpdxEnums.FuelType = TPDx2021.tpdxEnums.FuelType.Unassigned

    Dim heatGrp As TPDx2021.HeatGroup = Nothing

    Select Case _system.Type
      Case TPDx2021.tpdxEnums.SystemType.sysCAVReheat
        heatGrp = CType(_system, TPDx2021.sysCAVReheat).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysCAVRooftop
        ' Member-based systems cast Members(0), which requires at least one member to exist.
        heatGrp = CType(CType(_system, TPDx2021.sysCAVRooftop).Members(0), TPDx2021.sysCAVRooftopMember).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysCAVTerminal
        heatGrp = CType(_system, TPDx2021.sysCAVTerminal).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
        heatGrp = CType(CType(_system, TPDx2021.sysChilledCeilingChilledBeam).Members(0), TPDx2021.sysChilledCeilingChilledBeamMember).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysDisplacementVent
        heatGrp = CType(CType(_system, TPDx2021.sysDisplacementVent).Members(0), TPDx2021.sysDisplacementVentMember).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysExtractOnly
        ' Extract-only, mechanical vent and natural vent systems have a heating group only when
        ' the first member's zone heating component is a heat coil; otherwise heatGrp stays
        ' Nothing and the result is Unassigned.
        Dim mbrTpd As TPDx2021.sysExtractOnlyMember = CType(_system, TPDx2021.sysExtractOnly).Members(0)
        If mbrTpd.ZoneHeating.ComponentType = TPDx2021.tpdxEnums.ComponentType.HeatCoil Then
          heatGrp = CType(mbrTpd.ZoneHeating.Group, TPDx2021.HeatGroup)
        End If

      Case TPDx2021.tpdxEnums.SystemType.sysFancoil
        heatGrp = CType(CType(_system, TPDx2021.sysFancoil).Members(0), TPDx2021.sysFancoilMember).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysFATVAV
        heatGrp = CType(_system, TPDx2021.sysFATVAV).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysMechVent
        Dim mbrTpd As TPDx2021.sysMechVentMember = CType(_system, TPDx2021.sysMechVent).Members(0)
        If mbrTpd.ZoneHeating.ComponentType = TPDx2021.tpdxEnums.ComponentType.HeatCoil Then
          heatGrp = CType(mbrTpd.ZoneHeating.Group, TPDx2021.HeatGroup)
        End If

      Case TPDx2021.tpdxEnums.SystemType.sysMechVentRecirc
        heatGrp = CType(_system, TPDx2021.sysMechVentRecirc).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysMixedMode
        heatGrp = CType(CType(_system, TPDx2021.sysMixedMode).Members(0), TPDx2021.sysMixedModeMember).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysNatVent
        Dim mbrTpd As TPDx2021.sysNatVentMember = CType(_system, TPDx2021.sysNatVent).Members(0)
        If mbrTpd.ZoneHeating.ComponentType = TPDx2021.tpdxEnums.ComponentType.HeatCoil Then
          heatGrp = CType(mbrTpd.ZoneHeating.Group, TPDx2021.HeatGroup)
        End If

      Case TPDx2021.tpdxEnums.SystemType.sysUnassigned
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.eSysOther
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.sysVAV
        heatGrp = CType(_system, TPDx2021.sysVAV).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysVRF
        heatGrp = CType(CType(_system, TPDx2021.sysVRF).Members(0), TPDx2021.sysVRFMember).HeatingCoil.HeatingGroup
      Case TPDx2021.tpdxEnums.SystemType.sysVRFMechVent
        heatGrp = CType(CType(_system, TPDx2021.sysVRFMechVent).Members(0), TPDx2021.sysVRFMechVentMember).HeatingCoil.HeatingGroup
      Case Else
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
    End Select

    ' Covers both a coil with no heating group and the non-heat-coil branches above.
    If heatGrp Is Nothing Then
      Return TPDx2021.tpdxEnums.FuelType.Unassigned
    End If

    ' Only the boiler port, single boiler and boiler-CHP port circuits are resolved; every other
    ' circuit type returns Unassigned.
    Select Case heatGrp.Circuit.Type
      Case TPDx2021.tpdxEnums.CircuitType.H_BoilerPort
        ' Boiler circuits take the fuel from the first boiler profile only, while the CHP circuit
        ' takes it from the CHP's own fuel source.
        thisHeatType = (CType(heatGrp.Circuit, TPDx2021.hcircBoilerPort).Boiler.BoilerProfiles(0).FuelSource.Type)
      Case TPDx2021.tpdxEnums.CircuitType.H_OneBoiler
        thisHeatType = (CType(heatGrp.Circuit, TPDx2021.hcircOneBoiler).Boiler.BoilerProfiles(0).FuelSource.Type)
      Case TPDx2021.tpdxEnums.CircuitType.H_BoilerCHPPort
        thisHeatType = (CType(heatGrp.Circuit, TPDx2021.hcircBoilerCHPPort).CHP.FuelSource.Type)
      Case Else
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
    End Select

    Return thisHeatType

  End Function

  ''' <summary>
  ''' Returns Object, as GetFirstHeatingFuelType does. Systems without a cooling coil branch, namely
  ''' extract only, both mechanical vent types, natural vent, unassigned and other, return
  ''' Unassigned straight away.
  ''' </summary>
  Public Function GetFirstCoolingFuelType(_system As TPDx2021.HVACSystem)
    Dim thisCoolType As TPDx2021.tpdxEnums.FuelType = TPDx2021.tpdxEnums.FuelType.Unassigned
    Dim thisCoolGrp As TPDx2021.CoolGroup

    Select Case _system.Type
      Case TPDx2021.tpdxEnums.SystemType.sysCAVReheat
        thisCoolGrp = CType(_system, TPDx2021.sysCAVReheat).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysCAVRooftop
        thisCoolGrp = CType(CType(_system, TPDx2021.sysCAVRooftop).Members(0), TPDx2021.sysCAVRooftopMember).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysCAVTerminal
        thisCoolGrp = CType(_system, TPDx2021.sysCAVTerminal).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
        thisCoolGrp = CType(CType(_system, TPDx2021.sysChilledCeilingChilledBeam).Members(0), TPDx2021.sysChilledCeilingChilledBeamMember).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysDisplacementVent
        thisCoolGrp = CType(CType(_system, TPDx2021.sysDisplacementVent).Members(0), TPDx2021.sysDisplacementVentMember).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysExtractOnly
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.sysFancoil
        thisCoolGrp = CType(CType(_system, TPDx2021.sysFancoil).Members(0), TPDx2021.sysFancoilMember).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysFATVAV
        thisCoolGrp = CType(_system, TPDx2021.sysFATVAV).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysMechVent
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.sysMechVentRecirc
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.sysMixedMode
        thisCoolGrp = CType(CType(_system, TPDx2021.sysMixedMode).Members(0), TPDx2021.sysMixedModeMember).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysNatVent
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.sysUnassigned
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.eSysOther
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
      Case TPDx2021.tpdxEnums.SystemType.sysVAV
        thisCoolGrp = CType(_system, TPDx2021.sysVAV).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysVRF
        thisCoolGrp = CType(CType(_system, TPDx2021.sysVRF).Members(0), TPDx2021.sysVRFMember).CoolingCoil.CoolGroup
      Case TPDx2021.tpdxEnums.SystemType.sysVRFMechVent
        thisCoolGrp = CType(CType(_system, TPDx2021.sysVRFMechVent).Members(0), TPDx2021.sysVRFMechVentMember).CoolingCoil.CoolGroup
      Case Else
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
    End Select

    ' A coil with no cooling group gives Unassigned instead of failing when its Circuit is read
    ' below.
    If thisCoolGrp Is Nothing Then
      Return TPDx2021.tpdxEnums.FuelType.Unassigned
    End If
    ' Only single-chiller circuits are resolved, using the fuel of the first chiller profile.
    Select Case thisCoolGrp.Circuit.Type
      Case TPDx2021.tpdxEnums.CircuitType.C_OneChiller
        thisCoolType = CType(thisCoolGrp.Circuit, TPDx2021.ccircOneChiller).Chiller.ChillerProfiles(0).FuelSource.Type

      Case Else
        Return TPDx2021.tpdxEnums.FuelType.Unassigned
    End Select

    Return thisCoolType
  End Function

  ''' <summary>
  ''' Weighted sum X * Epower + Y * Eheat, returned as Object. For example, 249 * 0.3 + 115 * 0.5 =
  ''' 132.2.
  ''' </summary>
  Public Function CHPQICalc(ByVal X As Double, ByVal Epower As Double, ByVal Y As Double, ByVal Eheat As Double)
    Return (X * Epower + Y * Eheat)
  End Function

  ''' <summary>
  ''' TPCMW picks the X coefficient band for the fuel. Y is 115 for natural gas, biogas and LPG, and
  ''' 120 for both fuel oils.
  ''' </summary>
  Public Function CHPQILookup(ByVal TPCMW As Double, ByVal Epower As Double, ByVal Eheat As Double, ByVal fuel As TPDx2021.tpdxEnums.FuelType)
    Select Case fuel
      Case TPDx2021.tpdxEnums.FuelType.NaturalGas
        ' Case Is conditions are tested in order and the first match wins, so a TPCMW of exactly
        ' 10 uses 195 and 10.5 uses 191.
        Select Case TPCMW
          Case Is <= 1
            Return CHPQICalc(249, Epower, 115, Eheat)
          Case Is <= 10
            Return CHPQICalc(195, Epower, 115, Eheat)
          Case Is <= 25
            Return CHPQICalc(191, Epower, 115, Eheat)
          Case Is <= 50
            Return CHPQICalc(186, Epower, 115, Eheat)
          Case Is <= 100
            Return CHPQICalc(179, Epower, 115, Eheat)
          Case Is <= 200
            Return CHPQICalc(176, Epower, 115, Eheat)
          Case Is <= 500
            Return CHPQICalc(173, Epower, 115, Eheat)
          Case Else
            Return CHPQICalc(172, Epower, 115, Eheat)
        End Select

      Case TPDx2021.tpdxEnums.FuelType.Biogas
        ' Biogas and LPG share the same three bands: up to 1, up to 25, and above.
        Select Case TPCMW
          Case Is <= 1
            Return CHPQICalc(249, Epower, 115, Eheat)
          Case Is <= 25
            Return CHPQICalc(191, Epower, 115, Eheat)
          Case Else
            Return CHPQICalc(176, Epower, 115, Eheat)
        End Select

      Case TPDx2021.tpdxEnums.FuelType.LPG
        Select Case TPCMW
          Case Is <= 1
            Return CHPQICalc(249, Epower, 115, Eheat)
          Case Is <= 25
            Return CHPQICalc(191, Epower, 115, Eheat)
          Case Else
            Return CHPQICalc(176, Epower, 115, Eheat)
        End Select

      Case TPDx2021.tpdxEnums.FuelType.HeavyFuelOil
        Select Case TPCMW
          Case Is <= 1
            Return CHPQICalc(238, Epower, 120, Eheat)
          Case Is <= 25
            Return CHPQICalc(225, Epower, 120, Eheat)
          Case Else
            Return CHPQICalc(193, Epower, 120, Eheat)
        End Select

      Case TPDx2021.tpdxEnums.FuelType.LightFuelOil
        Select Case TPCMW
          Case Is <= 1
            Return CHPQICalc(329, Epower, 120, Eheat)
          Case Is <= 25
            Return CHPQICalc(299, Epower, 120, Eheat)
          Case Else
            Return CHPQICalc(193, Epower, 120, Eheat)
        End Select

      ' Fuels without a table, including an unassigned fuel, return -6666 instead of a calculated
      ' value.
      Case Else
        Return -6666
    End Select
  End Function

End Class
