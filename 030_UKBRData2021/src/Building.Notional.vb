' Builds the notional comparison model for a file set from the actual building's template model,
' replacing the actual heating, hot water, cooling and fan plant with notional plant chosen by the
' country-specific rules object. The method works in two phases. First it clones every zone and
' groups zones into shared notional air-side systems. For each zone it builds plant descriptors
' from the actual boilers and direct-electric heaters, and points coils, radiators and DHW at
' shared groups whose descriptors compare equal. Then it turns each group into a generated circuit
' and adds chillers and PV, before sizing flow rates and coils; cancellation is checked between
' stages, and any exception ends in a message box and a Nothing result.
Imports TPDx2021

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Returns the new notional model and also stores it in fs.TPDxTemplate, or returns Nothing on
    ''' cancellation or on any exception. It reads the actual file set's template and this
    ''' building's zones, and it reassigns Me.Areas as a side effect.
    ''' </summary>
    Public Function PrepareNotionalTPDx(ByVal fs As FileSet,
                                        Optional bgw As System.ComponentModel.BackgroundWorker = Nothing,
                                        Optional runData As Object = Nothing) As TPDx2021.Model

        ' msg names the stage currently running and is only read by the Catch, so each stage must
        ' set it before its work starts or errors will be reported under the previous stage's
        ' name.
        Dim msg As String = ""

        ' m is declared outside the Try so that the check after the Catch and the final Return can
        ' still reach it.
        Dim m As Model = Nothing

        Dim source_m As Model = fs.ParentRun.ActualFileSet.TPDxTemplate
        Dim source_b = TPDxSource
        ' All notional rules used below (air side, space heating, DHW, cooling and PV) come from
        ' this country-specific object. Adding a country also needs a case in the Select on
        ' Country, or the method throws before any zone is processed.
        Dim notBRkls As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Country)

        Try

            ' A cancel at this point returns before anything is built, and fs is left unchanged.
            If Not (bgw Is Nothing) Then
                If bgw.CancellationPending = True Then
                    Return Nothing
                End If
            End If

            'Initialise circuits
            For Each c As TPDx2021.BaseCircuit In source_m.Plantroom.Circuits
                ' Runs on every actual circuit before the scans below, which reach circuits
                ' through heat coils, radiators and zone DHW groups and then loop over their
                ' Components.
                c.InitComponents()
            Next

            msg = "Create Notional systems from actual HVAC data"
            m = New TPDx2021.Model
            'TPDx Template pulls definitions from here 
            m.TPDFilePath = fs.TPDFile.FilePath

            'TPDx Template pulls data from here 
            m.TSDs.Clear()
            ' Every TSD path from every building set is added in order, so the notional model
            ' reads the same results files as the actual run.
            For Each bs As BuildingSet In fs.BuildingSet
                For Each fd As FileDetails In bs.TSDFiles
                    m.TSDs.Add(fd.FilePath)
                Next
            Next


            'Zones
            Dim zm As New Dictionary(Of TPDx2021.Zone, TPDx2021.Zone)
            'Match Objects
            For Each z In source_m.Zones
                ' The clone belongs to m and keeps the source GUID, which later allows
                ' m.ZoneByGUID(z.GUID) to find it; zm records each source-to-clone pair.
                Dim nz As TPDx2021.Zone = z.Clone(m)
                zm.Add(z, nz)
                m.Zones.Add(nz)
            Next


            'Add Notional Fuel source
            Dim gasPrices As TPDx2021.FuelSourceDefaults = New FuelSourceDefaults(tpdxEnums.FuelType.GridSuppliedElectricity)
            ' Despite its name, gasPrices holds a grid-supplied electricity fuel source. It is
            ' passed to every generated heating, DHW and cooling circuit, and later becomes the
            ' fuel source of every electric group.
            m.Plantroom.FuelSources.Add(gasPrices)

            'Configuring so there is room to hook additional cooling systems up to a chiller
            Dim notionalChillerGroup As TPDx2021.CoolGroup = New TPDx2021.CoolGroup(m.Plantroom)
            ' Both chiller groups are added now so that cool coils can be pointed at them during
            ' the zone loop. A chiller circuit is only generated for a group whose IsUsed flag
            ' gets set.
            m.Plantroom.CoolGroups.Add(notionalChillerGroup)
            Dim notionalChillerGroupIsUsed As Boolean = False
            Dim notionalMMChillerGroup As TPDx2021.CoolGroup = New TPDx2021.CoolGroup(m.Plantroom)
            m.Plantroom.CoolGroups.Add(notionalMMChillerGroup)
            Dim notionalMMChillerGroupIsUsed As Boolean = False

            'So we don't get systems generating their own buffer tanks and primary circuit 
            Dim uniqueCircuitId As New System.Collections.ObjectModel.Collection(Of NotionalPlantDescription)

            ' Keys are always the canonical instances taken from uniqueCircuitId. Phase two
            ' generates exactly one circuit for each entry here and in the DHW dictionary.
            Dim lookupHeatGroupsByUCID As New Dictionary(Of NotionalPlantDescription, TPDx2021.HeatGroup)

            Dim lookupDHWGroupsByUCID As New Dictionary(Of NotionalPlantDescription, TPDx2021.DHWGroup)
            Dim lookupNotionalElectricGroupByUCID As New Dictionary(Of NotionalPlantDescription, TPDx2021.ElecGroup)


            ' One helper exists for each distinct combination of activity, system type,
            ' multiplicity and export flag. The dictionary maps each helper instance to the single
            ' notional system shared by every zone that matches it.
            Dim colNotionalHVACSystemHelper As New System.Collections.ObjectModel.Collection(Of ICHVACPair)
            Dim lookupNotionalHVACSystemByUCID As New Dictionary(Of ICHVACPair, TPDx2021.HVACSystem)

            'Deal with zone heating
            Dim tmpDefaultHeatExchangerEfficiency As Double
            Const EFFICIENCY_UKBR_ENGLAND As Double = 0.76
            Const EFFICIENCY_UKBR_WALES_ADJ As Double = 0.8
            ' The chosen efficiency is written to every heat exchanger in the notional members:
            ' 0.76 for England and Northern Ireland, 0.8 for Wales.
            Select Case Country
                Case CountryType.England, CountryType.NorthernIreland
                    tmpDefaultHeatExchangerEfficiency = EFFICIENCY_UKBR_ENGLAND

                Case CountryType.Wales
                    tmpDefaultHeatExchangerEfficiency = EFFICIENCY_UKBR_WALES_ADJ


                Case Else
                    ' Any other country throws here. The outer Catch reports it under the "Create
                    ' Notional systems" step and returns Nothing, and fs is not updated.
                    Throw New NotImplementedException

            End Select


            ' Main zone loop. It runs on the actual zones, and each pass checks for cancellation
            ' before it does any work.
            For Each z In source_m.Zones
                If Not (bgw Is Nothing) Then
                    If bgw.CancellationPending = True Then
                        Return Nothing
                    End If
                End If

                Dim srcZone As TPDx2021.Zone = z
                ' destZone is this zone's clone in m, and uzm is the building's own zone record,
                ' which supplies the activity, DHW and lit type.
                Dim destZone As TPDx2021.Zone = m.ZoneByGUID(z.GUID)

                Dim uzm As Zone = Me.GetZoneByGUID(z.GUID)

                'Assumption: All calcs done on a zone basis.  Can't see a need for multiple zones doings calcs on same system
                Dim destSystem As TPDx2021.HVACSystem = Nothing

                Dim srcSystem As TPDx2021.HVACSystem = z.System
                ' A zone with no actual system gets no notional system, no plant descriptors and
                ' no DHW group; its clone keeps whatever Clone gave it.
                If Not (srcSystem Is Nothing) Then

                    Dim ActivityID As Integer = uzm.ActivityID
                    Dim SysType As TPDx2021.tpdxEnums.SystemType = srcSystem.Type
                    Dim Multiplicity As Integer = srcSystem.Multiplicity
                    Dim ExcludeFromExport As Boolean = srcSystem.ExcludeFromExport

                    Dim uzmDHW As Double = uzm.dhw


                    Dim h As ICHVACPair = Nothing
                    For Each iHelper As ICHVACPair In colNotionalHVACSystemHelper
                        ' For example, two zones with the same activity, the same system type,
                        ' multiplicity 1 and the same export flag resolve to the same helper and
                        ' so share one notional system. A different multiplicity creates a second
                        ' system.
                        If iHelper.Matches(ActivityID, SysType, Multiplicity, ExcludeFromExport) Then
                            h = iHelper
                            Exit For
                        End If
                    Next
                    If h Is Nothing Then
                        h = New ICHVACPair(ActivityID, SysType, Multiplicity, ExcludeFromExport)
                        colNotionalHVACSystemHelper.Add(h)
                    End If
                    If lookupNotionalHVACSystemByUCID.ContainsKey(h) Then
                        destSystem = lookupNotionalHVACSystemByUCID(h)
                    Else
                        ' The notional air-side system is generated from the actual system type,
                        ' and it is created only the first time its helper is seen.
                        destSystem = notBRkls.HVACAirSide.GenerateNotionalAirSideSystem(SysType, m, ExcludeFromExport, Multiplicity)
                        m.Systems.Add(destSystem)

                        lookupNotionalHVACSystemByUCID.Add(h, destSystem)

                    End If
                    ' Adding the zone is what creates its member in destSystem, and the lookup by
                    ' destZone.GUID two lines down depends on that.
                    destSystem.AddZone(destZone)

                    ' memberCopyPrms is the zone's member in the actual system, and destMember is
                    ' its counterpart in the notional system.
                    Dim memberCopyPrms As TPDx2021.HVACSystemMember = srcSystem.FindMemberByGUID(z.GUID)

                    Dim destMember As TPDx2021.HVACSystemMember = destSystem.FindMemberByGUID(destZone.GUID)

                    ' Each zone gets two fresh descriptors, one for space heating and one for DHW.
                    ' Whether a zone shares plant with another zone is decided only later, by
                    ' IsEqual against uniqueCircuitId.
                    Dim currentZoneNotionalPlantDesc As New NotionalPlantDescription
                    Dim currentZoneNotionalPlantDescDHW As New NotionalPlantDescription

                    ' When the notional system has no member for this zone, the heating descriptor
                    ' keeps its defaults and no components are scanned. The DHW part further down
                    ' still runs.
                    If Not (destMember Is Nothing) Then
                        currentZoneNotionalPlantDesc.SpaceHeating = True
                        currentZoneNotionalPlantDesc.SpaceCooling = True
                        currentZoneNotionalPlantDescDHW.SpaceHeating = False


                        ' No_Lit and Side_Lit set NoLitSideLit on both descriptors; any other lit
                        ' type clears it.
                        If (uzm.TopLitSideLit = LitType.No_Lit Or uzm.TopLitSideLit = LitType.Side_Lit) Then
                            currentZoneNotionalPlantDesc.NoLitSideLit = True
                            currentZoneNotionalPlantDescDHW.NoLitSideLit = True
                        Else
                            currentZoneNotionalPlantDesc.NoLitSideLit = False
                            currentZoneNotionalPlantDescDHW.NoLitSideLit = False
                        End If


                        currentZoneNotionalPlantDesc.HighHWDemand = False
                        ' Only the DHW descriptor takes the activity's high-demand flag. The
                        ' heating descriptor always has False here, so hot water demand never
                        ' splits heat groups.
                        Dim activityHWSDemand As HWS_Demand = Project.HWS_DemandLookupv2021(ActivityID)
                        currentZoneNotionalPlantDescDHW.HighHWDemand = activityHWSDemand.IsHighDHWDemand()

                        Dim regsObject As TPDx2021.BRUKL_System = srcSystem.RegsObject
                        Dim haveNotionalSystemType As TPDx2021.tpdxEnums.SystemType = -1
                        If Not (z.System Is Nothing) Then

                            haveNotionalSystemType = z.System.Type
                            ' Heating-only system types switch cooling off, and Unknown switches
                            ' both services off; every other type keeps heating and cooling on.
                            ' TopLitHeatingOnly is read further down, so these flags must be set
                            ' before the component scans.
                            Select Case haveNotionalSystemType
                                Case tpdxEnums.SystemType.Commercial_IAQ_fresh_air_unit_for_AC_and_space_heating,
                                    tpdxEnums.SystemType.Commercial_heating_only_ceiling_mounted_fan_forced_or_radiators,
                                    tpdxEnums.SystemType.Commercial_heating_only_fan_forced,
                                    tpdxEnums.SystemType.Commercial_heating_only_radiators,
                                    tpdxEnums.SystemType.Domestic_heating_only_point_gas_fired
                                    currentZoneNotionalPlantDesc.SpaceHeating = True
                                    currentZoneNotionalPlantDesc.SpaceCooling = False

                                Case tpdxEnums.SystemType.Unknown
                                    currentZoneNotionalPlantDesc.SpaceHeating = False
                                    currentZoneNotionalPlantDesc.SpaceCooling = False

                                Case Else
                                    ' do nothing
                            End Select


                        End If

                        ' Copies the actual member's additional extract options onto the notional
                        ' member before its components are reworked.
                        memberCopyPrms.CopyAdditionalExtractOptionsToArgObject(destMember, Nothing, Nothing)

                        ' Pass one scans the actual system's own components, which all its zones
                        ' share; pass two scans the zone member's components. Both passes append
                        ' to the same NotGeneratorFuelTypeCol, and each heating boiler found
                        ' overwrites the descriptor's GUID, so the last boiler found wins.
                        For Each c In srcSystem.Components
                            Select Case c.ComponentType
                                Case TPDx2021.tpdxEnums.ComponentType.HeatCoil, TPDx2021.tpdxEnums.ComponentType.Radiator
                                    Dim circuitToCheck As TPDx2021.BaseCircuit

                                    If c.ComponentType = TPDx2021.tpdxEnums.ComponentType.HeatCoil Then
                                        ' If the cast to compPreHeat succeeds, Continue For skips
                                        ' the coil. If it fails, the InvalidCastException is
                                        ' swallowed and the coil is then handled as an ordinary
                                        ' heat coil.
                                        Try
                                            Dim tmpPreHeatCoil As TPDx2021.compPreHeat = CType(c, TPDx2021.compPreHeat)
                                            Continue For
                                        Catch ex As Exception

                                        End Try

                                        Dim tmpCoil As TPDx2021.compHeatCoil = CType(c, TPDx2021.compHeatCoil)
                                        circuitToCheck = tmpCoil.HeatingGroup.Circuit

                                    Else
                                        Dim tmpRad As TPDx2021.compZoneHeating = CType(c, TPDx2021.compZoneHeating)
                                        circuitToCheck = tmpRad.Group.Circuit

                                    End If
                                    For Each fuelCirc In circuitToCheck.Components
                                        ' The component must be a boiler, and its GroupType must
                                        ' have the Heating bit set; the boiler's circuit is
                                        ' reached through the coil's heating group or the
                                        ' radiator's group.
                                        If fuelCirc.ComponentType = TPDx2021.tpdxEnums.ComponentType.Boiler And (fuelCirc.GroupType And GroupType.Heating) Then
                                            Dim currentfuelCircBoiler As TPDx2021.compBoiler = CType(fuelCirc, TPDx2021.compBoiler)
                                            currentZoneNotionalPlantDesc.GUID = currentfuelCircBoiler.GUID
                                            ' One generator entry is added for each custom boiler
                                            ' profile, carrying that profile's capacity and heat
                                            ' pump kind.
                                            For Each boilerProfile As TPDx2021.compBoilerProfile In currentfuelCircBoiler.CustomBoilerProfiles
                                                Dim highCapHPBoiCalc As New HeatingGeneratorFuelType
                                                highCapHPBoiCalc.Capacity = boilerProfile.Capacity
                                                ' A heat pump profile on grid-supplied electricity
                                                ' counts as an electric heat pump; a heat pump
                                                ' profile on any other fuel counts as non-electric;
                                                ' every other profile clears both flags.
                                                If boilerProfile.IsHeatPump Then
                                                    If boilerProfile.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                                        highCapHPBoiCalc.ElectricHeatPump = True
                                                    Else
                                                        highCapHPBoiCalc.NonElectricHeatPump = True
                                                    End If
                                                Else
                                                    highCapHPBoiCalc.ElectricHeatPump = False
                                                    highCapHPBoiCalc.NonElectricHeatPump = False
                                                End If


                                                Dim IsHeatPump As Boolean = highCapHPBoiCalc.IsHeatPump
                                                Dim IsDistrictHeating As Boolean = currentfuelCircBoiler.IsNewDistrictHeating()


                                                ' The notional fuel depends on the actual fuel, on
                                                ' whether the profile is a heat pump, and on whether
                                                ' the boiler is new district heating.
                                                Dim haveHighBoiFuelSource As TPDx2021.tpdxEnums.FuelType = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingFuelSource(boilerProfile.FuelSource.Type, IsHeatPump, IsDistrictHeating)
                                                highCapHPBoiCalc.NotFuelSource = New FuelSourceDefaults(haveHighBoiFuelSource)

                                                ' The notional SCOP depends on the actual fuel, on
                                                ' the heat pump flag and on the descriptor's
                                                ' TopLitHeatingOnly, which reflects the lit type and
                                                ' system-type flags set above.
                                                highCapHPBoiCalc.NotGeneratorSCoP = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingSCOP(boilerProfile.FuelSource.Type,
                                                                                                                                       IsHeatPump,
                                                                                                                                       currentZoneNotionalPlantDesc.TopLitHeatingOnly())


                                                currentZoneNotionalPlantDesc.NotGeneratorFuelTypeCol.Add(highCapHPBoiCalc)


                                            Next

                                        End If
                                    Next

                                Case tpdxEnums.ComponentType.DirectElectric


                                    currentZoneNotionalPlantDesc.DirectElectric = True

                                    ' The heater's group must be an ElecGroup, or the cast throws
                                    ' and the outer Catch ends the run.
                                    Dim elecGrp As TPDx2021.ElecGroup = CType(DirectCast(c, TPDx2021.compZoneHeating).Group, TPDx2021.ElecGroup)
                                    Dim highNotElecCalcLow As New HeatingGeneratorFuelType
                                    ' Direct electric entries always get a capacity of 100,
                                    ' whatever the actual heater's size, and they are never heat
                                    ' pumps or district heating.
                                    highNotElecCalcLow.Capacity = 100
                                    highNotElecCalcLow.ElectricHeatPump = False
                                    highNotElecCalcLow.NonElectricHeatPump = False
                                    Dim highNotLowFuelSource As TPDx2021.tpdxEnums.FuelType = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingFuelSource(elecGrp.FuelSource.Type, False, False)

                                    highNotElecCalcLow.NotFuelSource = New FuelSourceDefaults(highNotLowFuelSource)


                                    highNotElecCalcLow.NotGeneratorSCoP = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingSCOP(elecGrp.FuelSource.Type, (False),
                                                                                                                           currentZoneNotionalPlantDesc.TopLitHeatingOnly())


                                    currentZoneNotionalPlantDesc.NotGeneratorFuelTypeCol.Add(highNotElecCalcLow)


                            End Select
                        Next

                        For Each c In memberCopyPrms.Components
                            ' Pass two skips preheat coils with a type test instead of a failed
                            ' cast. Unlike pass one, it applies the LPG factors and the SCOP reset
                            ' to the generators it adds.
                            If Not TypeOf (c) Is TPDx2021.compPreHeat Then

                                Select Case c.ComponentType
                                    Case TPDx2021.tpdxEnums.ComponentType.HeatCoil, TPDx2021.tpdxEnums.ComponentType.Radiator
                                        Dim circuitToCheck As TPDx2021.BaseCircuit
                                        If c.ComponentType = TPDx2021.tpdxEnums.ComponentType.HeatCoil Then
                                            Dim tmpCoil As TPDx2021.compHeatCoil = CType(c, TPDx2021.compHeatCoil)
                                            circuitToCheck = tmpCoil.HeatingGroup.Circuit

                                        Else
                                            Dim tmpRad As TPDx2021.compZoneHeating = CType(c, TPDx2021.compZoneHeating)
                                            circuitToCheck = tmpRad.Group.Circuit

                                        End If


                                        For Each fuelCirc In circuitToCheck.Components

                                            If fuelCirc.ComponentType = TPDx2021.tpdxEnums.ComponentType.Boiler And (fuelCirc.GroupType And GroupType.Heating) Then
                                                Dim currentfuelCircBoiler As TPDx2021.compBoiler = CType(fuelCirc, TPDx2021.compBoiler)
                                                currentZoneNotionalPlantDesc.GUID = currentfuelCircBoiler.GUID
                                                For Each boilerProfile As TPDx2021.compBoilerProfile In currentfuelCircBoiler.CustomBoilerProfiles
                                                    Dim highCapHPBoiCalc As New HeatingGeneratorFuelType
                                                    highCapHPBoiCalc.Capacity = boilerProfile.Capacity
                                                    If boilerProfile.IsHeatPump Then
                                                        If boilerProfile.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                                            highCapHPBoiCalc.ElectricHeatPump = True
                                                        Else
                                                            highCapHPBoiCalc.NonElectricHeatPump = True
                                                        End If
                                                    Else
                                                        highCapHPBoiCalc.ElectricHeatPump = False
                                                        highCapHPBoiCalc.NonElectricHeatPump = False
                                                    End If


                                                    Dim IsHeatPump As Boolean = highCapHPBoiCalc.IsHeatPump
                                                    Dim IsDistrictHeating As Boolean = currentfuelCircBoiler.IsNewDistrictHeating()
                                                    Dim haveHighBoiFuelSource As TPDx2021.tpdxEnums.FuelType = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingFuelSource(boilerProfile.FuelSource.Type,
                                                                                                                                                           IsHeatPump,
                                                                                                                                                           IsDistrictHeating)


                                                    highCapHPBoiCalc.NotFuelSource = New FuelSourceDefaults(haveHighBoiFuelSource)
                                                    ' LPG keeps the actual source's CO2 and
                                                    ' primary energy factors on the notional fuel
                                                    ' source.
                                                    If boilerProfile.FuelSource.Type = tpdxEnums.FuelType.LPG Then

                                                        highCapHPBoiCalc.NotFuelSource.SetCustomCO2Factor(boilerProfile.FuelSource.CO2Factor)
                                                        highCapHPBoiCalc.NotFuelSource.SetCustomPEFactor(boilerProfile.FuelSource.AnnualPEFactor)
                                                    End If

                                                    highCapHPBoiCalc.NotGeneratorSCoP = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingSCOP(boilerProfile.FuelSource.Type,
                                                                                                                                           IsHeatPump,
                                                                                                                                           currentZoneNotionalPlantDesc.TopLitHeatingOnly())

                                                    ' A notional SCOP of 101 or less clears both
                                                    ' heat-pump flags, so the generator is then treated
                                                    ' as non-heat-pump even where the actual profile is
                                                    ' a heat pump. The system-level pass above applies
                                                    ' neither this reset nor the LPG factors.
                                                    If highCapHPBoiCalc.NotGeneratorSCoP <= 101 Then
                                                        highCapHPBoiCalc.ElectricHeatPump = False
                                                        highCapHPBoiCalc.NonElectricHeatPump = False
                                                    End If
                                                    currentZoneNotionalPlantDesc.NotGeneratorFuelTypeCol.Add(highCapHPBoiCalc)


                                                Next
                                            End If

                                        Next

                                    Case tpdxEnums.ComponentType.DirectElectric

                                        currentZoneNotionalPlantDesc.DirectElectric = True
                                        Dim elecGrp As TPDx2021.ElecGroup = CType(DirectCast(c, TPDx2021.compZoneHeating).Group, TPDx2021.ElecGroup)

                                        Dim highNotElecCalcLow As New HeatingGeneratorFuelType
                                        highNotElecCalcLow.Capacity = 100
                                        highNotElecCalcLow.ElectricHeatPump = False
                                        highNotElecCalcLow.NonElectricHeatPump = False
                                        Dim highNotLowFuelSource As TPDx2021.tpdxEnums.FuelType = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingFuelSource(elecGrp.FuelSource.Type, False, False)

                                        highNotElecCalcLow.NotFuelSource = New FuelSourceDefaults(highNotLowFuelSource)


                                        highNotElecCalcLow.NotGeneratorSCoP = notBRkls.HVACSpaceHeating.NotionalSpaceHeatingSCOP(elecGrp.FuelSource.Type, (False),
                                                                                                                                currentZoneNotionalPlantDesc.TopLitHeatingOnly())


                                        currentZoneNotionalPlantDesc.NotGeneratorFuelTypeCol.Add(highNotElecCalcLow)


                                End Select


                            End If


                        Next

                    End If

                    ' The DHW descriptor is never marked direct electric; its generators come only
                    ' from boilers on the zone's DHW circuit.
                    currentZoneNotionalPlantDescDHW.DirectElectric = False

                    ' Every zone with a system is expected to have a DHW group with a circuit. A
                    ' Nothing here throws, and the outer Catch ends the run.
                    For Each c In srcZone.DHWGroup.Circuit.Components

                        ' Only components that are boilers and have the DHW bit set in GroupType
                        ' contribute, and the last such boiler's GUID becomes the descriptor's
                        ' GUID.
                        If c.ComponentType = TPDx2021.tpdxEnums.ComponentType.Boiler And (c.GroupType And GroupType.DHW) Then

                            Dim currentComp As TPDx2021.compBoiler = CType(c, TPDx2021.compBoiler)
                            currentZoneNotionalPlantDescDHW.GUID = currentComp.GUID

                            ' Both totals are reset for each boiler, so Factor reflects only the
                            ' last DHW boiler that has profiles.
                            Dim newFactorVal As Double = 0

                            Dim HPPowerTotal As Double = 0


                            For Each boilerProfile As TPDx2021.compBoilerProfile In currentComp.CustomBoilerProfiles

                                Dim highCapHPBoiCalc As New HeatingGeneratorFuelType

                                highCapHPBoiCalc.Capacity = boilerProfile.Capacity
                                ' HPPowerTotal adds up every profile's capacity, heat pump or not,
                                ' and becomes the denominator of Factor.
                                HPPowerTotal += boilerProfile.Capacity


                                If boilerProfile.IsHeatPump Then

                                    If boilerProfile.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                        highCapHPBoiCalc.ElectricHeatPump = True
                                    Else
                                        highCapHPBoiCalc.NonElectricHeatPump = True
                                    End If

                                Else
                                    highCapHPBoiCalc.ElectricHeatPump = False
                                    highCapHPBoiCalc.NonElectricHeatPump = False
                                End If


                                Dim IsHeatPump As Boolean = highCapHPBoiCalc.IsHeatPump
                                Dim IsDistrictHeating As Boolean = currentComp.IsNewDistrictHeating()
                                ' For DHW, the notional fuel and SCOP also depend on the
                                ' activity's high-demand flag.
                                Dim haveHighBoiFuelSource As TPDx2021.tpdxEnums.FuelType = notBRkls.HVACDHW.NotionalDHWFuelSource(
                                                                                                boilerProfile.FuelSource.Type,
                                                                                                IsHeatPump,
                                                                                                currentZoneNotionalPlantDescDHW.HighHWDemand,
                                                                                                IsDistrictHeating)

                                highCapHPBoiCalc.NotFuelSource = New FuelSourceDefaults(haveHighBoiFuelSource)

                                If boilerProfile.FuelSource.Type = tpdxEnums.FuelType.LPG Then
                                    highCapHPBoiCalc.NotFuelSource.SetCustomCO2Factor(boilerProfile.FuelSource.CO2Factor)
                                    highCapHPBoiCalc.NotFuelSource.SetCustomPEFactor(boilerProfile.FuelSource.AnnualPEFactor)
                                End If

                                highCapHPBoiCalc.NotGeneratorSCoP = notBRkls.HVACDHW.NotionalDHWSCOP(
                                                                                boilerProfile.FuelSource.Type,
                                                                                IsHeatPump,
                                                                                currentZoneNotionalPlantDescDHW.HighHWDemand)


                                ' Any profile that needs storage marks the whole descriptor as
                                ' stored, and only the capacity of those profiles goes into the
                                ' numerator of Factor.
                                If notBRkls.HVACDHW.NotionalDHWHasStorageAndSecondaryCirculation(boilerProfile.FuelSource.Type,
                                                                                                 IsHeatPump,
                                                                                                 currentZoneNotionalPlantDescDHW.HighHWDemand) Then
                                    currentZoneNotionalPlantDescDHW.HasStorageAndSecondaryCirculation = True
                                    newFactorVal += boilerProfile.Capacity

                                End If
                                ' The same SCOP threshold as in pass two of space heating clears
                                ' both heat pump flags.
                                If highCapHPBoiCalc.NotGeneratorSCoP <= 101 Then
                                    highCapHPBoiCalc.ElectricHeatPump = False
                                    highCapHPBoiCalc.NonElectricHeatPump = False
                                End If

                                currentZoneNotionalPlantDescDHW.NotGeneratorFuelTypeCol.Add(highCapHPBoiCalc)

                            Next

                            ' Factor is the share of capacity that needs storage. For example,
                            ' profiles of 40 and 60 where only the 40 needs storage give 40 / 100
                            ' = 0.4. A boiler with no profiles gives 0 / 0, which is NaN for
                            ' Double.
                            currentZoneNotionalPlantDescDHW.Factor = (newFactorVal / HPPowerTotal)

                        End If


                    Next

                    ' The notional member's components are rewired to the notional plant; the
                    ' actual plant is never pointed at.
                    If Not (destMember Is Nothing) Then
                        For Each srcc In destMember.Components
                            Select Case srcc.ComponentType
                                Case TPDx2021.tpdxEnums.ComponentType.Fan
                                    Dim actualFan As TPDx2021.compFan = CType(srcc, TPDx2021.compFan)

                                    Dim grpFan As TPDx2021.ElecGroup = Nothing
                                    For Each g As TPDx2021.ElecGroup In m.Plantroom.ElectricGroups
                                        ' The fan group is found by its exact name, so the first
                                        ' fan creates it and every later fan in the model reuses
                                        ' it.
                                        If g.Name = "Electrical Group - Fans" Then
                                            grpFan = g
                                            Exit For
                                        End If
                                    Next
                                    If grpFan Is Nothing Then
                                        grpFan = New TPDx2021.ElecGroup(m.Plantroom)
                                        grpFan.Name = "Electrical Group - Fans"
                                        grpFan.FuelSource = gasPrices
                                        m.Plantroom.ElectricGroups.Add(grpFan)
                                    End If

                                    actualFan.ElecGroup = grpFan


                                Case TPDx2021.tpdxEnums.ComponentType.CoolCoil
                                    Dim actualCoolCoil As TPDx2021.compCoolCoil = CType(srcc, TPDx2021.compCoolCoil)
                                    ' This is an exact type test, so only members whose runtime
                                    ' type is sysMixedModeMember go to the mixed-mode chiller
                                    ' group; all other members use the standard group.
                                    If destMember.GetType() Is GetType(TPDx2021.sysMixedModeMember) Then
                                        'Add notional Plant cooling for mixed-mode system
                                        actualCoolCoil.CoolGroup = notionalMMChillerGroup
                                        notionalMMChillerGroupIsUsed = True
                                    Else
                                        actualCoolCoil.CoolGroup = notionalChillerGroup
                                        notionalChillerGroupIsUsed = True
                                    End If

                                Case tpdxEnums.ComponentType.HeatCoil

                                    Dim copyHCoil As TPDx2021.compHeatCoil = CType(srcc, TPDx2021.compHeatCoil)
                                    Dim lookupNotionalKey As NotionalPlantDescription = Nothing
                                    ' The heat coil and the radiator of one zone use the same
                                    ' descriptor, so they resolve to the same canonical key and
                                    ' the same heat group.
                                    For Each uk In uniqueCircuitId
                                        If uk.IsEqual(currentZoneNotionalPlantDesc) Then
                                            lookupNotionalKey = uk
                                            Exit For
                                        End If
                                    Next
                                    If lookupNotionalKey Is Nothing Then
                                        uniqueCircuitId.Add(currentZoneNotionalPlantDesc)
                                        lookupNotionalKey = currentZoneNotionalPlantDesc
                                    End If
                                    Dim haveHCirc As TPDx2021.HeatGroup = Nothing
                                    ' A heat group is created only when a coil or radiator asks
                                    ' for one. A descriptor whose zone has neither gets no heat
                                    ' group and no heating circuit, even if it collected
                                    ' generators.
                                    If lookupHeatGroupsByUCID.ContainsKey(lookupNotionalKey) Then
                                        haveHCirc = lookupHeatGroupsByUCID(lookupNotionalKey)
                                    Else
                                        haveHCirc = New TPDx2021.HeatGroup(m.Plantroom)
                                        m.Plantroom.HeatGroups.Add(haveHCirc)
                                        lookupHeatGroupsByUCID.Add(lookupNotionalKey, haveHCirc)
                                    End If

                                    copyHCoil.HeatingGroup = haveHCirc

                                Case TPDx2021.tpdxEnums.ComponentType.DirectElectric

                                    ' A direct electric component here only produces a console
                                    ' line; its group is left as it was.
                                    Console.WriteLine("WARNING: SHOULD NOT GET HERE")

                                Case TPDx2021.tpdxEnums.ComponentType.Radiator
                                    Dim copyRad As TPDx2021.compZoneHeating = CType(srcc, TPDx2021.compZoneHeating)
                                    Dim lookupNotionalKey As NotionalPlantDescription = Nothing
                                    For Each uk In uniqueCircuitId
                                        If uk.IsEqual(currentZoneNotionalPlantDesc) Then
                                            lookupNotionalKey = uk
                                            Exit For
                                        End If
                                    Next
                                    If lookupNotionalKey Is Nothing Then
                                        uniqueCircuitId.Add(currentZoneNotionalPlantDesc)
                                        lookupNotionalKey = currentZoneNotionalPlantDesc
                                    End If

                                    Dim haveHCirc As TPDx2021.HeatGroup = Nothing
                                    If lookupHeatGroupsByUCID.ContainsKey(lookupNotionalKey) Then
                                        haveHCirc = lookupHeatGroupsByUCID(lookupNotionalKey)
                                    Else
                                        haveHCirc = New TPDx2021.HeatGroup(m.Plantroom)
                                        m.Plantroom.HeatGroups.Add(haveHCirc)
                                        lookupHeatGroupsByUCID.Add(lookupNotionalKey, haveHCirc)
                                    End If
                                    copyRad.Group = haveHCirc

                                Case TPDx2021.tpdxEnums.ComponentType.Exchanger
                                    Dim copyXCHG As TPDx2021.compExchanger = CType(srcc, TPDx2021.compExchanger)
                                    ' This overwrites the sensible efficiency with the country
                                    ' value chosen before the zone loop.
                                    copyXCHG.SensibleEfficiency = tmpDefaultHeatExchangerEfficiency


                            End Select
                        Next    ' Step through all components


                        ' This runs after the component loop on purpose: it clears fan groups that
                        ' the loop has just set to the shared fan group. The system type is taken
                        ' from the actual member's parent.
                        Select Case memberCopyPrms.Parent.Type
                            Case tpdxEnums.SystemType.gsFancoils_All

                                Dim fanCoilTypeOBjDest As TPDx2021.sysFancoilMember = CType(destMember, TPDx2021.sysFancoilMember)
                                fanCoilTypeOBjDest.TerminalFan.ElecGroup = Nothing
                                fanCoilTypeOBjDest.FreshAirFan.ElecGroup = Nothing
                                fanCoilTypeOBjDest.ExtractFan.ElecGroup = Nothing

                            Case tpdxEnums.SystemType.gsSelfContained_Cooling

                                ' Self-contained cooling members are also cast to
                                ' sysFancoilMember, and only the terminal fan is cleared.
                                Dim selfContainedSysDest As TPDx2021.sysFancoilMember = CType(destMember, TPDx2021.sysFancoilMember)
                                selfContainedSysDest.TerminalFan.ElecGroup = Nothing

                        End Select

                    End If   ' DestMember isn't Null


                    ' This runs whether or not destMember exists, so every zone with an actual
                    ' system gets a DHW group. DHW descriptors are looked up in the same
                    ' collection that holds the heating descriptors.
                    Dim tmpHDict As NotionalPlantDescription = Nothing ' No match
                    For Each clsDict In uniqueCircuitId
                        If clsDict.IsEqual(currentZoneNotionalPlantDescDHW) = True Then
                            tmpHDict = clsDict
                            Exit For
                        End If
                    Next
                    If tmpHDict Is Nothing Then
                        uniqueCircuitId.Add(currentZoneNotionalPlantDescDHW)
                        tmpHDict = currentZoneNotionalPlantDescDHW
                    End If

                    'Hot Water (DHW) lookupNotionalKey required:
                    Dim haveDHCirc As TPDx2021.DHWGroup = Nothing
                    If lookupDHWGroupsByUCID.ContainsKey(tmpHDict) Then
                        haveDHCirc = lookupDHWGroupsByUCID(tmpHDict)
                    Else
                        haveDHCirc = New TPDx2021.DHWGroup(m.Plantroom)
                        m.Plantroom.DHWGroups.Add(haveDHCirc)


                        lookupDHWGroupsByUCID.Add(tmpHDict, haveDHCirc)
                    End If

                    ' Zones whose DHW descriptors compare equal end up on the same notional DHW
                    ' group, and the DHW area calculation relies on that.
                    destZone.DHWGroup = haveDHCirc

                End If

            Next    ' Zones


            ''''''''''''''''''''''''''''''''''''''''
            'Now set up the circuits and generators
            ''''''''''''''''''''''''''''''''''''''''


            For Each kv As KeyValuePair(Of NotionalPlantDescription, TPDx2021.HeatGroup) In lookupHeatGroupsByUCID
                Dim ucid As NotionalPlantDescription = kv.Key
                Dim grp As TPDx2021.HeatGroup = kv.Value

                ' A heat group whose descriptor collected no generators gets no circuit; the group
                ' stays in the plantroom unconnected.
                If ucid.NotGeneratorFuelTypeCol.Count = 0 Then
                    Continue For
                End If

                ' The generator builds a one-boiler circuit from the descriptor's generator list
                ' and connects it to grp.
                Dim circ As TPDx2021.hcircOneBoiler = notBRkls.HVACSpaceHeating.GenerateNotionalSpaceHeatingCircuit(m.Plantroom,
                                                                   gasPrices,
                                                                   ucid,
                                                                   grp)

                m.Plantroom.Circuits.Add(circ)

            Next

            For Each kvpair As KeyValuePair(Of NotionalPlantDescription, TPDx2021.DHWGroup) In lookupDHWGroupsByUCID
                Dim ucid As NotionalPlantDescription = kvpair.Key
                Dim grp As TPDx2021.DHWGroup = kvpair.Value
                ' Storage descriptors get a tanked circuit sized by floor area; all others get a
                ' circuit with no tank.
                If ucid.HasStorageAndSecondaryCirculation Then
                    ' The area is measured over the zones in m that point at grp, so this step
                    ' must come after every zone's DHW group has been assigned.
                    Dim areaServedByDHW As Double = DHWAreaCalculator.CalculateFloorAreaServedByDHW(m, grp)

                    ' Scaling only applies when Factor is strictly between 0 and 1. With Factor
                    ' 0.4 and 500 of area, the circuit is sized for 200. A Factor of 0, 1 or NaN
                    ' fails the test, and the full area is used.
                    If 0 < ucid.Factor And ucid.Factor < 1 Then
                        areaServedByDHW = areaServedByDHW * ucid.Factor
                    End If

                    Dim dhwTankedCircuit As TPDx2021.dcircBoilerTank = notBRkls.HVACDHW.GenerateNotionalDHWStorageCircuit(
                                                            m.Plantroom,
                                                            gasPrices,
                                                            ucid,
                                                            grp,
                                                            areaServedByDHW)
                    m.Plantroom.Circuits.Add(dhwTankedCircuit)
                Else
                    Dim dhwNoStorageCircuit As TPDx2021.dcircBoilerNoTank =
                        notBRkls.HVACDHW.GenerateNotionalDHWNoStorageCircuit(m.Plantroom,
                                                                        gasPrices,
                                                                        ucid,
                                                                        grp)

                    m.Plantroom.Circuits.Add(dhwNoStorageCircuit)

                End If


            Next

            Dim HVACNotionalCooling As INotionalHVACCooling = notBRkls.HVACCooling

            ' The final True or False tells the cooling generator whether the circuit serves the
            ' mixed-mode group.
            If notionalChillerGroupIsUsed Then
                Dim chilCircuit As TPDx2021.ccircOneChiller = HVACNotionalCooling.CreateCoolingCircuit(m.Plantroom,
                                                                                                       notionalChillerGroup,
                                                                                                       gasPrices,
                                                                                                       False)
                m.Plantroom.Circuits.Add(chilCircuit)

            End If

            If notionalMMChillerGroupIsUsed Then
                Dim chilCircuit As TPDx2021.ccircOneChiller = HVACNotionalCooling.CreateCoolingCircuit(m.Plantroom,
                                                                                                       notionalMMChillerGroup,
                                                                                                       gasPrices,
                                                                                                       True)
                m.Plantroom.Circuits.Add(chilCircuit)
            End If


            ' A second fuel source, grid-displaced electricity, is added; here it is only passed
            ' to the PV panel.
            Dim electricityPrices As TPDx2021.FuelSourceDefaults = New FuelSourceDefaults(tpdxEnums.FuelType.GridDisplacedElectricity)
            m.Plantroom.FuelSources.Add(electricityPrices)


            ' Me.Areas is replaced on the building and rebuilt from the actual template, so any
            ' later code that reads Areas sees these values.
            Me.Areas = New AreaCalculator(Me.SourceSets, source_m, Project.Building.FoundationArea, Project.Building.NumberOfStoreys, Project.Building.FoundationAreaMethod)
            ' This reads results from the actual run's result set, so those results must exist
            ' before the notional model is prepared.
            Dim ProportionOfPVArea As Double = fs.ParentRun.ActualFileSet.ResultSet.GetProportionOfHeatDemandMetByHeatPump()
            Dim oNPV As INotionalPV = notBRkls.PV
            Dim NewPVPanel As TPDx2021.PVPanel = oNPV.GenerateNotionalPVPanel(m.Plantroom, Areas, ProportionOfPVArea, electricityPrices)

            ' The PV rules can return Nothing, and in that case no renewable is added.
            If Not (NewPVPanel Is Nothing) Then
                m.Plantroom.Renewables.Add(NewPVPanel)
            End If

            ' Notional initialisation runs once every component has been rewired, including any
            ' that change after it only through the loop below.
            For Each sys In m.Systems
                sys.InitSpecial(tpdxEnums.InitType.Notional)
            Next

            ' Every electric group, including the fan group and any group made by the circuit
            ' generators, ends up on gasPrices.
            For Each grp In m.Plantroom.ElectricGroups
                grp.FuelSource = gasPrices
            Next


            If Not (bgw Is Nothing) Then
                If bgw.CancellationPending = True Then
                    Return Nothing
                End If
            End If


            msg = "Sizing flowrates"

            ' Flow-rate sizing receives the worker and runData and works on the complete model
            ' before coil sizing.
            SizeFlowRatesNotional(m, bgw, runData)

            If Not (bgw Is Nothing) Then
                If bgw.CancellationPending = True Then
                    Return Nothing
                End If
            End If

            msg = "Sizing coils"

            ' Coils are sized with the same routine used for the actual model, applied to m.
            SetupActualCoilSizing(m)

            ' fs is only updated on this success path, so a failure or cancel at any earlier point
            ' leaves its previous template in place.
            fs.TPDxTemplate = m

        Catch ex As Exception

            ' The message box blocks until it is dismissed. Callers get Nothing for both a failure
            ' and a cancellation, and they can only tell the two apart from the worker's
            ' CancellationPending.
            MsgBox("Error at step: " & msg & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            Return Nothing
        End Try
        ' This is checked again after the Catch; a cancel returns Nothing only when fs does not
        ' already hold the new model.
        If Not (bgw Is Nothing) Then
            If bgw.CancellationPending = True AndAlso fs.TPDxTemplate IsNot m Then
                Return Nothing
            End If
        End If

        ' On success, the returned model is the same instance that was just stored in
        ' fs.TPDxTemplate.
        Return m
    End Function


End Class
