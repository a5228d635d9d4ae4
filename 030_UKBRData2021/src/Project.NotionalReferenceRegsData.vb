' Computes the notional and reference building figures for a Project and writes them into the
' BRUKL or EPC building-data records. Each update method first sets the grid electricity power
' factor on the FileSet's fuel sources and averages envelope values over the building's source
' sets. It then makes sure the shared Building.Areas calculator exists and copies those averages
' into the target record. Next it adds up auxiliary fan, pump and extract energy per zone from the
' HVAC systems, stores the totals on the FileSet's result set, runs the consumption calculation
' and copies its results back. Finally it divides total CO2 and primary energy by floor area to
' get per-area targets, applying modular multiplying factors in the notional case.
Option Explicit On
Option Strict On

Imports UKBRData2021.SharedResources
Imports TPDx2021
Imports System.Xml.Serialization
Imports WK.Library
Imports System.Xml
Imports HelperClasses
Imports CYDAFEN.ReportGenerator

Partial Public Class Project
    Implements IXmlSerialise
#Region "Properties"

#End Region
    ''' <summary>
    ''' Fills the notional building record: the BRUKL one when isbrukl is True, otherwise the EPC
    ''' one. It also writes the auxiliary arrays on fs.ResultSet and the TER/TPER or TER/TYR
    ''' targets.
    ''' </summary>
    Public Sub UpdateNotionalRegsData(ByVal fs As FileSet, Optional ByVal isbrukl As Boolean = True, Optional activeRun As Run = Nothing)
        Dim brukl_T2 As BRUKL = Me.BRUKLData
        Dim epc_t2 As EPC = Me.EPCData
        Dim b_t2 As Run = Me.CurrentRun

        ' A supplied run replaces CurrentRun, and its BRUKL or EPC data replaces the project's
        ' copy only where that data is not Nothing; otherwise the project-level objects are used.
        If activeRun IsNot Nothing Then
            b_t2 = activeRun

            If b_t2.BRUKLData IsNot Nothing Then
                brukl_T2 = b_t2.BRUKLData
            End If
            If b_t2.EPCData IsNot Nothing Then
                epc_t2 = b_t2.EPCData
            End If
        End If

        Dim notRegs As BRUKL_BUILDING_DATA
        If isbrukl Then
            notRegs = brukl_T2.Building_DataNotional
        Else
            notRegs = epc_t2.Building_DataNotional
        End If

        Dim wallArea As Double

        Dim sumareaExt As Double
        Dim sumareaExtWPerK As Double
        Dim sumareaExtWperM2K As Double
        Dim sumareaExtAlpha As Double
        Dim sumAirPer As Double
        Dim sumVol As Double
        Dim NotionalExVolByAreaExt As Double

        ' This mutates the fuel sources on fs's own template, so grid electricity carries this
        ' correction when CalculateConsumptionByFuelSourceAndCategory later runs on the same
        ' FileSet. UpdateReferenceRegsData sets it to 1 instead.
        For i As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            Dim thisfuelsource As TPDx2021.IFuelSource = fs.TPDxTemplate.Plantroom.FuelSources(i)
            Dim ft As tpdxEnums.FuelType = thisfuelsource.Type
            Select Case ft
                Case TPDx2021.tpdxEnums.FuelType.GridSuppliedElectricity
                    thisfuelsource.PowerFactorCorrection = 0.975
            End Select

        Next

        ' The sums are weighted by notional exterior area, and sumareaExt adds up the notional
        ' exterior area as the divisor. If no source set has a non-zero notional area,
        ' NotionalExVolByAreaExt keeps the last source set's permeability.
        For Each ss As SourceSet In Building.SourceSets
            sumareaExt += ss.NotionalAreaExt
            sumareaExtWPerK += ss.NotionalAreaExt * ss.NotionalWPerK
            sumareaExtWperM2K += ss.NotionalAreaExt * ss.NotionalWPerM2K
            sumareaExtAlpha += ss.NotionalAreaExt * ss.NotionalAlpha
            NotionalExVolByAreaExt = ss.GetAirPermeability(BuildFileType.Notional)
            If ss.NotionalAreaExt <> 0 Then
                sumVol += ss.TotalVolume / ss.NotionalAreaExt
                sumAirPer += ss.GetAirPermeability(BuildFileType.Notional) * (ss.TotalVolume / ss.NotionalAreaExt)
            End If

        Next
        ' A building with no external area gets 0 for all three.
        wallArea = If(sumareaExt = 0, 0.0, sumareaExtWPerK / sumareaExt)
        Dim AreaExtWPerM2K As Double = If(sumareaExt = 0, 0.0, sumareaExtWperM2K / sumareaExt)
        Dim AlphaValue As Double
        If sumareaExt = 0 Then
            AlphaValue = 0
        Else
            AlphaValue = sumareaExtAlpha / sumareaExt
        End If

        ' Permeability is weighted by TotalVolume / NotionalAreaExt. Example: set A has volume
        ' 1000, area 500 and permeability 5 (weight 2); set B has 600, 200 and 3 (weight 3). The
        ' result is (10 + 9) / 5 = 3.8.
        If sumVol <> 0 Then
            NotionalExVolByAreaExt = sumAirPer / sumVol
        End If



        ' Areas is built lazily and shared, so whichever of the notional or reference update runs
        ' first creates it, and both then use the same floor areas.
        If Me.Building.Areas Is Nothing Then
            Me.Building.Areas = New AreaCalculator(Me.Building.SourceSets, fs.TPDxTemplate, Me.Building.FoundationArea, Me.Building.NumberOfStoreys, Me.Building.FoundationAreaMethod)
        End If
        fs.ResultSet.FloorArea = Me.Building.Areas.TotalFloorArea
        fs.ResultSet.ShellAndCoreFloorArea = Me.Building.Areas.ShellAndCoreFloorArea

        CopyBuildingDataToBRUKLBuildingData(notRegs, Me.Building.Areas.TotalFloorArea, NotionalExVolByAreaExt, sumareaExt, wallArea, AreaExtWPerM2K, AlphaValue, Me.Building.Areas.ActivityAreaArray, EPCAnalysis.Notional)

        Dim regres As New UpdateRegulationsResultsHolder

        ' These arrays have 24 slots, but the loops below only add into indices 12 to 23, one for
        ' each of the twelve bl values; indices 0 to 11 stay zero.
        Dim auxFanPower(23) As Double
        Dim auxPumpPower(23) As Double
        Dim addExtract(23) As Double
        Dim aPower As Double
        Dim fan_addExtract As Double
        Dim fanPower As Double
        Dim pumpPower As Double

        ' Systems flagged ExcludeFromExport contribute nothing, not even their additional extract.
        For Each thissystem In fs.TPDxTemplate.Systems
            If thissystem.ExcludeFromExport = False Then
                aPower = 0


                For Each mbr In thissystem.Members
                    ' Additional extract is counted for every system type before the type switch.
                    ' Example: bl = 200, NotionalAdditionalExtractFPS = 0.5 and Multiplicity = 2
                    ' add 200 to that slot.
                    If mbr.HasAdditionalExtract Then
                        Dim thiszone As TPDx2021.Zone = mbr.Zone
                        Dim uZone As Zone = Me.Building.GetZoneByGUID(thiszone.GUID)
                        Dim ua As Double = uZone.Area
                        ' When the activity has no lookup entry, the zone adds no extract energy.
                        Dim fanHT As Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(uZone.ActivityID)
                        If fanHT IsNot Nothing Then

                            For u As Integer = 0 To 11
                                fan_addExtract = fanHT.bl(u) * uZone.NotionalAdditionalExtractFPS * mbr.Multiplicity
                                addExtract(u + 12) += fan_addExtract
                            Next
                        End If
                    End If
                Next
                ' VB Select Case does not fall through, so the empty cases, including
                ' NV_Statchamber, add no fan or pump energy; only NV_Top_Lit_Shaft runs the loop
                ' below.
                Select Case thissystem.Type

                    Case TPDx2021.tpdxEnums.SystemType.NV_None

                    Case TPDx2021.tpdxEnums.SystemType.NV_Open_Plan
                    Case TPDx2021.tpdxEnums.SystemType.NV_Single_Aspect

                    Case TPDx2021.tpdxEnums.SystemType.NV_Cross_Vent

                    Case TPDx2021.tpdxEnums.SystemType.NV_Statchamber
                    Case TPDx2021.tpdxEnums.SystemType.NV_Top_Lit_Shaft

                        For Each hvacBaseMember In thissystem.Members
                            ' DirectCast throws InvalidCastException if a member of this system is
                            ' not a sysExtractOnlyMember.
                            Dim xVent As TPDx2021.sysExtractOnlyMember = DirectCast(hvacBaseMember, TPDx2021.sysExtractOnlyMember)
                            aPower = 0.0 'Reset power
                            Dim thiszone As TPDx2021.Zone = xVent.Zone
                            ' The HVAC system is looked up in the parent run's actual file set,
                            ' not in fs, so the notional pump power follows the type of the actual
                            ' design's system.
                            Dim system As TPDx2021.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(thiszone.GUID).System
                            If system IsNot Nothing Then

                                ' Pump power types other than the three listed leave aPower at the
                                ' 0.0 set by the reset above. CType throws if RegsObject is not a
                                ' BRUKL_System.
                                Select Case CType(system.RegsObject, TPDx2021.BRUKL_System).HVACType.GetPumpPowerType
                                    Case TPDx2021.enumPumpPower.NONE
                                        aPower = 0.0
                                    Case TPDx2021.enumPumpPower.STANDARD
                                        aPower = 0.3
                                    Case TPDx2021.enumPumpPower.LOW_PRESSURE
                                        aPower = 0.9
                                End Select
                            Else
                                Console.WriteLine("Warning: system not found for zone " & thiszone.Name)
                            End If
                            'Now we have set the Ppd
                            Dim uzone As Zone = Me.Building.GetZoneByGUID(thiszone.GUID)

                            Dim ufps As Double = uzone.NotionalFPS
                            Dim azone As Double = uzone.Area
                            ' This can only lower aPower, to zero, and it must run after the
                            ' pump-power lookup or that lookup would overwrite it.
                            HeatingOnlyTopLitException(thissystem.Type, uzone.ActivityID, aPower)

                            Dim hT As Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(uzone.ActivityID)
                            If hT IsNot Nothing Then


                                For u As Integer = 0 To 11
                                    Dim l As Double = CDbl(hT.bl(u))
                                    fanPower = l * ufps * xVent.Multiplicity
                                    ' Example: l = 100, azone = 50, aPower = 0.3 and Multiplicity
                                    ' = 1 add 1500 to the pump slot. Fan energy uses the zone's
                                    ' NotionalFPS instead of its area.
                                    pumpPower = l * azone * aPower * xVent.Multiplicity

                                    auxFanPower(u + 12) += fanPower
                                    auxPumpPower(u + 12) += pumpPower

                                Next
                            End If
                        Next

                    ' Unlike the natural-vent branches, this one scales by the system's
                    ' Multiplicity rather than the member's.
                    Case TPDx2021.tpdxEnums.SystemType.MECH, TPDx2021.tpdxEnums.SystemType.HYBRID_MV_EXTRACT_NV_INLET, TPDx2021.tpdxEnums.SystemType.sysFancoil, TPDx2021.tpdxEnums.SystemType.HYBRID_DCV_NV_INLET
                        For Each hvacBaseMember In thissystem.Members
                            aPower = 0.0 'Reset power
                            Dim thiszone As TPDx2021.Zone = hvacBaseMember.Zone
                            Dim uZone As Zone = Me.Building.GetZoneByGUID(thiszone.GUID)
                            Dim ua As Double = uZone.Area
                            Dim ufps As Double = uZone.NotionalFPS
                            Dim system As TPDx2021.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(thiszone.GUID).System
                            If system IsNot Nothing Then

                                ' Heating-only systems get zero pump power whatever their regs
                                ' object holds.
                                Select Case system.Type
                                    Case tpdxEnums.SystemType.HeatingonlyTopLit, tpdxEnums.SystemType.HeatingonlySideLit
                                        aPower = 0
                                    Case Else
                                        Select Case CType(system.RegsObject, TPDx2021.BRUKL_System).HVACType.GetPumpPowerType
                                            Case TPDx2021.enumPumpPower.NONE
                                                aPower = 0.0
                                            Case TPDx2021.enumPumpPower.STANDARD
                                                aPower = 0.3
                                            Case TPDx2021.enumPumpPower.LOW_PRESSURE
                                                aPower = 0.9
                                        End Select
                                End Select
                            Else
                                Console.WriteLine("Warning: system not found for zone " & thiszone.Name)
                            End If
                            'Now we have set the Ppd
                            HeatingOnlyTopLitException(thissystem.Type, uZone.ActivityID, aPower)
                            Dim fanHT As Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(uZone.ActivityID)
                            If fanHT IsNot Nothing Then

                                For u As Integer = 0 To 11

                                    Dim l As Double = CDbl(fanHT.bl(u))
                                    fanPower = l * ufps * thissystem.Multiplicity
                                    pumpPower = l * ua * aPower * thissystem.Multiplicity

                                    auxPumpPower(u + 12) += pumpPower
                                    auxFanPower(u + 12) += fanPower

                                Next
                            End If
                        Next

                    ' Only pump energy is added for Astral members; they add no fan energy.
                    Case TPDx2021.tpdxEnums.SystemType.Astral
                        For Each hvacbasemember In thissystem.Members
                            ' DirectCast throws if a member is not a sysNatVentMember.
                            Dim vnt As TPDx2021.sysNatVentMember = DirectCast(hvacbasemember, TPDx2021.sysNatVentMember)
                            aPower = 0.0
                            Dim thiszone As TPDx2021.Zone = vnt.Zone
                            Dim uZone As Zone = Me.Building.GetZoneByGUID(thiszone.GUID)
                            Dim ua As Double = uZone.Area
                            Dim system As TPDx2021.HVACSystem = fs.ParentRun.ActualFileSet.TPDxTemplate.ZoneByGUID(thiszone.GUID).System
                            If system IsNot Nothing Then

                                Select Case CType(system.RegsObject, TPDx2021.BRUKL_System).HVACType.GetPumpPowerType
                                    Case TPDx2021.enumPumpPower.NONE
                                        aPower = 0.0
                                    Case TPDx2021.enumPumpPower.STANDARD
                                        aPower = 0.3
                                    Case TPDx2021.enumPumpPower.LOW_PRESSURE
                                        aPower = 0.9
                                End Select
                            Else
                                Console.WriteLine("Warning: system not found for zone " & thiszone.Name)
                            End If
                            'Now we have set the Ppd
                            Dim hT As Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(uZone.ActivityID)
                            HeatingOnlyTopLitException(thissystem.Type, uZone.ActivityID, aPower)
                            If hT IsNot Nothing Then

                                For u As Integer = 0 To 11
                                    pumpPower = CDbl(hT.bl(u)) * ua * aPower * vnt.Multiplicity
                                    auxPumpPower(u + 12) += pumpPower
                                Next
                            End If
                        Next

                End Select
            End If
        Next

        ' The three arrays are handed over only after every system has been summed, so each holds
        ' the whole building's totals.
        fs.ResultSet.Auxiliary.SetSBEMAuxFan(auxFanPower)
        fs.ResultSet.Auxiliary.SetSBEMAuxPump(auxPumpPower)
        fs.ResultSet.Auxiliary.SetAdditionalExtract(addExtract)
        '________Calculate Secondary Circuit Pump Consumption____________
        Dim secondaryPumpEnergy As Double()
        secondaryPumpEnergy = SBEMSecondaryCircPumpEnergy.CalculateSecondaryCircuitPumpEnergy(fs)
        fs.ResultSet.Auxiliary.SetSecondaryCircPump(secondaryPumpEnergy)
        ' Ancillary loads are reset to zero for the notional building before consumption is
        ' calculated.
        fs.ResultSet.Auxiliary.AncillaryFanLoadKWHPerM2 = 0
        fs.ResultSet.Auxiliary.AncillaryPumpLoadKWHPerM2 = 0

        ' The notional case passes the shell-and-core floor area as the second area; the reference
        ' case passes the total floor area twice.
        CalculateConsumptionByFuelSourceAndCategory(fs, Me.Building.Areas.TotalFloorArea, Me.Building.Areas.ShellAndCoreFloorArea, regres, EPCAnalysis.Notional)
        regres.CopyConsumptionResultsToBRUKLBuildingData(notRegs)

        ' auc is True only for Scotland, and it changes both the CO2 and the primary energy
        ' totals.
        Dim auc As Boolean = False
        If Country = CountryType.Scotland Then
            auc = True
        End If

        ' Totals are divided by total floor area to give per-square-metre figures; CO2 is narrowed
        ' to Single.
        Dim co2 As Single = CSng(fs.ResultSet.TotalCO2(EPCAnalysis.Notional, Nothing, auc) / Me.Building.Areas.TotalFloorArea)

        ' This CO2 total is used only in the EPC branch, as the TYR fallback.
        Dim co2_nd As Single = CSng(fs.ResultSet.TotalCO2_NO_DISPLACED(EPCAnalysis.Notional) / Me.Building.Areas.TotalFloorArea)

        Dim pec As Double = fs.ResultSet.TotalPrimaryEnergyConsumption(EPCAnalysis.Notional, auc) / Me.Building.Areas.TotalFloorArea
        Dim iv As Double

        If brukl_T2 IsNot Nothing Then
            ' The compliance type must be set before the modular factor lookups below, which take
            ' it as an argument.
            brukl_T2.Compliance.TYPE = Functions.CountryToBuildingRegsType(Building.Country)
        End If
        Dim TERMultiplyingFactor, TPERMultiplyingFactor As Double
        ' Non-modular buildings use factors of 1.0, so TER equals the notional CO2 and TPER equals
        ' the notional primary energy.
        If brukl_T2.Compliance.MODULAR_PORTABLE Then
            TERMultiplyingFactor = ModularADL3_T3HelperMethods.GetTERMultiplyingFactor(brukl_T2.Compliance.MODULAR_ADL2_T3, brukl_T2.Compliance.TYPE, brukl_T2.Compliance.MODULAR_YEARS)
        Else
            TERMultiplyingFactor = 1.0
        End If
        If brukl_T2.Compliance.MODULAR_PORTABLE Then
            TPERMultiplyingFactor = ModularADL3_T3HelperMethods.GetTPERMultiplyingFactor(brukl_T2.Compliance.MODULAR_ADL2_T3, brukl_T2.Compliance.TYPE, brukl_T2.Compliance.MODULAR_YEARS)
        Else
            TPERMultiplyingFactor = 1.0
        End If
        ' The correction flag depends only on the TER factor, not on the TPER factor.
        If TERMultiplyingFactor = 1.0 Then
            brukl_T2.Compliance.MODULAR_CORRECTION = False
        Else
            brukl_T2.Compliance.MODULAR_CORRECTION = True
        End If
        If isbrukl Then

            brukl_T2.Building_DataNotional.KGPerM2_CO2 = co2
            brukl_T2.Building_DataNotional.PRIM_KWHperM2 = pec

            With brukl_T2.Check1
                .KG_CO2_NOT_per_M2 = CStr(co2)
                ' Example: co2 = 25.5 with factor 1.0 gives TER "25.5"; any negative co2 gives
                ' "0". IIf evaluates both branches whatever the condition.
                .TER = CStr(IIf(co2 >= 0, CStr(co2 * TERMultiplyingFactor), CStr(0)))
                .MODULAR_TER_FACTOR = CStr(TERMultiplyingFactor)
                .MODULAR_TPER_FACTOR = CStr(TPERMultiplyingFactor)
                .KWH_PRIM_NOT_per_M2 = CStr(pec)
                .TPER = CStr(IIf(pec >= 0, CStr(pec * TPERMultiplyingFactor), CStr(0)))
            End With

        Else
            epc_t2.Building_DataNotional.KGPerM2_CO2 = co2
            epc_t2.Building_DataNotional.PRIM_KWHperM2 = pec
            ' The EPC TER is the same factored value as in the BRUKL branch, stored as a number.
            epc_t2.bw.TER = CDbl(IIf(co2 >= 0, CStr(co2 * TERMultiplyingFactor), CStr(0)))
            iv = CDbl(IIf(co2_nd >= 0, CStr(co2_nd * TERMultiplyingFactor), CStr(0)))


            If Country = CountryType.England Then

                ' Example: TER = 20 in England gives TYR 80. If TER is 0 and co2_nd is 10, it
                ' gives 40 instead. Wales uses 4.63 in place of 4.
                If epc_t2.bw.TER > 0 Then
                    epc_t2.bw.TYR = CDbl(CStr(epc_t2.bw.TER * 4))
                Else
                    epc_t2.bw.TYR = CDbl(CStr(iv * 4))
                End If
            ElseIf Country = CountryType.Wales Then
                If epc_t2.bw.TER > 0 Then
                    epc_t2.bw.TYR = CDbl(CStr(epc_t2.bw.TER * 4.63))
                Else
                    epc_t2.bw.TYR = CDbl(CStr(iv * 4.63))
                End If
            ElseIf Country = CountryType.Scotland Then
                ' Scotland always gets the fixed value -7777. Countries other than the three
                ' listed throw, after TER has already been written.
                epc_t2.bw.TYR = -7777
            Else
                Throw New System.NotImplementedException
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets ppd to zero when the system type is one of the listed natural or hybrid types and the
    ''' activity is roof lit. Other types, activities missing from the lookup, and non-roof-lit
    ''' activities leave ppd as it is.
    ''' </summary>
    Sub HeatingOnlyTopLitException(ByVal sysType As tpdxEnums.SystemType, ByVal ActivityID As Integer, ByRef ppd As Double)

        Select Case sysType

            Case TPDx2021.tpdxEnums.SystemType.HYBRID_MV_EXTRACT_NV_INLET, TPDx2021.tpdxEnums.SystemType.NV_Top_Lit_Shaft, TPDx2021.tpdxEnums.SystemType.NV_Roof_Vent, TPDx2021.tpdxEnums.SystemType.Astral, TPDx2021.tpdxEnums.SystemType.HYBRID_DCV_NV_INLET
                Dim umyActivityData As HelperClasses.ActivityData = Nothing
                umyActivityData = ActivityLookupv2021(ActivityID)
                If umyActivityData IsNot Nothing Then
                    If umyActivityData.TopLitSideLit = LitType.Roof_Lit Then
                        'We have a heating only top lit
                        ppd = 0
                    End If
                End If
        End Select


    End Sub


    ''' <summary>
    ''' Fills only the EPC reference record from the project's EPCData. It has no run or BRUKL
    ''' option and no modular factors.
    ''' </summary>
    Sub UpdateReferenceRegsData(fs As FileSet)
        Dim refRegs As BRUKL_BUILDING_DATA = Me.EPCData.Building_DataReference

        Dim wallArea As Double
        Dim sumareaExt As Double
        Dim sumareaExtWPerK As Double
        Dim sumareaExtWperM2K As Double
        Dim sumareaExtAlpha As Double
        Dim sumAirPer As Double
        Dim sumVol As Double
        Dim ReferenceExVolByAreaExt As Double

        ' This mutates fs's own fuel sources before the reference consumption calculation, as in
        ' the notional update.
        For i As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
            Dim thisfuelsource As TPDx2021.IFuelSource = fs.TPDxTemplate.Plantroom.FuelSources(i)
            Dim ft As tpdxEnums.FuelType = thisfuelsource.Type
            Select Case ft
                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    thisfuelsource.PowerFactorCorrection = 1
            End Select

        Next

        If Me.Building.Areas Is Nothing Then
            Me.Building.Areas = New AreaCalculator(Me.Building.SourceSets, fs.TPDxTemplate, Me.Building.FoundationArea, Me.Building.NumberOfStoreys, Me.Building.FoundationAreaMethod)
        End If
        fs.ResultSet.FloorArea = Me.Building.Areas.TotalFloorArea
        fs.ResultSet.ShellAndCoreFloorArea = Me.Building.Areas.ShellAndCoreFloorArea

        ' The averaging here matches the notional update, but uses the Reference area, WPerK,
        ' WPerM2K, alpha and permeability values.
        For Each ss As SourceSet In Building.SourceSets
            sumareaExt += ss.ReferenceAreaExt
            sumareaExtWPerK += ss.ReferenceAreaExt * ss.ReferenceWPerK
            sumareaExtWperM2K += ss.ReferenceAreaExt * ss.ReferenceWPerM2K
            sumareaExtAlpha += ss.ReferenceAreaExt * ss.ReferenceAlpha
            ReferenceExVolByAreaExt = ss.GetAirPermeability(BuildFileType.Reference)
            If ss.ReferenceAreaExt <> 0 Then
                sumVol += ss.TotalVolume / ss.ReferenceAreaExt
                sumAirPer += ss.GetAirPermeability(BuildFileType.Reference) * (ss.TotalVolume / ss.ReferenceAreaExt)
            End If

        Next

        wallArea = If(sumareaExt = 0, 0.0, sumareaExtWPerK / sumareaExt)
        Dim AreaExtWPerM2K As Double = If(sumareaExt = 0, 0.0, sumareaExtWperM2K / sumareaExt)
        Dim AlphaValue As Double
        If sumareaExt = 0 Then
            AlphaValue = 0
        Else
            AlphaValue = sumareaExtAlpha / sumareaExt
        End If

        If sumVol <> 0 Then
            ReferenceExVolByAreaExt = sumAirPer / sumVol
        End If

        CopyBuildingDataToBRUKLBuildingData(refRegs, Me.Building.Areas.TotalFloorArea, ReferenceExVolByAreaExt, sumareaExt, wallArea, AreaExtWPerM2K, AlphaValue, Me.Building.Areas.ActivityAreaArray, EPCAnalysis.Reference)

        Dim regres As New UpdateRegulationsResultsHolder
        ' The reference fan and pump energy share one 12-slot array. Additional extract fills
        ' indices 0 to 11 of a 24-slot array, not 12 to 23 as in the notional arrays.
        Dim auxreference(11) As Double
        Dim auxAdditionalExtract(23) As Double
        For Each thissystem In fs.TPDxTemplate.Systems
            If thissystem.ExcludeFromExport = False Then
                ' Every non-excluded system is treated alike here, with no switch on system type.
                For Each HVACBaseMember In thissystem.Members
                    Dim thiszone As TPDx2021.Zone = HVACBaseMember.Zone
                    Dim uZone As Zone = Me.Building.GetZoneByGUID(thiszone.GUID)
                    Dim ua As Double = uZone.Area
                    Dim RefActivityData As HelperClasses.Sys_Heat_T_Hours = Sys_Heat_T_HoursLookupv2021(uZone.ActivityID)

                    If RefActivityData IsNot Nothing Then

                        For i As Integer = 0 To 11
                            Dim gp1 = CDbl(RefActivityData.bl(i))
                            Dim AuxFanEnergyRef As Double = gp1 * uZone.ReferenceFPS * thissystem.Multiplicity
                            ' Reference pump energy uses 0.61 for every zone whatever its HVAC
                            ' type. Example: l = 100, ua = 50 and Multiplicity = 1 give 3050.
                            Dim AuxPumpEnergyRef As Double = gp1 * ua * 0.61 * thissystem.Multiplicity
                            auxreference(i) += (AuxFanEnergyRef + AuxPumpEnergyRef)

                            If HVACBaseMember.HasAdditionalExtract Then
                                ' Additional extract is scaled by the member's Multiplicity, while
                                ' the fan and pump energy above use the system's.
                                Dim AdditionalExtractFanEnergyRef As Double = gp1 * uZone.ReferenceAdditionalExtractFPS * HVACBaseMember.Multiplicity
                                auxAdditionalExtract(i) += AdditionalExtractFanEnergyRef
                            End If
                        Next
                    End If
                Next
            End If
        Next

        fs.ResultSet.AuxiliaryReference.SetSBEMAuxRef(auxreference)
        fs.ResultSet.AuxiliaryReference.SetAdditionalExtract(auxAdditionalExtract)

        CalculateConsumptionByFuelSourceAndCategory(fs, Me.Building.Areas.TotalFloorArea, Me.Building.Areas.TotalFloorArea, regres, EPCAnalysis.Reference)
        regres.CopyConsumptionResultsToBRUKLBuildingData(refRegs)

        'These values are the Emission values directly from SBEM
        Dim co2em As Single = 0.0
        ' The reference totals always pass False where the notional update passes the Scotland
        ' flag.
        co2em = CSng(fs.ResultSet.TotalCO2(EPCAnalysis.Reference, Nothing, False) / Me.Building.Areas.TotalFloorArea)

        Dim pec As Double = fs.ResultSet.TotalPrimaryEnergyConsumption(EPCAnalysis.Reference, False) / Me.Building.Areas.TotalFloorArea

        Me.EPCData.Building_DataReference.KGPerM2_CO2 = co2em
        Me.EPCData.Building_DataReference.PRIM_KWHperM2 = pec
        ' Example: co2em = 20 gives SER 15.3.
        Me.EPCData.bw.SER = co2em * 0.765

    End Sub

    ''' <summary>
    ''' Delegates with isbrukl set to True, passing the optional run through unchanged.
    ''' </summary>
    Sub UpdateActualBRUKLData(ByVal fs As FileSet, Optional activeRun As Run = Nothing)
        UpdateActualRegsData(fs, True, activeRun)
    End Sub

End Class
