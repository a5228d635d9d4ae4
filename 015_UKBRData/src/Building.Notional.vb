' Builds the notional building's TPDx model from the actual building's TPDx template. Each
' template zone is cloned, and zones that agree on activity, system type, multiplicity and export
' exclusion share one notional HVAC system. Each zone's heating and hot-water plant is reduced to
' NotionalPlantDescription records of fuel, capacity and SCoP, and zones whose records compare
' equal through isEqual share one heat or DHW group. After the zone loop, each group gets a
' generated boiler circuit built from those records, and used cool groups get a single-chiller
' circuit with a flat efficiency profile. Systems are then initialised from the country, flow
' rates and coils are sized in that order, and the model is stored on the file set. Cancellation
' through the BackgroundWorker is checked between stages, and any exception is reported by step
' name.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports TPDx
Imports TPDx.tpdxEnums
Imports UKBRData.HelperClasses
Imports System.Text.RegularExpressions

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Returns the new notional Model, which is also stored in fs.TPDxTemplate on success. Returns
    ''' Nothing when bgw reports cancellation or any step throws. The template is read through
    ''' fs.ParentRun.ActualFileSet while the result is written to fs, so the template read and the
    ''' one replaced can belong to different file sets.
    ''' </summary>
    Public Function PrepareNotionalTPDx(fs As FileSet, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing) As Model

        ' Holds the name of the stage in progress so the Catch block can say where a failure
        ' happened. It stays empty until the zone work begins, so an error in the circuit
        ' initialisation before that is reported with an empty step.
        Dim step_name As String = ""
        Dim result As Model = Nothing


        ' The zones, systems and plant circuits walked below all come from this template of the
        ' actual building.
        Dim tpdxTemplate As Model = fs.ParentRun.ActualFileSet.TPDxTemplate
        Dim buildingSource As Model = Me.TPDxSource

        Try



            ' A cancellation requested before any work returns Nothing and leaves fs untouched.
            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then Return Nothing
            End If




            ' Components of every template circuit are initialised before the loops below walk
            ' circuit components looking for boilers.
            For Each circ As BaseCircuit In tpdxTemplate.Plantroom.Circuits
                circ.InitComponents()
            Next

            step_name = "Create Notional systems from actual HVAC data"

            result = New Model

            ' The regulations country is taken from this building's Country before any notional
            ' system is created or any lookup is made.
            Model.RegsCountry = GetTPDxRegsCountry(Me.Country)

            result.TPDFilePath = fs.TPDFile.FilePath

            ' The TSD list is rebuilt from scratch. Every TSD file of every building set in fs is
            ' added in order, so a file listed in two sets appears twice.
            result.TSDs.Clear()
            For Each buildingset As BuildingSet In fs.BuildingSet
                For Each tsd As FileDetails In buildingset.TSDFiles
                    result.TSDs.Add(tsd.FilePath)
                Next
            Next

            ' Each template zone is cloned into the result in the template's zone order. The main
            ' loop finds each clone again through the template zone's GUID.
            Dim ZonesMap As New Dictionary(Of TPDx.Zone, TPDx.Zone)
            For Each tpdxzone As TPDx.Zone In tpdxTemplate.Zones
                Dim newTPDxZone As TPDx.Zone = tpdxzone.Clone
                ZonesMap.Add(tpdxzone, newTPDxZone)
                result.Zones.Add(newTPDxZone)
            Next

            ' This grid electricity source is added first. It is reused for every pump, for the
            ' shared fan electrical group and for every chiller profile created below.
            Dim electricFuelSource As New FuelSource(FuelType.GridSuppliedElectricity)
            result.Plantroom.FuelSources.Add(electricFuelSource)


            ' Both cool groups are added to the plantroom before it is known whether any coil
            ' needs them. The Used flags only decide, after the zone loop, whether each group gets
            ' a chiller circuit, so an unused group stays in the plantroom without one.
            Dim spaceCoolGroup As New CoolGroup
            result.Plantroom.CoolGroups.Add(spaceCoolGroup)
            Dim spaceCoolGroupUsed As Boolean = False

            Dim mixedModeCoolGroup As New CoolGroup
            result.Plantroom.CoolGroups.Add(mixedModeCoolGroup)
            Dim mixedModeCoolGroupUsed As Boolean = False


            ' plantDescriptions holds one stored instance per distinct description, compared with
            ' isEqual. The group dictionaries are keyed by those stored instances, which is why
            ' each find-or-add scan runs before any dictionary lookup.
            Dim plantDescriptions As New Collection(Of NotionalPlantDescription)

            Dim spaceHeatGroup As New Dictionary(Of NotionalPlantDescription, HeatGroup)
            Dim dhwGroups As New Dictionary(Of NotionalPlantDescription, TPDx.DHWGroup)
            Dim elecGroups As New Dictionary(Of NotionalPlantDescription, TPDx.ElecGroup)


            ' coilPairs and coilSystems work the same way for systems: each ICHVACPair found with
            ' Matches stands for one notional HVACSystem.
            Dim coilPairs As New Collection(Of ICHVACPair)
            Dim coilSystems As New Dictionary(Of ICHVACPair, HVACSystem)

            ' This is the main pass, one template zone at a time. It finds or creates the notional
            ' system, describes the zone's heating and hot-water plant, links the new member's
            ' coils and fans to notional groups, then attaches a DHW group. A zone whose template
            ' has no System is left as cloned.
            For Each tpdxzone As TPDx.Zone In tpdxTemplate.Zones

                ' Cancellation is checked for each zone. Returning here drops the partly built
                ' result and leaves fs.TPDxTemplate unchanged.
                If bgw IsNot Nothing Then
                    If bgw.CancellationPending Then Return Nothing
                End If

                ' newzone is the clone made above. srczone is this building's own zone with the
                ' same GUID, and it supplies the activity and lighting type used below.
                Dim newzone As TPDx.Zone = result.ZoneByGUID(tpdxzone.GUID)
                Dim srczone As Zone = GetZoneByGUID(tpdxzone.GUID)

                Dim templateSystem As HVACSystem = tpdxzone.System
                Dim targetSystem As HVACSystem
                targetSystem = Nothing

                If templateSystem IsNot Nothing Then

                    ' These four values form the grouping key, and zones that agree on all four
                    ' share one notional system. For example, two zones with activity 12, type
                    ' sysFancoil, multiplicity 1 and not excluded end in a single sysFancoil: the
                    ' first zone creates it and the second is only added to it.
                    Dim targetActivityID As Integer = srczone.ActivityID
                    Dim targetSystemType As SystemType = templateSystem.Type
                    Dim targetSystemNum As Integer = templateSystem.Multiplicity
                    Dim targetSystemExcl As Boolean = templateSystem.ExcludeFromExport

                    Dim srczonedhwgroup As DHWGroup = tpdxzone.DHWGroup

                    Dim targetPair As ICHVACPair = Nothing
                    ' This is a linear search with Matches, and the first match wins. A new pair
                    ' is appended only when none matches, so each key gets one pair.
                    For Each pair As ICHVACPair In coilPairs
                        If pair.Matches(targetActivityID, targetSystemType, targetSystemNum, targetSystemExcl) Then
                            targetPair = pair
                            Exit For
                        End If
                    Next
                    If targetPair Is Nothing Then
                        targetPair = New ICHVACPair(targetActivityID, targetSystemType, targetSystemNum, targetSystemExcl)
                        coilPairs.Add(targetPair)
                    End If

                    If coilSystems.ContainsKey(targetPair) Then
                        targetSystem = coilSystems(targetPair)
                    Else

                        ' The notional class follows the template type. The two-pipe, four-pipe,
                        ' VRF, micro-bore, natural circulation loop and fancoil types all become
                        ' sysFancoil, and positive relative ventilation becomes sysMechVent. A
                        ' type not listed leaves targetSystem as Nothing, so the next line throws
                        ' and the error is reported under this step.
                        Select Case targetSystemType
                            Case SystemType.sysOccupiedAndUnheated
                                targetSystem = New sysOccupiedUnheated
                            Case SystemType.sysNatVent
                                targetSystem = New TPDx.sysNatVent
                            Case SystemType.sysExtractOnly
                                targetSystem = New sysExtractOnly
                            Case SystemType.sysMechVent, SystemType.stPositiveRelVent
                                targetSystem = New TPDx.sysMechVent
                            Case SystemType.stTwoPipeUnregulatedNonVAV, SystemType.stTwoPipeUnregulatedVAV, SystemType.sysVRF,
                                 SystemType.stTwoPipeAndTwoWireCapability,
                                 SystemType.stFourPipeUnregulatedNonVAV, SystemType.stFourPipeUnregulatedVAV,
                                 SystemType.stMicroBore, SystemType.stNaturalCirculationLoops, SystemType.sysFancoil
                                targetSystem = New sysFancoil
                            Case SystemType.sysFancoilHeatingOnly
                                targetSystem = New sysFancoilHeatingOnly
                            Case SystemType.sysMixedMode
                                targetSystem = New TPDx.sysMixedMode
                        End Select
                        ' The new system takes the template's exclusion flag, the name "Notional"
                        ' and the template's multiplicity. It is registered in coilSystems so that
                        ' later zones with the same key reuse it.
                        targetSystem.ExcludeFromExport = templateSystem.ExcludeFromExport
                        result.Systems.Add(targetSystem)

                        coilSystems.Add(targetPair, targetSystem)
                        targetSystem.Name = "Notional"


                        'clone templateSystem's multiplicty
                        targetSystem.Multiplicity = targetSystemNum

                    End If

                    ' Every zone with a system is added here, including the zone that caused the
                    ' system to be created. The member this creates is looked up straight after by
                    ' the zone's GUID.
                    targetSystem.AddZone(newzone)


                    ' templateSystemMember is the zone's entry in the actual system and supplies
                    ' member-level heating components. notionalSystemMember is the new entry whose
                    ' coils and fans get relinked. When the notional member is Nothing, heating
                    ' analysis and coil linking are skipped and only hot water is handled.
                    Dim templateSystemMember As HVACSystemMember = templateSystem.FindMemberByGUID(tpdxzone.GUID)
                    Dim notionalSystemMember As HVACSystemMember = targetSystem.FindMemberByGUID(newzone.GUID)


                    ' notHeat describes the zone's space-heating plant and notDHW its hot-water
                    ' plant. Both are new for each zone and become shared only through the isEqual
                    ' scans below.
                    Dim notHeat As New NotionalPlantDescription
                    Dim notDHW As New NotionalPlantDescription


                    If notionalSystemMember IsNot Nothing Then




                        notHeat.SpaceHeating = True
                        notDHW.SpaceHeating = False
                        ' Zones that are not lit or only side lit get NoLitSideLit on both
                        ' descriptions, and any other lighting type clears the flag. The flag is
                        ' passed to every SCoPLookup for the zone.
                        If srczone.TopLitSideLit = LitType.No_Lit Or srczone.TopLitSideLit = LitType.Side_Lit Then
                            ' Add in No Lit in there for side lit 
                            notHeat.NoLitSideLit = True
                            notDHW.NoLitSideLit = True
                        Else
                            notHeat.NoLitSideLit = False
                            notDHW.NoLitSideLit = False
                        End If
                        notDHW.Radiant = False

                        'sets Heat/Cool to Radiant
                        Select Case DirectCast(templateSystem.RegsObject, BRUKL_System).HVACType.Type
                            Case TPDx.hvacType.Urh, TPDx.hvacType.Frh, TPDx.hvacType.Mrh
                                notHeat.Radiant = True

                            Case Else
                                notHeat.Radiant = False
                        End Select


                        ' This first pass covers system-level components. Each heating coil or
                        ' radiator is traced to its circuit, and every boiler there with the
                        ' Heating group bit adds one HeatingGeneratorFuelType per custom profile
                        ' to notHeat. A direct electric component adds one electric entry instead.
                        ' Entries from this pass and from the member pass below go into the same
                        ' collection.
                        For Each bc As compBase In templateSystem.Components
                            Select Case bc.ComponentType

                                Case ComponentType.HeatCoil, ComponentType.Radiator
                                    Dim templateBoiler As compBoiler
                                    Dim heatCircuit As BaseCircuit
                                    ' A heat coil that casts to compPreHeat is skipped with Exit
                                    ' Select. For any other heat coil the cast throws
                                    ' InvalidCastException, the empty Catch swallows it, and the
                                    ' coil's own heating group circuit is used.
                                    If bc.ComponentType = ComponentType.HeatCoil Then
                                        Try

                                            Dim templatePreHeat As compPreHeat = CType(bc, compPreHeat)
                                            'only add it to DHW but we iterate through the preheat circuit to find the boiler
                                            Exit Select
                                        Catch ex As Exception

                                        End Try
                                        heatCircuit = DirectCast(bc, compHeatCoil).HeatingGroup.Circuit
                                    Else
                                        heatCircuit = DirectCast(bc, compZoneHeating).Group.Circuit
                                    End If
                                    For Each boilerComponent As compBase In heatCircuit.Components
                                        ' GroupType is tested as a flag set, so a boiler carrying
                                        ' both the heating and DHW bits also passes. notHeat.GUID
                                        ' ends as the GUID of the last matching boiler met in
                                        ' either pass.
                                        If (boilerComponent.ComponentType = ComponentType.Boiler And (boilerComponent.GroupType And tpdxEnums.GroupType.Heating)) Then
                                            templateBoiler = DirectCast(boilerComponent, compBoiler)
                                            notHeat.GUID = templateBoiler.GUID
                                            ' Add heating group
                                            For Each TemplateBProfile As compBoilerProfile In templateBoiler.CustomBoilerProfiles
                                                Dim notFuel_Gen As New HeatingGeneratorFuelType
                                                notFuel_Gen.Capacity = TemplateBProfile.Capacity
                                                If TemplateBProfile.IsHeatPump Then
                                                    If TemplateBProfile.FuelSource.Type = FuelType.GridSuppliedElectricity Then
                                                        notFuel_Gen.ElectricHeatPump = True
                                                    Else
                                                        notFuel_Gen.NonElectricHeatPump = True
                                                    End If
                                                Else
                                                    notFuel_Gen.ElectricHeatPump = False
                                                    notFuel_Gen.NonElectricHeatPump = False
                                                End If

                                                notFuel_Gen.notFuelSource = notFuel_Gen.FuelSourceLookup(TemplateBProfile.FuelSource, notFuel_Gen.ElectricHeatPump, notHeat.DirectElectric, notFuel_Gen.NonElectricHeatPump)
                                                notFuel_Gen.notGeneratorSCoP = notFuel_Gen.SCoPLookup(notHeat.NoLitSideLit, notHeat.SpaceHeating, notHeat.Radiant, notFuel_Gen.ElectricHeatPump, notFuel_Gen.NonElectricHeatPump, notHeat.DirectElectric, TemplateBProfile.FuelSource)
                                                notHeat.notGeneratorFuelTypeCol.Add(notFuel_Gen)
                                            Next


                                        End If
                                    Next

                                    Exit Select

                                Case ComponentType.DirectElectric
                                    'the zone-level eletric space heating circuit (no boilers)
                                    Dim templateElecHeat As compZoneHeating = DirectCast(bc, compZoneHeating)
                                    ' Setting DirectElectric here also changes the fuel and SCoP
                                    ' lookups for every boiler profile processed later for this
                                    ' zone, including all of the member pass below.
                                    notHeat.DirectElectric = True
                                    ' The component's group is cast to ElecGroup, and its
                                    ' FuelSource drives both lookups. The capacity is fixed at 100
                                    ' rather than taken from the template.
                                    Dim zoneElecGroup As ElecGroup = DirectCast(templateElecHeat.Group, ElecGroup)
                                    Dim notFuel_Gen As New HeatingGeneratorFuelType
                                    notFuel_Gen.Capacity = 100
                                    notFuel_Gen.ElectricHeatPump = False
                                    notFuel_Gen.NonElectricHeatPump = False
                                    notFuel_Gen.notFuelSource = notFuel_Gen.FuelSourceLookup(zoneElecGroup.FuelSource, notFuel_Gen.ElectricHeatPump, notHeat.DirectElectric, notFuel_Gen.NonElectricHeatPump)
                                    notFuel_Gen.notGeneratorSCoP = notFuel_Gen.SCoPLookup(notHeat.NoLitSideLit, notHeat.SpaceHeating, notHeat.Radiant, notFuel_Gen.ElectricHeatPump, notFuel_Gen.NonElectricHeatPump, notHeat.DirectElectric, zoneElecGroup.FuelSource)
                                    notHeat.notGeneratorFuelTypeCol.Add(notFuel_Gen)

                            End Select
                        Next


                        ' This second pass covers the zone's own member components, with the same
                        ' boiler and direct electric handling as the system pass. Any component
                        ' that casts to compPreHeat, whatever its ComponentType, is skipped with
                        ' Continue For. The InvalidCastException raised for every other component
                        ' is swallowed by the empty Catch.
                        For Each bc As compBase In templateSystemMember.Components

                            Try
                                Dim templatePreHeat As compPreHeat = CType(bc, compPreHeat)
                                'only add it to DHW but we iterate through the preheat circuit to find the boiler
                                Continue For
                            Catch ex As Exception

                            End Try

                            Select Case bc.ComponentType

                                Case ComponentType.HeatCoil, ComponentType.Radiator

                                    Dim templateBoiler As compBoiler
                                    Dim heatCircuit As BaseCircuit
                                    If bc.ComponentType = ComponentType.HeatCoil Then
                                        heatCircuit = DirectCast(bc, compHeatCoil).HeatingGroup.Circuit
                                    Else
                                        heatCircuit = DirectCast(bc, compZoneHeating).Group.Circuit
                                    End If
                                    For Each boilerComponent As compBase In heatCircuit.Components
                                        If (boilerComponent.ComponentType = ComponentType.Boiler And (boilerComponent.GroupType And tpdxEnums.GroupType.Heating)) Then
                                            templateBoiler = DirectCast(boilerComponent, compBoiler)

                                            notHeat.GUID = templateBoiler.GUID
                                            ' Add heating group
                                            For Each TemplateBProfile As compBoilerProfile In templateBoiler.CustomBoilerProfiles
                                                Dim notFuel_Gen As New HeatingGeneratorFuelType
                                                notFuel_Gen.Capacity = TemplateBProfile.Capacity
                                                If TemplateBProfile.IsHeatPump Then
                                                    If TemplateBProfile.FuelSource.Type = FuelType.GridSuppliedElectricity Then
                                                        notFuel_Gen.ElectricHeatPump = True
                                                    Else
                                                        notFuel_Gen.NonElectricHeatPump = True
                                                    End If
                                                Else
                                                    notFuel_Gen.ElectricHeatPump = False
                                                    notFuel_Gen.NonElectricHeatPump = False
                                                End If
                                                notFuel_Gen.notFuelSource = notFuel_Gen.FuelSourceLookup(TemplateBProfile.FuelSource, notFuel_Gen.ElectricHeatPump, notHeat.DirectElectric, notFuel_Gen.NonElectricHeatPump)
                                                notFuel_Gen.notGeneratorSCoP = notFuel_Gen.SCoPLookup(notHeat.NoLitSideLit, notHeat.SpaceHeating, notHeat.Radiant, notFuel_Gen.ElectricHeatPump, notFuel_Gen.NonElectricHeatPump, notHeat.DirectElectric, TemplateBProfile.FuelSource)
                                                notHeat.notGeneratorFuelTypeCol.Add(notFuel_Gen)
                                            Next


                                        End If
                                    Next

                                    Exit Select
                                Case ComponentType.DirectElectric
                                    'the zone-level eletric space heating circuit (no boilers)
                                    Dim templateElecHeat As compZoneHeating = DirectCast(bc, compZoneHeating)
                                    notHeat.DirectElectric = True
                                    Dim zoneElecGroup As ElecGroup = DirectCast(templateElecHeat.Group, ElecGroup)
                                    Dim notFuel_Gen As New HeatingGeneratorFuelType
                                    notFuel_Gen.Capacity = 100
                                    notFuel_Gen.ElectricHeatPump = False
                                    notFuel_Gen.NonElectricHeatPump = False
                                    notFuel_Gen.notFuelSource = notFuel_Gen.FuelSourceLookup(zoneElecGroup.FuelSource, notFuel_Gen.ElectricHeatPump, notHeat.DirectElectric, notFuel_Gen.NonElectricHeatPump)
                                    notFuel_Gen.notGeneratorSCoP = notFuel_Gen.SCoPLookup(notHeat.NoLitSideLit, notHeat.SpaceHeating, notHeat.Radiant, notFuel_Gen.ElectricHeatPump, notFuel_Gen.NonElectricHeatPump, notHeat.DirectElectric, zoneElecGroup.FuelSource)
                                    notHeat.notGeneratorFuelTypeCol.Add(notFuel_Gen)
                            End Select
                        Next

                    End If

                    ' DirectElectric is cleared for hot water whether or not the notional member
                    ' exists. The other hot-water flags were set only inside the member block
                    ' above, so for a zone without a notional member they keep
                    ' NotionalPlantDescription's defaults.
                    notDHW.DirectElectric = False

                    ' Setup plantroom description ready to create groups etc on templateTPDx
                    For Each bc As compBase In tpdxzone.DHWGroup.Circuit.Components
                        If (bc.ComponentType = ComponentType.Boiler And (bc.GroupType And tpdxEnums.GroupType.DHW)) Then

                            Dim templateBoiler As compBoiler = DirectCast(bc, compBoiler)

                            notDHW.GUID = templateBoiler.GUID
                            ' Add DHW group
                            For Each TemplateBProfile As compBoilerProfile In templateBoiler.CustomBoilerProfiles
                                Dim notFuel_Gen As New HeatingGeneratorFuelType
                                notFuel_Gen.Capacity = TemplateBProfile.Capacity
                                If TemplateBProfile.IsHeatPump Then
                                    If TemplateBProfile.FuelSource.Type = FuelType.GridSuppliedElectricity Then
                                        notFuel_Gen.ElectricHeatPump = True
                                    Else
                                        notFuel_Gen.NonElectricHeatPump = True
                                    End If
                                Else
                                    notFuel_Gen.ElectricHeatPump = False
                                    notFuel_Gen.NonElectricHeatPump = False
                                End If
                                notFuel_Gen.notFuelSource = notFuel_Gen.FuelSourceLookup(TemplateBProfile.FuelSource, notFuel_Gen.ElectricHeatPump, notDHW.DirectElectric, notFuel_Gen.NonElectricHeatPump)
                                notFuel_Gen.notGeneratorSCoP = notFuel_Gen.SCoPLookup(notDHW.NoLitSideLit, notDHW.SpaceHeating, notDHW.Radiant, notFuel_Gen.ElectricHeatPump, notFuel_Gen.NonElectricHeatPump, notDHW.DirectElectric, TemplateBProfile.FuelSource)
                                notDHW.notGeneratorFuelTypeCol.Add(notFuel_Gen)
                            Next
                        End If
                    Next

                    If notionalSystemMember IsNot Nothing Then


                        ' add missing cooling groups

                        '  check for cooling coil
                        For Each bc As compBase In notionalSystemMember.Components
                            Select Case bc.ComponentType
                                Case ComponentType.Fan

                                    Dim templateFan As compFan = DirectCast(bc, compFan)
                                    Dim fanGroup As ElecGroup = Nothing
                                    ' The fan group is found by its name. The first fan creates
                                    ' "Electrical Group - Fans" on grid electricity, and every
                                    ' later fan in the model reuses it.
                                    For Each eg As ElecGroup In result.Plantroom.ElectricGroups
                                        If eg.Name = "Electrical Group - Fans" Then
                                            fanGroup = eg
                                            Exit For
                                        End If
                                    Next
                                    If fanGroup Is Nothing Then
                                        fanGroup = New ElecGroup
                                        fanGroup.Name = "Electrical Group - Fans"
                                        fanGroup.FuelSource = electricFuelSource
                                        result.Plantroom.ElectricGroups.Add(fanGroup)
                                    End If
                                    templateFan.ElecGroup = fanGroup

                                Case ComponentType.CoolCoil

                                    Dim templateCoil As compCoolCoil = DirectCast(bc, compCoolCoil)
                                    ' Members of type sysMixedModeMember send their coils to the
                                    ' mixed-mode cool group, and all other member types use the
                                    ' space group. The matching flag makes sure a chiller circuit
                                    ' is built for that group after the loop. GetType compares the
                                    ' exact type.
                                    Select Case notionalSystemMember.GetType
                                        Case GetType(sysMixedModeMember)
                                            'mm coil
                                            templateCoil.CoolGroup = mixedModeCoolGroup
                                            mixedModeCoolGroupUsed = True
                                        Case Else
                                            templateCoil.CoolGroup = spaceCoolGroup
                                            spaceCoolGroupUsed = True
                                    End Select


                                Case ComponentType.HeatCoil

                                    Dim templateCoil As compHeatCoil = DirectCast(bc, compHeatCoil)

                                    Dim group As HeatGroup = Nothing


                                    Dim targetPlantDescription As NotionalPlantDescription = Nothing

                                    ' This finds or adds the stored description equal to notHeat,
                                    ' then finds or creates its HeatGroup. For example, if zones A
                                    ' and B have notHeat descriptions that compare equal, both end
                                    ' on the HeatGroup created for A, because the scan returns A's
                                    ' stored instance and that instance is the dictionary key.
                                    For Each plantDescription As NotionalPlantDescription In plantDescriptions
                                        If plantDescription.isEqual(notHeat) Then
                                            targetPlantDescription = plantDescription
                                            Exit For
                                        End If
                                    Next
                                    If targetPlantDescription Is Nothing Then
                                        plantDescriptions.Add(notHeat)
                                        targetPlantDescription = notHeat
                                    End If

                                    group = Nothing
                                    If spaceHeatGroup.ContainsKey(targetPlantDescription) Then
                                        group = spaceHeatGroup(targetPlantDescription)
                                    Else
                                        group = New HeatGroup
                                        result.Plantroom.HeatGroups.Add(group)
                                        spaceHeatGroup.Add(targetPlantDescription, group)
                                    End If
                                    templateCoil.HeatingGroup = group

                                Case ComponentType.DirectElectric

                                    Console.WriteLine("WARNING: SHOULD NOT GET HERE")


                                ' Radiators use the same group lookup as heat coils, but the group
                                ' is set on the compZoneHeating's Group property rather than on
                                ' HeatingGroup.
                                Case ComponentType.Radiator

                                    Dim templateHeatCircData As compZoneHeating = DirectCast(bc, compZoneHeating)


                                    Dim targetPlantDescription As NotionalPlantDescription = Nothing


                                    For Each plantDescription As NotionalPlantDescription In plantDescriptions

                                        If plantDescription.isEqual(notHeat) Then
                                            targetPlantDescription = plantDescription
                                            Exit For
                                        End If
                                    Next

                                    If targetPlantDescription Is Nothing Then
                                        plantDescriptions.Add(notHeat)
                                        targetPlantDescription = notHeat
                                    End If

                                    Dim group As HeatGroup = Nothing

                                    If spaceHeatGroup.ContainsKey(targetPlantDescription) Then
                                        group = spaceHeatGroup(targetPlantDescription)
                                    Else
                                        group = New HeatGroup
                                        result.Plantroom.HeatGroups.Add(group)
                                        spaceHeatGroup.Add(targetPlantDescription, group)
                                    End If
                                    templateHeatCircData.Group = group


                            End Select

                        Next

                        'remove links from fans to existing electrical groups
                        Select Case templateSystemMember.Parent.Type
                            Case SystemType.sysFancoil
                                DirectCast(notionalSystemMember, sysFancoilMember).TerminalFan.ElecGroup = Nothing
                                DirectCast(notionalSystemMember, sysFancoilMember).FreshAirFan.ElecGroup = Nothing
                                DirectCast(notionalSystemMember, sysFancoilMember).ExtractFan.ElecGroup = Nothing
                            Case SystemType.sysFancoilHeatingOnly
                                DirectCast(notionalSystemMember, sysFancoilHeatingOnlyMember).TerminalFan.ElecGroup = Nothing
                            Case Else

                        End Select


                    End If

                    ' Every zone with a system gets a DHW group through the same find-or-add scan,
                    ' even when notDHW found no boiler. Zones whose descriptions compare equal
                    ' share one DHWGroup, which replaces the clone's group reference.
                    Dim targetPlantDescriptionDHW As NotionalPlantDescription = Nothing


                    For Each plantDescription As NotionalPlantDescription In plantDescriptions
                        If plantDescription.isEqual(notDHW) Then
                            targetPlantDescriptionDHW = plantDescription
                            Exit For
                        End If
                    Next
                    If targetPlantDescriptionDHW Is Nothing Then
                        plantDescriptions.Add(notDHW)
                        targetPlantDescriptionDHW = notDHW
                    End If

                    Dim zoneDHWGroup As TPDx.DHWGroup = Nothing

                    If dhwGroups.ContainsKey(targetPlantDescriptionDHW) Then
                        zoneDHWGroup = dhwGroups(targetPlantDescriptionDHW)
                    Else
                        zoneDHWGroup = New TPDx.DHWGroup
                        result.Plantroom.DHWGroups.Add(zoneDHWGroup)
                        dhwGroups.Add(targetPlantDescriptionDHW, zoneDHWGroup)
                    End If
                    newzone.DHWGroup = zoneDHWGroup

                End If

            Next

            ' Each distinct heating description with at least one generator entry becomes a
            ' one-boiler circuit whose boiler profiles copy those entries. A description with no
            ' entries keeps its HeatGroup in the plantroom without a circuit.
            For Each kvp As KeyValuePair(Of NotionalPlantDescription, HeatGroup) In spaceHeatGroup
                Dim notDesc As NotionalPlantDescription = kvp.Key
                Dim group As HeatGroup = kvp.Value
                If notDesc.notGeneratorFuelTypeCol.Count <> 0 Then
                    Dim templateCircuit As New hcircOneBoiler

                    ' The pump runs on grid electricity, and the group and circuit are linked both
                    ' ways.
                    templateCircuit.Pump.FuelSource = electricFuelSource

                    templateCircuit.HeatGroup = group
                    group.Circuit = templateCircuit


                    ' The new boiler's default profiles are removed, so it carries exactly one
                    ' profile per generator entry, in collection order.
                    templateCircuit.Boiler.BoilerProfiles.Clear()
                    For Each notgen As HeatingGeneratorFuelType In notDesc.notGeneratorFuelTypeCol
                        Dim newTemplate As New compBoilerProfile
                        newTemplate.Parent = templateCircuit.Boiler




                        ' Fuel sources are shared by type and CO2 factor. Two entries with the
                        ' same notional fuel type and factor point at one FuelSource, while the
                        ' same type with a different factor gets its own. The grid electricity
                        ' source added at the start can also be matched here.
                        Dim newFuel As FuelSource = Nothing
                        For Each existingFuel As FuelSource In result.Plantroom.FuelSources
                            If existingFuel.Type = notgen.notFuelSource.Type And existingFuel.CO2Factor = notgen.notFuelSource.CO2Factor Then


                                newFuel = existingFuel
                                Exit For


                            End If


                        Next
                        If newFuel Is Nothing Then
                            newFuel = New FuelSource(notgen.notFuelSource.Type)

                            newFuel.CO2Factor = notgen.notFuelSource.CO2Factor
                            result.Plantroom.FuelSources.Add(newFuel)
                        End If


                        newTemplate.FuelSource = newFuel

                        newTemplate.Capacity = notgen.Capacity


                        ' Either heat pump flag makes the profile a heat pump. The split into
                        ' electric and non-electric survives only in the fuel source and SCoP
                        ' already chosen.
                        If (notgen.ElectricHeatPump) Or (notgen.NonElectricHeatPump) Then
                            newTemplate.IsHeatPump = True

                        Else
                            newTemplate.IsHeatPump = False

                        End If


                        ' The efficiency profile is reduced to a single point at 100 whose value
                        ' is the looked-up SCoP.
                        newTemplate.EfficiencyProfile.Clear()
                        newTemplate.EfficiencyProfile.Add(New EfficiencyPoint(100, notgen.notGeneratorSCoP))

                        templateCircuit.Boiler.BoilerProfiles.Add(newTemplate)

                    Next

                    result.Plantroom.Circuits.Add(templateCircuit)

                End If
            Next


            ' Every DHW group gets a boiler circuit without a tank, built like the heating
            ' circuits. There is no Count check here, so a description with no generator entries
            ' still yields a circuit whose boiler has no profiles.
            For Each kvp As KeyValuePair(Of NotionalPlantDescription, TPDx.DHWGroup) In dhwGroups

                Dim notDesc As NotionalPlantDescription = kvp.Key
                Dim group As TPDx.DHWGroup = kvp.Value


                Dim templateCircuit As New dcircBoilerNoTank

                templateCircuit.Pump.FuelSource = electricFuelSource

                templateCircuit.DHWGroup = group
                group.Circuit = templateCircuit


                templateCircuit.Boiler.BoilerProfiles.Clear()
                For Each notgen As HeatingGeneratorFuelType In notDesc.notGeneratorFuelTypeCol
                    Dim newTemplate As New compBoilerProfile
                    newTemplate.Parent = templateCircuit.Boiler
                    Dim newFuel As FuelSource = Nothing
                    For Each existingFuel As FuelSource In result.Plantroom.FuelSources
                        If existingFuel.Type = notgen.notFuelSource.Type And existingFuel.CO2Factor = notgen.notFuelSource.CO2Factor Then

                            newFuel = existingFuel
                            Exit For
                        End If

                    Next
                    If newFuel Is Nothing Then
                        newFuel = New FuelSource(notgen.notFuelSource.Type)
                        newFuel.CO2Factor = notgen.notFuelSource.CO2Factor
                        result.Plantroom.FuelSources.Add(newFuel)
                    End If


                    newTemplate.FuelSource = newFuel
                    newTemplate.Capacity = notgen.Capacity
                    If (notgen.ElectricHeatPump) Or (notgen.NonElectricHeatPump) Then
                        newTemplate.IsHeatPump = True

                    Else
                        newTemplate.IsHeatPump = False

                    End If

                    newTemplate.EfficiencyProfile.Clear()
                    newTemplate.EfficiencyProfile.Add(New EfficiencyPoint(100, notgen.notGeneratorSCoP))

                    templateCircuit.Boiler.BoilerProfiles.Add(newTemplate)
                Next

                result.Plantroom.Circuits.Add(templateCircuit)

            Next


            ' Cooling circuits are built only for cool groups that a coil actually used. The space
            ' group's chiller gets a flat profile of 100 and 3.6. Fuel is assigned after
            ' SetFlatEfficiencyProfile, so it reaches whatever chiller profiles exist once the
            ' flat profile is in place.
            If spaceCoolGroupUsed Then


                Dim templateCircuit As New ccircOneChiller
                templateCircuit.SetFlatEfficiencyProfile(100, 3.6)

                templateCircuit.CoolGroup = spaceCoolGroup
                spaceCoolGroup.Circuit = templateCircuit
                result.Plantroom.Circuits.Add(templateCircuit)

                For Each tcp As compChillerProfile In templateCircuit.Chiller.ChillerProfiles
                    tcp.FuelSource = electricFuelSource
                Next


                templateCircuit.Pump.FuelSource = electricFuelSource

            End If


            ' The mixed-mode group's circuit is built the same way, with a flat profile value of
            ' 2.7 instead of 3.6.
            If mixedModeCoolGroupUsed Then


                Dim templateCircuit As New ccircOneChiller
                templateCircuit.SetFlatEfficiencyProfile(100, 2.7)

                templateCircuit.CoolGroup = mixedModeCoolGroup
                mixedModeCoolGroup.Circuit = templateCircuit
                result.Plantroom.Circuits.Add(templateCircuit)

                For Each tcp As compChillerProfile In templateCircuit.Chiller.ChillerProfiles
                    tcp.FuelSource = electricFuelSource
                Next


                templateCircuit.Pump.FuelSource = electricFuelSource

            End If


            ' Each notional system is initialised from the country only after all its zones and
            ' groups are attached, and before any sizing.
            For Each s As HVACSystem In result.Systems
                s.InitSpecial(InitType.fromCountry)
            Next


            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then Return Nothing
            End If

            ' Flow rates are sized first and coils second. Both work on result in place, and a
            ' cancellation check comes before each stage.
            step_name = "Sizing flowrates"
            SizeFlowRatesNotional(result, bgw)

            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then Return Nothing
            End If

            step_name = "Sizing coils"
            SetupActualCoilSizing(result)

            ' The file set takes the new model only after every stage has run without error.
            fs.TPDxTemplate = result

        Catch ex As Exception
            ' The message names the last step_name reached. fs.TPDxTemplate is replaced only when
            ' every step before it finished, and the partly built result is not returned.
            MsgBox("Error at step: " & step_name & ", " & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            result = Nothing
        End Try

        ' A cancel seen here returns Nothing only when fs does not already hold the new model.
        If bgw IsNot Nothing Then
            If bgw.CancellationPending AndAlso fs.TPDxTemplate IsNot result Then Return Nothing
        End If
        Return result
    End Function

End Class
