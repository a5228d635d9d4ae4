' Fills the actual-building side of the regulations data: the BRUKL record, or the EPC record when
' isbrukl is False. It draws on the project's source sets, zones, HVAC template and result set.
' UpdateActualRegsData first corrects grid-electricity fuel sources and area-weights the fabric
' values, then passes them with the floor areas to CopyBuildingDataToBRUKLBuildingData. It then
' walks the exported HVAC systems, building 24-slot arrays of monthly fan, pump,
' additional-extract and integral-fan figures, and stores them on fs.ResultSet.Auxiliary. Only
' after that does it run the consumption calculation on the same fs and read CO2 and primary
' energy per square metre back from the result set.
Option Strict Off
Option Explicit On

Imports CYDAFEN.ReportGenerator
Imports TBD
Imports TPDx2021
Imports System.Math

Partial Public Class Project
    Implements IXmlSerialise


    ''' <summary>
    ''' fs supplies the HVAC template and receives the results. isbrukl chooses between the BRUKL
    ''' and the EPC record. A non-null activeRun takes the place of the current run, but only for
    ''' choosing the data objects. Nothing is returned: every result is written into bdata or edata,
    ''' into the project's BRUKLData and into fs.ResultSet.
    ''' </summary>
    Public Sub UpdateActualRegsData(ByVal fs As FileSet, Optional ByVal isbrukl As Boolean = True, Optional ByVal activeRun As Run = Nothing)
        ' bdata and edata default to the project-level records. Each is swapped for the run's own
        ' copy only when activeRun is given and that copy is not Nothing, so a run lacking its own
        ' EPC data still writes into the project-level EPC record.
        Dim bdata As BRUKL = BRUKLData
        Dim edata As EPC = EPCData
        Dim localRun As Run = Me.CurrentRun
        If activeRun IsNot Nothing Then
            localRun = activeRun
            If localRun.BRUKLData IsNot Nothing Then
                bdata = localRun.BRUKLData
            End If
            If localRun.EPCData IsNot Nothing Then
                edata = localRun.EPCData
            End If
        End If
        ' The header comments and the compliance block are written only in BRUKL mode. In EPC mode
        ' they are left as they were.
        If isbrukl Then
            bdata.strComment1 = "Created by CYDAFEN Tas UKBR Studio 2021"
            bdata.strComment2 = "Do not manually edit this file"
            With bdata.Compliance
                .COMPLIANCE = "TAS"
                ' The regulations type comes from the building's country, so the same project
                ' writes a different TYPE if its country changes.
                .TYPE = Functions.CountryToBuildingRegsType(Me.Building.Country)
                .SOLAR_GAIN_CHECK = "YES"
            End With
        End If
        ' bld is the record that later receives both the copied geometry and the consumption
        ' results. Even in EPC mode bdata is still written, at FOUNDATION_AREA and at the Check2
        ' and Check4 Q50_INF fields.
        Dim bld As BRUKL_BUILDING_DATA
        If isbrukl Then
            bld = bdata.Building_DataActual
        Else
            bld = edata.Building_DataActual
        End If
        ' These running totals gather external area, area-weighted fabric values and
        ' volume-weighted air permeability across all source sets. They are turned into averages
        ' once the loop over source sets finishes.
        Dim total_total_area As Double = 0
        Dim total_ua As Double = 0
        Dim total_uay As Double = 0
        Dim total_back_uay As Double
        Dim total_alpha As Double
        Dim total_volume As Double = 0
        Dim total_back_uav As Double

        Dim i As Integer
        Dim isource As IFuelSource
        ' Only grid-supplied electricity sources get a power factor correction. Every such source
        ' receives the same value from the building, and other fuel types are left untouched. The
        ' value is set on the template's own fuel source, so it remains on fs.TPDxTemplate for the
        ' later consumption step.
        For i = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            isource = fs.TPDxTemplate.Plantroom.FuelSources(i)
            Select Case isource.Type
                Case TPDx2021.tpdxEnums.FuelType.GridSuppliedElectricity
                    With isource
                        Dim pfc As Double = Me.Building.CalcPowerFactionManagementFactor
                        .PowerFactorCorrection = pfc
                    End With
            End Select
        Next

        ' Each source set is weighted by its external area. For example, areas of 100 and 300 with
        ' ActualWPerK 0.2 and 0.4 give total_ua = 20 + 120 = 140 over 400, so act_uay becomes 0.35
        ' after the loop.
        For Each s As SourceSet In Me.Building.SourceSets
            total_total_area += s.ActualAreaExt
            total_ua += s.ActualAreaExt * s.ActualWPerK
            total_uay += s.ActualAreaExt * s.ActualWPerM2K
            total_alpha += s.ActualAreaExt * s.ActualAlpha
            ' This is overwritten on each pass, so after the loop it holds the last source set's
            ' design air permeability. It survives only as a fallback when total_volume stays
            ' zero.
            total_back_uay = s.GetAirPermeability(BuildFileType.Design)
            ' Source sets with zero external area are skipped here so the volume-to-area ratio
            ' never divides by zero. That ratio is the weight for the air permeability: a set with
            ' volume 600 and area 200 has weight 3, and at permeability 5 it adds 15 to
            ' total_back_uav.
            If s.ActualAreaExt <> 0 Then
                total_volume += s.TotalVolume / s.ActualAreaExt
                total_back_uav += s.GetAirPermeability(BuildFileType.Design) * (s.TotalVolume / s.ActualAreaExt)
            End If
        Next
        Dim act_uay As Double
        Dim act_alp As Double
        Dim back_uay As Double
        ' With no external area at all, act_uay and act_alp stay at their default 0 rather than
        ' dividing by zero.
        If total_total_area <> 0 Then
            act_uay = total_ua / total_total_area
            act_alp = total_uay / total_total_area
        End If
        ' back_uay is the area-weighted mean of ActualAlpha, plus 15. With zero total area it ends
        ' up as exactly 15; a mean of 10 gives 25.
        If total_total_area = 0 Then
            back_uay = 0
        Else
            back_uay = total_alpha / total_total_area
        End If
        back_uay += 15
        ' This is the volume-weighted permeability. For example, weights 3 and 1 with
        ' permeabilities 5 and 10 give (15 + 10) / 4 = 6.25. When every set was skipped, the
        ' last-set fallback remains.
        If total_volume <> 0 Then
            total_back_uay = total_back_uav / total_volume
        End If


        ' Use Areas.TotalFloorArea from AreaCalculator
        ' Be sure new AreaCalculator object has been created...
        If (Me.Building.Areas Is Nothing) Then
            ' The calculator is created only when none exists. An existing Areas object is reused
            ' as it stands, so its floor and foundation areas come from whatever inputs it was
            ' built with.
            Me.Building.Areas = New AreaCalculator(Me.Building.SourceSets, fs.TPDxTemplate, Me.Building.FoundationArea, Me.Building.NumberOfStoreys, Me.Building.FoundationAreaMethod)
        End If
        ' The foundation area goes into bdata and also into the project-level BRUKLData. When an
        ' activeRun supplies its own BRUKL data, both records are kept in step; without one, they
        ' are the same object written twice.
        bdata.General.FOUNDATION_AREA = Me.Building.Areas.FoundationArea
        BRUKLData.General.FOUNDATION_AREA = Me.Building.Areas.FoundationArea

        ' TotalFloorArea stored here is the same figure later used as the divisor for CO2 and
        ' primary energy per square metre.
        fs.ResultSet.FloorArea = Me.Building.Areas.TotalFloorArea
        fs.ResultSet.ShellAndCoreFloorArea = Me.Building.Areas.ShellAndCoreFloorArea

        ' The derived values are passed by position, and most are Double, so swapping act_uay and
        ' act_alp or the two permeability figures would compile without complaint.
        ' EPCAnalysis.Actual selects the actual-building branch of the copy.
        CopyBuildingDataToBRUKLBuildingData(bld, Me.Building.Areas.TotalFloorArea, total_back_uay, total_total_area, act_uay, act_alp, back_uay, Me.Building.Areas.ActivityAreaArray, EPCAnalysis.Actual)
        ' Both checks take the volume-weighted permeability (or its fallback), and this happens in
        ' EPC mode as well as BRUKL mode.
        bdata.Check2.Q50_INF = total_back_uay
        bdata.Check4.Q50_INF = total_back_uay
        If Not isbrukl Then
            ' The EPC building area is set only when the DoEPCCalcs flag is on. That flag is read
            ' from myProject's building rather than from Me.
            If myProject.Building.DoEPCCalcs Then
                edata.GENERAL.BUILDING_AREA = Me.Building.Areas.TotalFloorArea
            End If
        End If


        ' Each array has 24 slots. Slots 0 to 11 hold months January to December for systems
        ' without HVAC monitoring, and slots 12 to 23 hold the same months for monitored systems.
        ' For example, March for a monitored system goes to index 2 + 12 = 14.
        Dim res As New UpdateRegulationsResultsHolder
        Dim b_aux_fan_act(23) As Double
        Dim b_aux_pump_act(23) As Double
        Dim b_additional_extract_act(23) As Double
        Dim b_aux_integral_fans(23) As Double

        ' SBEM Auxiliary fans and pumps
        For Each s As TPDx2021.HVACSystem In fs.TPDxTemplate.Systems

            ' A system flagged ExcludeFromExport contributes nothing to any of the four arrays.
            If s.ExcludeFromExport = False Then
                ' a_s starts as the untyped system's regulations object. Most cases below reassign
                ' it from the typed system, but the member loop just below always uses this first
                ' value.
                Dim a_s As TPDx2021.BRUKL_System = s.RegsObject
                ' This member loop runs for every system type before the type-specific pass. So
                ' integral fans and additional extract are counted once per member, whatever the
                ' system type.
                For Each sm As TPDx2021.HVACSystemMember In s.Members ' Must be within sourceset loop due to Multiplicity
                    ' Only MEV4 and air-heater HVAC types add integral fan energy. The month
                    ' passed is 1-based (i + 1), while the array slot is 0-based.
                    If a_s.HVACType.Type = TPDx2021.HvacType.htMEV4 Or a_s.HVACType.Type = TPDx2021.HvacType.htAirHeat Then
                        ' MEV4 & airheat - power negligible, so always set to CYDAFEN monitored values
                        For i = 0 To 11
                            If a_s.HVACMonitoring Then
                                b_aux_integral_fans(i + 12) += sm.CaclculateMonthlyIntegralFanEnergy(i + 1) * sm.Multiplicity

                            Else
                                b_aux_integral_fans(i) += sm.CaclculateMonthlyIntegralFanEnergy(i + 1) * sm.Multiplicity
                            End If
                        Next
                    End If
                    ' Additional extract for a month is that month's hours from the activity table
                    ' times the zone's ActualAdditionalExtractFPS times the member's multiplicity.
                    ' For example, 200 h × 0.05 × 2 = 20. A zone whose activity has no table entry
                    ' adds nothing.
                    If sm.HasAdditionalExtract Then
                        Dim zb As TPDx2021.Zone = sm.Zone
                        ' The project zone is found by the template zone's GUID. Its ActivityID
                        ' then picks the hours row.
                        Dim z As Zone = Me.Building.GetZoneByGUID(zb.GUID)
                        Dim area As Double = z.Area
                        ' Find additional extract value
                        Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z.ActivityID)
                        If sht IsNot Nothing Then
                            For i = 0 To 11
                                Dim vol As Double = sht.bl(i) * z.ActualAdditionalExtractFPS * sm.Multiplicity
                                If a_s.HVACMonitoring Then
                                    b_additional_extract_act(i + 12) += vol
                                Else
                                    b_additional_extract_act(i) += vol
                                End If

                            Next
                        End If
                    End If
                Next
                ' System types follow one of two patterns. Some hand each member to
                ' TallyUpFanAndPumpEnergy. Others (CAV terminal, CAV reheat, FAT VAV,
                ' recirculating mech vent and VAV) average the hours over all members, sum the
                ' zone areas, and multiply by the system's multiplicity instead of each member's.
                Select Case s.Type
                    Case TPDx2021.tpdxEnums.SystemType.sysCAVRooftop
                        ' With Option Strict Off this is an implicit narrowing cast from
                        ' HVACSystem to the concrete type. A mismatch between s.Type and the
                        ' actual object would fail at run time here.
                        Dim s2 As TPDx2021.sysCAVRooftop = s
                        a_s = s2.RegsObject

                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysCAVRooftopMember In s2.Members
                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            ' The arrays are reference types, so whatever the helper adds lands in
                            ' the same totals that are stored on the result set after the loop.
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)
                        Next


                    Case TPDx2021.tpdxEnums.SystemType.sysCAVTerminal
                        Dim s2 As TPDx2021.sysCAVTerminal = s
                        a_s = s2.RegsObject

                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        ' Calculate system SFP using LoopSFP
                        ' Need to use actual fans per second and find system average

                        ' 1st pass - calculate average figures for the system

                        Dim sysfps As Double = 0
                        ' dB holds the averaged monthly hours once they have been rounded to a
                        ' whole number.
                        Dim dB As Double = 0
                        ' refarea is the sum of all member zone areas and multiplies the pump term
                        ' for the whole system.
                        Dim refarea As Double = 0

                        ' dArray(j) collects the summed hours per month across members and is
                        ' divided down to the average afterwards.
                        Dim dArray(11) As Double
                        For Each sm As TPDx2021.sysCAVTerminalMember In s2.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(sm.Zone.GUID)

                            ' Look up dB values
                            Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z.ActivityID)
                            If sht IsNot Nothing Then
                                For j As Integer = 0 To 11
                                    dArray(j) += sht.bl(j)
                                Next
                            End If

                            refarea += z.Area

                            ' The system fan rate is the first non-zero ActualFPS met in member
                            ' order. For example, zones with 0, 0.3 and 0.5 give 0.3, and later
                            ' members never change it.
                            If sysfps = 0 Then sysfps = z.ActualFPS

                        Next

                        ' Average dB
                        For i = 0 To 11
                            ' Every member counts in the divisor, including members whose activity
                            ' has no hours entry, so those members pull the average down. A system
                            ' with no members skips the division and adds nothing.
                            If s2.Members.Count > 0 Then dArray(i) /= s2.Members.Count
                            ' CInt rounds to the nearest integer, with halves going to the even
                            ' neighbour. For example, member hours 150 and 155 average to 152.5
                            ' and become 152, while 153.5 would become 154.
                            dB = CInt(dArray(i))

                            ' For example, 152 h × sysfps 0.3 × multiplicity 2 gives 91.2 for the
                            ' fan slot. With refarea 400 and ppd 0.01, the pump gives 152 × 400 ×
                            ' 0.01 × 2 = 1216.
                            Dim volume As Double = dB * sysfps * s2.Multiplicity
                            Dim pump As Double = dB * refarea * ppd * s2.Multiplicity
                            If a_s.HVACMonitoring Then
                                b_aux_fan_act(i + 12) += volume
                                b_aux_pump_act(i + 12) += pump
                            Else
                                b_aux_fan_act(i) += volume
                                b_aux_pump_act(i) += pump
                            End If
                        Next

                    ' CAV reheat uses the same system-average method as CAV terminal: hours
                    ' averaged over all members, the first non-zero FPS, and the summed area.
                    Case TPDx2021.tpdxEnums.SystemType.sysCAVReheat
                        Dim s2 As TPDx2021.sysCAVReheat = s
                        a_s = s2.RegsObject

                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        ' Calculate system SFP using LoopSFP
                        ' Need to use actual fans per second and find system average


                        ' 1st pass - calculate average figures for the system

                        Dim sysfps As Double = 0
                        Dim dB As Double = 0
                        Dim refarea As Double = 0

                        Dim dArray(11) As Double
                        For Each sm As TPDx2021.sysCAVReheatMember In s2.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(sm.Zone.GUID)

                            ' Look up dB values
                            Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z.ActivityID)
                            If sht IsNot Nothing Then
                                For j As Integer = 0 To 11
                                    dArray(j) += sht.bl(j)
                                Next
                            End If

                            refarea += z.Area

                            If sysfps = 0 Then sysfps = z.ActualFPS

                        Next

                        ' Average dB
                        For i = 0 To 11
                            ' As in the CAV terminal case, members without an hours entry still
                            ' count in the divisor.
                            If s2.Members.Count > 0 Then dArray(i) /= s2.Members.Count
                            dB = CInt(dArray(i))

                            Dim volume As Double = dB * sysfps * s2.Multiplicity
                            Dim pump As Double = dB * refarea * ppd * s2.Multiplicity
                            If a_s.HVACMonitoring Then
                                b_aux_fan_act(i + 12) += volume
                                b_aux_pump_act(i + 12) += pump
                            Else
                                b_aux_fan_act(i) += volume
                                b_aux_pump_act(i) += pump
                            End If
                        Next i

                    ' Chilled ceiling/beam systems are tallied member by member, each with its own
                    ' zone.
                    Case TPDx2021.tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                        Dim s2 As TPDx2021.sysChilledCeilingChilledBeam = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysChilledCeilingChilledBeamMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)

                        Next


                    Case TPDx2021.tpdxEnums.SystemType.sysDisplacementVent
                        Dim s2 As TPDx2021.sysDisplacementVent = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysDisplacementVentMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)

                        Next


                    ' Extract-only systems are handled per member without a typed system cast. Fan
                    ' volume is always added, but pump energy only when the member's zone heating
                    ' is heating equipment.
                    Case TPDx2021.tpdxEnums.SystemType.sysExtractOnly
                        a_s = s.RegsObject

                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysExtractOnlyMember In s.Members
                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            Dim area As Double = z2.Area

                            Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z2.ActivityID)
                            If sht IsNot Nothing Then
                                For i = 0 To 11
                                    Dim dB As Integer
                                    ' dB is an Integer, so under Option Strict Off the table value
                                    ' is converted implicitly and rounded to a whole number of
                                    ' hours.
                                    dB = sht.bl(i)
                                    Dim volume As Double = dB * z2.ActualFPS * sm.Multiplicity
                                    ' The pump term uses the member's own zone area and
                                    ' multiplicity. For example, 100 h × 50 m² × ppd 0.02 × 1 =
                                    ' 100.
                                    Dim pump As Double = dB * area * ppd * sm.Multiplicity

                                    If a_s.HVACMonitoring Then
                                        b_aux_fan_act(i + 12) += volume
                                        If sm.ZoneHeating.ComponentType = tpdxEnums.ComponentType.ctHeatingEquipment Then
                                            b_aux_pump_act(i + 12) += pump
                                        End If

                                    Else
                                        b_aux_fan_act(i) += volume
                                        If sm.ZoneHeating.ComponentType = tpdxEnums.ComponentType.ctHeatingEquipment Then
                                            b_aux_pump_act(i) += pump
                                        End If
                                    End If
                                Next
                            End If

                        Next

                    ' Fan-coil systems are tallied member by member through the shared helper.
                    Case TPDx2021.tpdxEnums.SystemType.sysFancoil
                        Dim s2 As TPDx2021.sysFancoil = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysFancoilMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)

                        Next


                    ' Heating-only fan-coil systems use the same per-member helper, with the pump
                    ' density looked up for their own configuration.
                    Case TPDx2021.tpdxEnums.SystemType.sysFancoilHeatingOnly
                        Dim s2 As TPDx2021.sysFancoilHeatingOnly = s
                        a_s = s2.RegsObject

                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysFancoilHeatingOnlyMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)

                        Next


                    ' FAT VAV systems use the system-average method, reading area and FPS from the
                    ' project zone matched by GUID.
                    Case TPDx2021.tpdxEnums.SystemType.sysFATVAV
                        Dim s2 As TPDx2021.sysFATVAV = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))


                        ' For the system
                        '   Find the average FPSOccupied value

                        ' Calculate system SFP using LoopSFP
                        ' Need to use actual fans per second and find system average

                        ' 1st pass - calculate average figures for the system

                        Dim sysfps As Double = 0
                        Dim dB As Double = 0
                        Dim refarea As Double = 0
                        Dim dArray(11) As Double
                        For Each sm As TPDx2021.sysFATVAVMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            ' Look up dB values
                            Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z2.ActivityID)
                            If sht IsNot Nothing Then
                                For j As Integer = 0 To 11
                                    dArray(j) += sht.bl(j)
                                Next
                            End If

                            refarea += z2.Area

                            If sysfps = 0 Then sysfps = z2.ActualFPS
                        Next

                        ' Average dB
                        For i = 0 To 11
                            ' A system with no members skips the division, leaves every month at
                            ' 0, and so adds nothing.
                            If s2.Members.Count > 0 Then dArray(i) /= s2.Members.Count
                            dB = CInt(dArray(i))

                            Dim volume As Double = dB * sysfps * s2.Multiplicity
                            Dim pump As Double = dB * refarea * ppd * s2.Multiplicity

                            If a_s.HVACMonitoring Then
                                b_aux_fan_act(i + 12) += volume
                                b_aux_pump_act(i + 12) += pump

                            Else
                                b_aux_fan_act(i) += volume
                                b_aux_pump_act(i) += pump
                            End If

                        Next

                    ' Mechanical ventilation systems are tallied member by member.
                    Case TPDx2021.tpdxEnums.SystemType.sysMechVent
                        Dim s2 As TPDx2021.sysMechVent = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        For Each sm As TPDx2021.sysMechVentMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)

                        Next

                    Case TPDx2021.tpdxEnums.SystemType.sysMechVentRecirc
                        Dim s2 As TPDx2021.sysMechVentRecirc = s
                        a_s = s2.RegsObject

                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                        ' Calculate system SFP using LoopSFP
                        ' Need to use actual fans per second and find system average

                        ' 1st pass - calculate average figures for the system

                        Dim sysfps As Double = 0
                        Dim dB As Double = 0
                        Dim refarea As Double = 0

                        Dim dArray(11) As Double
                        ' Recirculating mech vent systems use the system-average method, like VAV
                        ' and the CAV types.
                        For Each sm As TPDx2021.sysMechVentRecircMember In s2.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(sm.Zone.GUID)

                            ' Look up dB values
                            Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z.ActivityID)
                            If sht IsNot Nothing Then
                                For j As Integer = 0 To 11
                                    dArray(j) += sht.bl(j)
                                Next
                            End If

                            refarea += z.Area

                            If sysfps = 0 Then sysfps = z.ActualFPS

                        Next

                        ' Average dB
                        For i = 0 To 11
                            If s2.Members.Count > 0 Then dArray(i) /= s2.Members.Count
                            dB = CInt(dArray(i))

                            Dim volume As Double = dB * sysfps * s2.Multiplicity
                            Dim pump As Double = dB * refarea * ppd * s2.Multiplicity
                            If a_s.HVACMonitoring Then
                                b_aux_fan_act(i + 12) += volume
                                b_aux_pump_act(i + 12) += pump
                            Else
                                b_aux_fan_act(i) += volume
                                b_aux_pump_act(i) += pump
                            End If
                        Next

                    ' Mixed-mode systems are tallied member by member.
                    Case TPDx2021.tpdxEnums.SystemType.sysMixedMode
                        Dim s2 As TPDx2021.sysMixedMode = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))


                        For Each sm As TPDx2021.sysMixedModeMember In s2.Members

                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, ppd, sm, z2)

                        Next

                    ' Natural ventilation adds no fan energy at all. Pump energy is added only for
                    ' air-heater, warm-air and electric-resistance HVAC types; any other type
                    ' leaves the arrays unchanged.
                    Case TPDx2021.tpdxEnums.SystemType.sysNatVent

                        Dim s2 As TPDx2021.sysNatVent = s
                        a_s = s2.RegsObject

                        ' Design pump
                        Select Case a_s.HVACType.Type
                            Case TPDx2021.HvacType.htAirHeat, TPDx2021.HvacType.htWarmAir, TPDx2021.HvacType.htElectricResistance

                                ' Get pump power density
                                Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))

                                For Each sm As TPDx2021.sysNatVentMember In s2.Members
                                    ' Within those types, only members whose zone heating is
                                    ' heating equipment add pump energy: monthly hours × zone area
                                    ' × ppd × member multiplicity.
                                    If sm.ZoneHeating.ComponentType = tpdxEnums.ComponentType.ctHeatingEquipment Then
                                        Dim z As TPDx2021.Zone = sm.Zone
                                        Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                                        Dim area As Double = z2.Area
                                        Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z2.ActivityID)
                                        If sht IsNot Nothing Then
                                            For i = 0 To 11
                                                Dim dB As Integer
                                                dB = sht.bl(i)
                                                Dim pump As Double = dB * area * ppd * sm.Multiplicity
                                                If a_s.HVACMonitoring Then
                                                    b_aux_pump_act(i + 12) += pump
                                                Else
                                                    b_aux_pump_act(i) += pump
                                                End If


                                            Next
                                        End If
                                    End If
                                Next

                        End Select

                    Case TPDx2021.tpdxEnums.SystemType.sysVAV

                        Dim s2 As TPDx2021.sysVAV = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))


                        ' Calculate system SFP using LoopSFP
                        ' Need to use actual fans per second and find system average

                        ' 1st pass - calculate average figures for the system

                        Dim sysfps As Double = 0
                        Dim dB As Double = 0
                        Dim refarea As Double = 0

                        Dim dArray(11) As Double
                        ' VAV systems use the system-average method: hours averaged, first
                        ' non-zero FPS, areas summed.
                        For Each sm As TPDx2021.sysVAVMember In s2.Members
                            Dim z As Zone = Me.Building.GetZoneByGUID(sm.Zone.GUID)

                            ' Look up dB values
                            Dim sht As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(z.ActivityID)
                            If sht IsNot Nothing Then
                                For j As Integer = 0 To 11
                                    dArray(j) += sht.bl(j)
                                Next
                            End If

                            refarea += z.Area

                            If sysfps = 0 Then sysfps = z.ActualFPS

                        Next

                        ' Average dB
                        For i = 0 To 11
                            If s2.Members.Count > 0 Then dArray(i) /= s2.Members.Count
                            dB = CInt(dArray(i))

                            Dim volume As Double = dB * sysfps * s2.Multiplicity
                            Dim pump As Double = dB * refarea * ppd * s2.Multiplicity

                            If a_s.HVACMonitoring Then
                                b_aux_fan_act(i + 12) += volume
                                b_aux_pump_act(i + 12) += pump
                            Else
                                b_aux_fan_act(i) += volume
                                b_aux_pump_act(i) += pump
                            End If
                        Next

                    Case TPDx2021.tpdxEnums.SystemType.stVRFmechventsupp

                        Dim s2 As TPDx2021.sysVRF = s
                        a_s = s2.RegsObject


                        ' Get pump power density
                        Dim ppd As Double = a_s.PumpConfigType.PumpPowerDensity(a_s.PumpConfigType.Type, TPDx2021.BRUKLHVACType.PumpPowerDataLookup(a_s.HVACType.Type))


                        Dim refarea As Double = 0

                        For Each sm As TPDx2021.sysVRFMember In s2.Members
                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            refarea += z2.Area

                        Next


                    ' The mech-vent VRF variant tallies each member through the helper with a pump
                    ' power density of 0 instead of a looked-up one.
                    Case TPDx2021.tpdxEnums.SystemType.stVRFmechventextsupp

                        Dim s2 As TPDx2021.sysVRFMechVent = s
                        a_s = s2.RegsObject


                        For Each sm As TPDx2021.sysVRFMechVentMember In s2.Members
                            Dim z As TPDx2021.Zone = sm.Zone
                            Dim z2 As Zone = Me.Building.GetZoneByGUID(z.GUID)
                            TallyUpFanAndPumpEnergy(b_aux_fan_act, b_aux_pump_act, a_s.HVACMonitoring, 0, sm, z2)
                        Next


                End Select
            End If

        Next s

        ' All four arrays are complete here and are handed to the result set before the secondary
        ' pump and consumption steps, which receive the same fs.
        fs.ResultSet.Auxiliary.SetSBEMAuxFan(b_aux_fan_act)
        fs.ResultSet.Auxiliary.SetSBEMAuxPump(b_aux_pump_act)
        fs.ResultSet.Auxiliary.SetAdditionalExtract(b_additional_extract_act)
        fs.ResultSet.Auxiliary.SetIntegralFans(b_aux_integral_fans)

        ' Load Secondary circuit pumps
        Dim secpump_a As Double() = SBEMSecondaryCircPumpEnergy.CalculateSecondaryCircuitPumpEnergy(fs)
        ' Secondary circuit pump energy is computed separately from fs as its own array, not
        ' accumulated in the system loop above.
        fs.ResultSet.Auxiliary.SetSecondaryCircPump(secpump_a)

        ' The building's ancillary fan and pump loads are copied across as per-square-metre
        ' figures.
        fs.ResultSet.Auxiliary.AncillaryFanLoadKWHPerM2 = Me.Building.AncillaryFanLoad
        fs.ResultSet.Auxiliary.AncillaryPumpLoadKWHPerM2 = Me.Building.AncillaryPumpLoad

        ' SBEM Consumption
        CalculateConsumptionByFuelSourceAndCategory(fs, Me.Building.Areas.TotalFloorArea, Me.Building.Areas.ShellAndCoreFloorArea, res, EPCAnalysis.Actual)
        ' res now holds the consumption by fuel source and category. It is copied into bld, so it
        ' lands in the BRUKL record or the EPC record depending on isbrukl.
        res.CopyConsumptionResultsToBRUKLBuildingData(bld)

        Dim total_fuel_prim_actual As Double = 0
        Dim dispLimited As Boolean = False
        ' dispLimited is True only for Scotland. It shapes the CO2 and primary energy figures
        ' written to BRUKL, while the EPC figures always use False.
        If (Me.Country = CountryType.Scotland) Then dispLimited = True
        Dim co2PerM2 As Single = 0
        ' The total is divided by floor area and narrowed to Single. A zero floor area gives an
        ' infinite or NaN value rather than an exception, because the division is floating point.
        co2PerM2 = CSng(fs.ResultSet.TotalCO2(EPCAnalysis.Actual, Me.Building, dispLimited) / Me.Building.Areas.TotalFloorArea) ' A_SBEMCarbonDioxideEmissionsForFuelTypeKGPerM2

        Dim co2akgm2 As Single = 0
        ' This is the same CO2 total without the country limit, and it is used only for the EPC
        ' record.
        co2akgm2 = CSng(fs.ResultSet.TotalCO2(EPCAnalysis.Actual, Me.Building, False) / Me.Building.Areas.TotalFloorArea)

        Dim total_fuel_prim_actualkwh As Double = 0
        ' Primary energy per square metre is computed twice: limited for BRUKL, and unlimited in
        ' total_fuel_prim_actualkwh for EPC.
        total_fuel_prim_actual = fs.ResultSet.TotalPrimaryEnergyConsumption(EPCAnalysis.Actual, dispLimited) / Me.Building.Areas.TotalFloorArea ' A_SBEMPrimaryEnergyConsumptionPerSquareMetre
        total_fuel_prim_actualkwh = fs.ResultSet.TotalPrimaryEnergyConsumption(EPCAnalysis.Actual, False) / Me.Building.Areas.TotalFloorArea ' A_SBEMPrimaryEnergyConsumption?kWh/m2

        ' BRUKL branch: BER takes the CO2 per square metre, strIF and RB are fixed text values,
        ' and BPER copies the primary energy just stored on the building data.
        If isbrukl Then
            bdata.Building_DataActual.KGPerM2_CO2 = co2PerM2
            bdata.Building_DataActual.PRIM_KWHperM2 = total_fuel_prim_actual
            With bdata.Check1
                .BER = co2PerM2
                .strIF = "0.0"
                .RB = "0.0"
                .BPER = bdata.Building_DataActual.PRIM_KWHperM2
            End With


            ' Update Check 3 Info 
            bdata.Check3Col.Clear()
            ' Check3 is cleared and rebuilt on every call, so repeated updates do not duplicate
            ' entries. Only internal zones that need cooling or a solar gain check get an entry.
            For Each ss As SourceSet In myProject.Building.SourceSets
                For Each z As Zone In ss.Zones
                    If Not z.IsExternal Then
                        If z.bCoolingRequired Or z.bSolarGainCheck Then
                            Dim c3 As New BRUKL_CHECK3
                            c3.INTERNAL_BLINDS = z.InternalBlinds
                            c3.strName = z.Name
                            If z.ActualSolarGain > z.SolarLimit Then
                                c3.SOLAR_GAIN_OVER_LIMIT = True
                                ' The percentage is (gain − limit) / limit × 100. For example,
                                ' gain 120 against limit 100 gives 20; in the other branch, gain
                                ' 80 gives −20. A zero limit yields an infinite or NaN value.
                                c3.OVER_LIMIT_PERC = CSng((z.ActualSolarGain - z.SolarLimit) / z.SolarLimit * 100)
                            Else
                                c3.SOLAR_GAIN_OVER_LIMIT = False
                                c3.OVER_LIMIT_PERC = CSng((z.ActualSolarGain - z.SolarLimit) / z.SolarLimit * 100)
                            End If

                            bdata.Check3Col.Add(c3)
                        End If

                    End If

                Next
            Next

            ' Check2 zones are likewise cleared and rebuilt, one entry for each non-external zone
            ' across all source sets.
            bdata.Check2_ZoneCol.Clear()
            For Each ss As SourceSet In myProject.Building.SourceSets
                For Each z As Zone In ss.Zones
                    If Not z.IsExternal Then
                        Dim c22 As New BRUKL_CHECK2_ZONE
                        c22.strName = z.Name
                        ' The template zone may be Nothing. The fan helper receives it as is, and
                        ' the multiplicity lookup below checks it before use.
                        Dim z2 As TPDx2021.Zone = myProject.Building.TPDxSource.ZoneByGUID(z.GUID)

                        ' Set Data from zone
                        ZoneCheck2Aux.AddFanDataToBRUKLCheck(z, z2, c22)

                        '#####LIGHTING ########################
                        'If there is a zone or zoning of shell and core has been demonstrated, to account for multiplicity when number of systems exceeds check limit for each zone or zoning, multiply the values Specific_Fan_Power, Heat_Rec_Eff & LIGHT_WATT by system multiplicity to get correct totals for each zone.

                        Dim z2_sysmult As Double = 1
                        ' Lighting watts are multiplied by the system multiplicity so the zone
                        ' total accounts for repeated systems. Without a template zone or system
                        ' the factor stays 1.
                        If z2 IsNot Nothing AndAlso z2.System IsNot Nothing Then
                            z2_sysmult = z2.System.Multiplicity
                        End If

                        ' Because And does not short-circuit, ActivityLookupv2021 is called even
                        ' when the display efficacy is zero or below. Display lighting counts only
                        ' when both values are positive; otherwise the efficacy field is written
                        ' as -6666.
                        If z.CurrentLights.DisplayLightingLampEfficacy > 0 And ActivityLookupv2021(z.ActivityID).DisplayLighting > 0 Then
                            ' DL
                            c22.LAMP_BALLAST_EFF_DL = CSng(z.CurrentLights.DisplayLightingLampEfficacy)
                            c22.HVACGUIDE_DSP_LIGHT = 84
                        Else
                            ' NOT DL
                            c22.LAMP_BALLAST_EFF_DL = -6666
                            c22.HVACGUIDE_DSP_LIGHT = 0
                        End If
                        If z.IsOfficeStorageSpace Then
                            c22.HVACGUIDE_LIGHT = 82
                        Else
                            c22.HVACGUIDE_LIGHT = 83
                        End If

                        ' HVACGUIDE_DSP_LIGHT
                        If (z.CurrentLights.bEfficacyLightingFunc) Then
                            ' EFFICACY
                            Dim lightpow As Double = (1.93 + 0.007 * z.WallFloorAreaRatio + 0.063 * z.WallFloorAreaRatio * z.WallFloorAreaRatio) / z.CurrentLights.MaintenanceFactor
                            lightpow *= 60  ' kwh -> watts
                            Dim lumin As Double
                            ' A user-defined lamp uses its own efficacy; other lamp types are
                            ' looked up from the zone. An efficacy of 0 would make lightpow
                            ' infinite.
                            If z.CurrentLights.LampType = ZoneLampType.UserDefined Then
                                lumin = z.CurrentLights.LampEfficacy
                            Else
                                lumin = Functions.LampTypeEfficacyLookup(z)
                            End If
                            lightpow /= lumin ' convert to watts / lumen
                            c22.LIGHT_EFF_LAMP = -6666
                            c22.LIGHT_EFF_LUMIN = CSng(lumin)
                            ' Build Regs Doc - "When using a lux based lighting approach every zone should be updated with the value for the Specific_Fan_Power"
                            c22.LIGHT_WATT = lightpow * z.Area * (z.CurrentLights.GetActualBuildingZoneIlluminance / 100) * z2_sysmult

                        Else
                            ' Power density is scaled only when the actual illuminance exceeds the
                            ' design value, and then by NCM target over design rather than by the
                            ' actual value. For example, target 400 and design 500 give 0.8, so 10
                            ' W/m² × 100 m² × 0.8 = 800.
                            Dim targ_lux_mult As Double = 1
                            If z.CurrentLights.GetActualBuildingZoneIlluminance > z.CurrentLights.DesignIlluminance Then
                                targ_lux_mult = z.CurrentLights.NCMTargetIlluminance / z.CurrentLights.DesignIlluminance
                            End If
                            c22.LIGHT_WATT = z.CurrentLights.LampGeneralPowerDensity * z.Area * targ_lux_mult * z2_sysmult
                        End If
                        bdata.Check2_ZoneCol.Add(c22)
                    End If
                Next
            Next

        Else
            ' EPC branch: the type is chosen from the country, and CO2 and primary energy use the
            ' unlimited figures. S_KWH_M2 is bld's total consumption minus its CHP share, both of
            ' which were filled by the consumption copy above.
            edata.bw.TYPE = Functions.CountryToEPCType(Me.Building.Country)
            edata.Building_DataActual.PRIM_KWHperM2 = total_fuel_prim_actualkwh
            edata.Building_DataActual.KGPerM2_CO2 = co2akgm2
            edata.bw.BER = co2akgm2
            edata.bw.S_KWH_M2 = bld.KWHPerM2_CONSUM_ALL - bld.KWHPerM2_CHP
        End If


    End Sub




End Class
