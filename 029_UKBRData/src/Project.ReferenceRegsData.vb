' Builds the reference-building figures in the EPC data from a FileSet whose results come from the
' reference run. UpdateReferenceRegsData first sets every electricity fuel source's power factor
' correction to 1. It then sums the zone floor area per activity into a braced list and derives
' area-weighted envelope and air-permeability values. Finally it turns the annual consumption and
' demand results into per-square-metre values, plus CO2 and SER. HeatingOnlyTopLitException zeroes
' a by-reference value for some system types in roof-lit activities, and UpdateActualBRUKLData
' forwards to UpdateActualRegsData.
Option Strict Off
Option Explicit On

Imports TPDx
Imports Microsoft.VisualBasic.FileIO
Imports TPDx.tpdxEnums
Imports TPDx.HVAC
Imports System.Runtime.CompilerServices
Imports UKBRData.HelperClasses
Partial Public Class Project
    Implements TPDx.IXmlSerialise
    ''' <summary>
    ''' ppd is changed only when sysType is one of the seven listed systems and the activity lookup
    ''' finds a Roof_Lit activity. In every other case the caller's value comes back unchanged.
    ''' </summary>
    Public Sub HeatingOnlyTopLitException(ByVal sysType As tpdxEnums.SystemType, ByVal ActivityID As Integer, ByRef ppd As Double)

        Select Case sysType
            Case SystemType.VRF, SystemType.VRFNextGen, SystemType.Chilled_Beam, _
            SystemType.Displacement_Ventilation, SystemType.Natural_Ventilation, _
            SystemType.Demand_Control_VAV_DX, SystemType.Hybrid_Ventilation
                Dim myAct As ActivityData = Nothing
                ' The lookup may return Nothing; ppd is then left as it was.
                myAct = myProject.ActivityLookupv5_2(ActivityID)
                If Not myAct Is Nothing Then
                    If myAct.TopLitSideLit = LitType.Roof_Lit Then ppd = 0
                End If
            Case Else
        End Select
    End Sub

#Region "SBEM/NCM"
    ''' <summary>
    ''' Order matters here: floorArea from the zone loop is the divisor for every per-square-metre
    ''' value further down. The auxiliary array must be stored in the ResultSet before SBEMAuxRef is
    ''' read back into the ancillary total.
    ''' </summary>
    Public Sub UpdateReferenceRegsData(ByVal fs As FileSet)

        Dim floorArea As Double = 0
        Dim tmpData As BRUKL_BUILDING_DATA = EPCData.Building_DataReference

        ' This changes the template itself: every Electricity fuel source gets a correction of
        ' 1.0, and other fuel types are left untouched.
        For i = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            With fs.TPDxTemplate.Plantroom.FuelSources(i)
                Select Case .Type
                    Case tpdxEnums.FuelType.Electricity
                        .PowerFactorCorrection = 1.0
                End Select
            End With
        Next

        'TPD floor area
        Dim myBD As BRUKL_BUILDING_DATA = tmpData
        Dim occ_zone_sum As Double = 0
        Dim zonemult As Integer = 1
        ' There are 317 slots, indexed by ActivityID - 1000, so they cover exactly the IDs 1000 to
        ' 1316 that the filter below admits. Zones outside that range add nothing to any area
        ' total.
        Dim acts(316) As Double
        For Each [set] As SourceSet In Building.SourceSets
            For Each z As Zone In [set].Zones
                If z.ActivityID >= 1000 And z.ActivityID <= 1316 Then
                    ' Zones with no system, or whose system is excluded from export, are skipped
                    ' entirely.
                    If fs.TPDxTemplate.ZoneByGUID(z.GUID).System IsNot Nothing Then
                        If Not fs.TPDxTemplate.ZoneByGUID(z.GUID).System.ExcludeFromExport Then
                            zonemult = fs.TPDxTemplate.ZoneByGUID(z.GUID).System.Multiplicity
                            floorArea += z.Area * zonemult
                            ' acts and occ_zone_sum hold per-zone areas rounded with Math.Round
                            ' (midpoint goes to even, so 10.5 gives 10), while floorArea keeps the
                            ' unrounded sum.
                            acts(z.ActivityID - 1000) += Math.Round(z.Area * zonemult)
                            occ_zone_sum += Math.Round(z.Area * zonemult)
                        End If
                    End If
                End If
            Next
        Next
        fs.ResultSet.FloorArea = floorArea
        ' This corrects the rounding drift. For example, three zones of 10.4 m² round to 10 each,
        ' giving occ_zone_sum 30, but Math.Round(31.2) is 31, so diff is 1.
        Dim diff As Double = Math.Round(floorArea) - occ_zone_sum
        If diff <> 0 Then
            Dim adjval As Double = 0
            Dim adjloc As Integer = 0
            ' The strict > picks the activity with the largest rounded area, and on ties the
            ' lowest ID wins. If no slot is positive, the difference lands on index 0, which is
            ' activity 1000.
            For i As Integer = 0 To 316
                If acts(i) > 0 Then
                    If acts(i) > adjval Then
                        adjval = acts(i)
                        adjloc = i
                    End If
                End If
            Next
            ' After this step the listed activity areas sum to Math.Round(floorArea).
            acts(adjloc) += diff
        End If
        ' This produces pairs of activity ID and rounded area in ascending ID order, for example
        ' "{1000, 250, 1003, 120}". Activities with no area are omitted, and no zones gives "{}".
        myBD.ACT_AREA = "{"
        For k As Integer = 0 To 316
            If acts(k) > 0 Then
                ' The last character is checked so that the ", " separator goes only between pairs
                ' and never after the opening brace.
                If myBD.ACT_AREA.Last <> "{" Then
                    myBD.ACT_AREA &= ", "
                End If
                myBD.ACT_AREA &= (k + 1000) & ", " & CInt(Math.Round(acts(k)))
            End If
        Next
        myBD.ACT_AREA &= "}"

        myBD.ANALYSIS = epcAnalysis.REFERENCE

        Dim floorAreaExt As Double = 0
        Dim thermalUaExt As Double = 0
        Dim wm2kAreaExt As Double = 0
        Dim alphaThermalUaProduct As Double = 0
        Dim referenceVolume As Double = 0
        Dim volumeAreaProduct As Double = 0
        Dim airPermeabilityAreaProduct As Double = 0

        For Each s As SourceSet In Building.SourceSets
            floorAreaExt += s.ActualAreaExt
            thermalUaExt += (s.NotionalAreaExt * s.NotionalWPerK)
            wm2kAreaExt += (s.NotionalAreaExt * s.NotionalWPerM2K)
            alphaThermalUaProduct += (s.NotionalAreaExt * s.NotionalAlpha)
            ' This uses =, not +=, so after the loop the variable holds the last source set's
            ' value. That value survives only if referenceVolume stays 0.
            airPermeabilityAreaProduct = s.GetAirPermeability(BuildFileType.Reference)
            ' Source sets with zero ReferenceAreaExt are left out of the volume weighting, which
            ' avoids dividing by zero.
            If s.ReferenceAreaExt <> 0 Then
                ' Each set is weighted by TotalVolume / ReferenceAreaExt. With weights 2 and 3 and
                ' permeabilities 5 and 10, the result at the end is (10 + 30) / 5 = 8.
                referenceVolume += (s.TotalVolume / s.ReferenceAreaExt)
                volumeAreaProduct += (s.GetAirPermeability(BuildFileType.Reference) * (s.TotalVolume / s.ReferenceAreaExt))
            End If
        Next

        ' The notional sums are divided by the summed ActualAreaExt, not by the notional area. For
        ' example, NotionalAreaExt 100 with NotionalWPerK 0.5 over ActualAreaExt 200 gives 0.25.
        ' Zero actual area gives 0 instead of a division.
        Dim thermaluaAreaExt As Double = If(floorAreaExt = 0, 0.0, thermalUaExt / floorAreaExt)
        Dim wm2kAreaExt1 As Double = If(floorAreaExt = 0, 0.0, wm2kAreaExt / floorAreaExt)
        Dim alpha As Double = 0
        If floorAreaExt = 0 Then
            alpha = 0
        Else
            alpha = alphaThermalUaProduct / floorAreaExt
        End If
        If referenceVolume <> 0 Then
            airPermeabilityAreaProduct = volumeAreaProduct / referenceVolume
        End If

        ' AREA takes the unrounded floor area, whereas ACT_AREA carries the rounded per-activity
        ' values.
        myBD.AREA = floorArea
        myBD.AREA_EXT = floorAreaExt
        myBD.WEATHER = Me.Building.WeatherFile
        myBD.Q50_INF = airPermeabilityAreaProduct
        myBD.BUILDING_WPerK = thermaluaAreaExt
        myBD.BUILDING_WPerM2K = wm2kAreaExt1
        myBD.BUILDING_ALPHA = alpha
        ' Every per-area energy figure is reset here. Most are assigned again through tmpData
        ' after the results are summed, while DISTRICT_HEATING, PVS, WIND, CHP, SES and HEAT_PUMP
        ' stay 0.
        myBD.KWHPerM2_HEAT = 0
        myBD.KWHPerM2_COOL = 0
        myBD.KWHPerM2_AUX = 0
        myBD.KWHPerM2_LIGHT = 0
        myBD.KWHPerM2_DHW = 0
        myBD.KWHPerM2_EQUP = 0
        myBD.KWHPerM2_NATGAS = 0
        myBD.KWHPerM2_LPG = 0
        myBD.KWHPerM2_BIOGAS = 0
        myBD.KWHPerM2_OIL = 0
        myBD.KWHPerM2_COAL = 0
        myBD.KWHPerM2_ANTHRACITE = 0
        myBD.KWHPerM2_SMOKELESS = 0
        myBD.KWHPerM2_DUELFUEL = 0
        myBD.KWHPerM2_BIOMASS = 0
        myBD.KWHPerM2_SUPELEC = 0
        myBD.KWHPerM2_WASTEHEAT = 0
        myBD.KWHPerM2_DISTRICT_HEATING = 0
        myBD.KWHPerM2_DISP = 0
        myBD.KWHPerM2_PVS = 0
        myBD.KWHPerM2_WIND = 0
        myBD.KWHPerM2_CHP = 0
        myBD.KWHPerM2_SES = 0
        myBD.KWHPerM2_HEAT_PUMP = 0
        myBD.KWHPerM2_HEAT_DEMAND = 0
        myBD.KWHPerM2_COOL_DEMAND = 0
        myBD.KWHPerM2_DEMAND_ALL = 0
        myBD.KWHPerM2_CONSUM_ALL = 0
        myBD.KGPerM2_CO2 = 0

        ' Only the local variable is cleared; tmpData and EPCData.Building_DataReference are
        ' unaffected.
        myBD = Nothing

        'DHW Non-elec
        Dim Total_Gas_Ref As Single = 0
        Dim Total_LPG_Ref As Single = 0
        Dim Total_Bio_Ref As Single = 0
        Dim Total_Oil_Ref As Single = 0
        Dim Total_Coal_Ref As Single = 0
        Dim Total_Anthracite_Ref As Single = 0
        Dim Total_Smokeless_Ref As Single = 0
        Dim Total_DuelFuel_Ref As Single = 0
        Dim Total_Biomass_Ref As Single = 0

        ' Electricity is split by fuel type: Electricity goes to Total_Elec_Ref, DirectElectric to
        ' the displacement total, and DisplacedElectricity to the CHP total.
        Dim Total_Elec_Ref As Single = 0
        Dim Total_Elec_Displacement_Ref As Single = 0
        Dim Total_Elec_CHP_Ref As Single = 0



        Dim bTotal_Elec_Heating As Single = 0
        Dim bTotal_Elec_Cooling As Single = 0
        Dim bTotal_Elec_DHW As Single = 0
        Dim bTotal_Elec_Lighting As Single = 0
        Dim bTotal_Elec_Displacement As Single = 0
        Dim bTotal_Elec_Ancillary_consumption As Single = 0
        Dim bTotal_Elec_Equipment As Single = 0
        Dim Elec_Heat_Demand As Single = 0
        Dim Elec_Cool_Demand As Single = 0
        Dim Total_Demand As Single = 0
        Dim Total_Consumption As Single = 0
        ' There is one slot per month, 0 to 11, filled in the same order as the lookup's
        ' MonthlyHours.
        Dim Occupant_Auxiliary_Power_Load_Elec(11) As Single

        For Each s As HVACSystem In fs.TPDxTemplate.Systems
            If Not s.ExcludeFromExport Then
                'determine Sys Heat & T hours from HVAC Template zones if heating system is indicated as the SBEM heat pump
                '------------------------------------------------------------------------------------------------
                ' Include Change Requests 17-Feb-2009 for the Electrically-driven heating systems and
                ' the calculation of Sys Heat & T hours
                '------------------------------------------------------------------------------------------------
                For Each hsm As HVACSystemMember In s.Members
                    Dim thisZone As TPDx.Zone = hsm.Zone
                    Dim thisUKBRZone As Zone = Me.Building.GetZoneByGUID(thisZone.GUID)
                    Dim a As Double = thisUKBRZone.Area
                    ' A zone whose activity has no hour data adds nothing to any month.
                    Dim hourData As Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv5_2(thisUKBRZone.ActivityID)
                    If Not hourData Is Nothing Then
                        For i As Integer = 0 To 11
                            Dim absVal As Integer = hourData.MonthlyHours(i)
                            ' The fan term is hours × ReferenceFPS × multiplicity, and the
                            ' occupant term is hours × area × 0.61 × multiplicity. For example,
                            ' 200 hours, 50 m² and multiplicity 2 give an occupant term of 12200.
                            Dim fan As Double = absVal * thisUKBRZone.ReferenceFPS * s.Multiplicity
                            Dim occ As Double = absVal * a * 0.61 * s.Multiplicity
                            Occupant_Auxiliary_Power_Load_Elec(i) += (fan + occ)
                        Next
                    End If
                Next
            End If
        Next
        ' This must run before SBEMAuxRef is read into the ancillary total below.
        fs.ResultSet.SetSBEMAuxRef(Occupant_Auxiliary_Power_Load_Elec)

        ' The fan and pump loads are set to zero, so the only ancillary consumption added below is
        ' SBEMAuxRef.
        fs.ResultSet.AncillaryFanLoad = 0
        fs.ResultSet.AncillaryPumpLoad = 0

        ' Each fuel type adds element 0 of its annual consumption, and two sources of the same
        ' type accumulate. Wood feeds Total_Bio_Ref while Biomass has its own total, and types not
        ' listed are ignored.
        For i As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            Dim myFS As FuelSource = fs.TPDxTemplate.Plantroom.FuelSources(i)
            Select Case myFS.Type
                Case FuelType.Antracite
                    Total_Anthracite_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.Oil
                    Total_Oil_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.LPG
                    Total_LPG_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.Gas
                    Total_Gas_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.Electricity
                    Total_Elec_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.DirectElectric
                    'Dir acting electric heating system is treated as a presence of a DisplaceElec source 
                    Total_Elec_Displacement_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.DisplacedElectricity
                    Total_Elec_CHP_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.Coal
                    Total_Coal_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.Wood
                    Total_Bio_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.Smokeless_Coal
                    Total_Smokeless_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case FuelType.DuelFuel
                    Total_DuelFuel_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
                Case tpdxEnums.FuelType.Biomass
                    Total_Biomass_Ref += fs.ResultSet.ConsumptionByFuelSource(myFS, ResultTimeStepType.Annual)(0)
            End Select
        Next

        ' Each result category is reduced to the sum of its items' annual values.
        For Each r As ResultItem In fs.ResultSet.Heating
            bTotal_Elec_Heating += r.AnnualValue
        Next
        For Each r As ResultItem In fs.ResultSet.Cooling
            bTotal_Elec_Cooling += r.AnnualValue
        Next
        For Each r As ResultItem In fs.ResultSet.DHW
            bTotal_Elec_DHW += r.AnnualValue
        Next
        For Each r As ResultItem In fs.ResultSet.Lighting
            bTotal_Elec_Lighting += r.AnnualValue
        Next
        For Each r As ResultItem In fs.ResultSet.DisplacedElectricity
            bTotal_Elec_Displacement += r.AnnualValue
        Next
        For Each r As ResultItem In fs.ResultSet.Equipment
            bTotal_Elec_Equipment += r.AnnualValue
        Next

        ' Only heating and cooling demand items are counted; any other demand type is skipped.
        For Each d As DemandItem In fs.ResultSet.Demand
            Select Case d.type
                Case DemandType.Heating
                    Elec_Heat_Demand += d.AnnualValue

                Case DemandType.Cooling
                    Elec_Cool_Demand += d.AnnualValue
            End Select
        Next

        bTotal_Elec_Ancillary_consumption += fs.ResultSet.SBEMAuxRef

        ' Each total is divided by 1000 and then by floor area to give the KWHPerM2 fields. For
        ' example, 500000 over 250 m² gives 2.
        Total_Gas_Ref = Total_Gas_Ref / 1000 / floorArea
        Total_LPG_Ref = Total_LPG_Ref / 1000 / floorArea
        Total_Bio_Ref = Total_Bio_Ref / 1000 / floorArea
        Total_Oil_Ref = Total_Oil_Ref / 1000 / floorArea
        Total_Coal_Ref = Total_Coal_Ref / 1000 / floorArea
        Total_Anthracite_Ref = Total_Anthracite_Ref / 1000 / floorArea
        Total_Smokeless_Ref = Total_Smokeless_Ref / 1000 / floorArea
        Total_DuelFuel_Ref = Total_DuelFuel_Ref / 1000 / floorArea
        Total_Biomass_Ref = Total_Biomass_Ref / 1000 / floorArea

        Total_Elec_Displacement_Ref = Total_Elec_Displacement_Ref / 1000 / floorArea
        Total_Elec_CHP_Ref = Total_Elec_CHP_Ref / 1000 / floorArea
        Total_Elec_Ref = Total_Elec_Ref / 1000 / floorArea

        bTotal_Elec_Heating = bTotal_Elec_Heating / 1000 / floorArea
        bTotal_Elec_Cooling = bTotal_Elec_Cooling / 1000 / floorArea
        bTotal_Elec_DHW = bTotal_Elec_DHW / 1000 / floorArea
        bTotal_Elec_Lighting = bTotal_Elec_Lighting / 1000 / floorArea
        bTotal_Elec_Displacement = bTotal_Elec_Displacement / 1000 / floorArea
        bTotal_Elec_Ancillary_consumption = bTotal_Elec_Ancillary_consumption / 1000 / floorArea
        bTotal_Elec_Equipment = bTotal_Elec_Equipment / 1000 / floorArea
        Elec_Heat_Demand = Elec_Heat_Demand / 1000 / floorArea
        Elec_Cool_Demand = Elec_Cool_Demand / 1000 / floorArea
        Total_Demand = Elec_Heat_Demand + Elec_Cool_Demand
        ' The consumption total covers heating, cooling, DHW, lighting and ancillary only;
        ' equipment and displacement are not included.
        Total_Consumption = bTotal_Elec_Heating + bTotal_Elec_Cooling + bTotal_Elec_DHW + bTotal_Elec_Lighting + bTotal_Elec_Ancillary_consumption

        tmpData.KWHPerM2_HEAT = bTotal_Elec_Heating
        tmpData.KWHPerM2_COOL = bTotal_Elec_Cooling
        tmpData.KWHPerM2_AUX = bTotal_Elec_Ancillary_consumption
        tmpData.KWHPerM2_LIGHT = bTotal_Elec_Lighting
        tmpData.KWHPerM2_DHW = bTotal_Elec_DHW
        tmpData.KWHPerM2_EQUP = bTotal_Elec_Equipment
        tmpData.KWHPerM2_NATGAS = Total_Gas_Ref
        tmpData.KWHPerM2_LPG = Total_LPG_Ref
        tmpData.KWHPerM2_BIOGAS = Total_Bio_Ref
        tmpData.KWHPerM2_OIL = Total_Oil_Ref
        tmpData.KWHPerM2_COAL = Total_Coal_Ref
        tmpData.KWHPerM2_ANTHRACITE = Total_Anthracite_Ref
        tmpData.KWHPerM2_SMOKELESS = Total_Smokeless_Ref
        tmpData.KWHPerM2_DUELFUEL = Total_DuelFuel_Ref
        tmpData.KWHPerM2_BIOMASS = Total_Biomass_Ref
        tmpData.KWHPerM2_SUPELEC = Total_Elec_Ref
        ' WASTEHEAT takes the DisplacedElectricity total, and DISP below takes the DirectElectric
        ' total.
        tmpData.KWHPerM2_WASTEHEAT = Total_Elec_CHP_Ref

        tmpData.KWHPerM2_DISTRICT_HEATING = 0
        tmpData.KWHPerM2_DISP = Total_Elec_Displacement_Ref
        tmpData.KWHPerM2_PVS = 0
        tmpData.KWHPerM2_WIND = 0
        tmpData.KWHPerM2_CHP = 0
        tmpData.KWHPerM2_SES = 0
        tmpData.KWHPerM2_HEAT_PUMP = 0
        tmpData.KWHPerM2_HEAT_DEMAND = Elec_Heat_Demand
        tmpData.KWHPerM2_COOL_DEMAND = Elec_Cool_Demand
        tmpData.KWHPerM2_DEMAND_ALL = Total_Demand
        tmpData.KWHPerM2_CONSUM_ALL = Total_Consumption

        Dim co2Value As Single = 0
        ' The reference-run CO2 is divided by floor area with no /1000 scaling, unlike the energy
        ' figures above.
        co2Value = fs.ResultSet.TotalC02(epcAnalysis.REFERENCE, Nothing) / floorArea
        EPCData.Building_DataReference.KGPerM2_CO2 = co2Value
        Dim ser As Single = co2Value
        ' SER is the reference CO2 per square metre times 0.765. For example, 20 gives 15.3.
        EPCData.Building_Data_bc.SER = ser * 0.765

    End Sub
    ''' <summary>
    ''' This passes True and the optional run, which may be Nothing, straight through to
    ''' UpdateActualRegsData.
    ''' </summary>
    Public Sub UpdateActualBRUKLData(ByVal fs As FileSet, Optional ByVal activeRun As Run = Nothing)
        Me.UpdateActualRegsData(fs, True, activeRun)
    End Sub
#End Region

End Class
