' Builds a reference HVAC model from the building's source model: it clones every source zone into
' a new Model, adds a fixed plant of an electricity and a natural-gas fuel source, a heating
' boiler circuit and a DHW boiler circuit, then gives each zone a shared reference system and
' reconfigures that system's components. A chiller circuit is added only if some cooling coil was
' linked, then flow rates and coils are sized and the model is stored on the file set.
' Cancellation through the optional BackgroundWorker and any exception both end the build with
' Nothing. The remaining functions look up zones or building elements across SourceSets and
' evaluate small closed-form ratios.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPDx2021

Partial Public Class Building

    ''' <summary>
    ''' Returns the finished model, or Nothing on cancellation or error. The model is also stored in
    ''' fs.TPDxTemplate only when every step succeeds.
    ''' </summary>
    Public Function PrepareReferenceTPDx(ByVal fs As FileSet, Optional ByVal bgw As BackgroundWorker = Nothing) As Model
        ' Holds the name of the current stage so the error message can say where the failure
        ' happened.
        Dim [Step] As String = ""

        Dim new_tpdx As Model = Nothing

        Try
            [Step] = "Cloning source HVAC data"

            new_tpdx = New Model
            new_tpdx.TPDFilePath = fs.TPDFile.FilePath

            ' Cleared first so the list holds exactly the TSD paths of every building set, in set
            ' order.
            new_tpdx.TSDs.Clear()
            For Each bset In fs.BuildingSet
                For Each tsdfile In bset.TSDFiles
                    new_tpdx.TSDs.Add(tsdfile.FilePath)
                Next
            Next

            Dim zMap As New Dictionary(Of TPDx2021.Zone, TPDx2021.Zone)
            For Each srcZone In TPDxSource.Zones
                ' Later lookups find each clone by its source zone's GUID, so the zone loop below
                ' depends on the clone answering to that GUID.
                Dim z = srcZone.Clone(new_tpdx)
                zMap.Add(srcZone, z)
                new_tpdx.Zones.Add(z)
            Next

            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return Nothing

            ' delete all non AsBuilt systems
            ExcludeNonShellAsBuiltSystems(TPDxSource)


            Dim fsElectricity As New FuelSourceDefaults(tpdxEnums.FuelType.GridSuppliedElectricity)
            new_tpdx.Plantroom.FuelSources.Add(fsElectricity)

            Dim fsFossil As New FuelSourceDefaults(tpdxEnums.FuelType.NaturalGas)
            new_tpdx.Plantroom.FuelSources.Add(fsFossil)

            Dim coolgrp As New CoolGroup(new_tpdx.Plantroom)
            new_tpdx.Plantroom.CoolGroups.Add(coolgrp)
            Dim HasChiller As Boolean = False

            Dim heatgrp As New HeatGroup(new_tpdx.Plantroom)
            new_tpdx.Plantroom.HeatGroups.Add(heatgrp)

            Dim hotwaterBoiler As New hcircOneBoiler(new_tpdx.Plantroom)
            hotwaterBoiler.Pump.FuelSource = fsElectricity
            hotwaterBoiler.HeatGroup = heatgrp
            heatgrp.Circuit = hotwaterBoiler

            ' Existing profiles are cleared so the boiler runs on exactly one natural-gas profile
            ' with a single efficiency point.
            hotwaterBoiler.Boiler.BoilerProfiles.Clear()
            Dim bp As New compBoilerProfile(hotwaterBoiler.Boiler)
            bp.Parent = hotwaterBoiler.Boiler
            bp.FuelSource = fsFossil
            bp.Capacity = 100.0
            bp.EfficiencyProfile.Clear()
            bp.EfficiencyProfile.Add(New EfficiencyPoint(100.0, 73))
            hotwaterBoiler.Boiler.BoilerProfiles.Add(bp)

            new_tpdx.Plantroom.Circuits.Add(hotwaterBoiler)


            Dim dhwGrp As New DHWGroup(new_tpdx.Plantroom)
            new_tpdx.Plantroom.DHWGroups.Add(dhwGrp)

            ' The DHW circuit is built the same way as the heating circuit but has its own group
            ' and its own single efficiency point.
            Dim hotwaterBoiler2 As New dcircBoilerNoTank(new_tpdx.Plantroom)
            hotwaterBoiler2.Pump.FuelSource = fsElectricity
            hotwaterBoiler2.DHWGroup = dhwGrp
            dhwGrp.Circuit = hotwaterBoiler2

            hotwaterBoiler2.Boiler.BoilerProfiles.Clear()
            Dim bp2 As New compBoilerProfile(hotwaterBoiler2.Boiler)
            bp2.Parent = hotwaterBoiler2.Boiler
            bp2.FuelSource = fsFossil
            bp2.Capacity = 100.0
            bp2.EfficiencyProfile.Clear()
            bp2.EfficiencyProfile.Add(New EfficiencyPoint(100.0, 45))
            hotwaterBoiler2.Boiler.BoilerProfiles.Add(bp2)

            new_tpdx.Plantroom.Circuits.Add(hotwaterBoiler2)


            ' Add systems.  Only add a specific system once, if multiple zones are served by the same system, then there will be multiple Zones, but a single hvac system.
            ' Each Actual Zone is associated with a particular Actual HVAC System.  
            ' If it is excluded, leave it.
            ' if not, match it to a reference system that has the same ActivityID, Type and Multiplicity.
            ' Create one if it doesn't yet exist.

            Dim hvacSystems As New Collection(Of ICHVACPair)
            ' Its keys are always the instances stored in hvacSystems, so a later zone that
            ' matches an existing pair reaches the same entry through that instance.
            Dim refHVACSystems As New Dictionary(Of ICHVACPair, HVACSystem)
            For Each actualZone In TPDxSource.Zones

                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return Nothing

                ' Source zones and cloned zones share GUIDs, so this finds the clone of the
                ' current source zone.
                Dim refZone = new_tpdx.ZoneByGUID(actualZone.GUID)

                Dim bzone = GetZoneByGUID(actualZone.GUID)

                ' Zones that no source set knows, zones without a system, and zones whose system
                ' is excluded are all left without a reference system.
                If bzone IsNot Nothing Then
                    Dim actHVACSystem = actualZone.System
                    Dim refHVACSystem As HVACSystem = Nothing
                    If actHVACSystem IsNot Nothing Then
                        If actHVACSystem.ExcludeFromExport = False Then
                            ' Only zones with an exported system are attached to the DHW group.
                            refZone.DHWGroup = dhwGrp

                            Dim activityID = bzone.ActivityID
                            Dim type = actHVACSystem.Type
                            Dim multi = actHVACSystem.Multiplicity
                            ' Always False at this point because of the check above, so every key
                            ' carries exclude = False.
                            Dim exclude = actHVACSystem.ExcludeFromExport

                            Dim key As ICHVACPair = Nothing
                            For Each k In hvacSystems
                                ' Linear search over the keys. Example: two zones with the same
                                ' activity, type and multiplicity share one key, so the second
                                ' zone is added to the system the first zone created.
                                If k.Matches(activityID, type, multi, exclude) Then
                                    key = k
                                    Exit For
                                End If
                            Next
                            If key Is Nothing Then
                                key = New ICHVACPair(activityID, type, multi, exclude)
                                hvacSystems.Add(key)
                            End If

                            If refHVACSystems.ContainsKey(key) Then
                                refHVACSystem = refHVACSystems(key)
                                refHVACSystem.AddZone(refZone)
                            Else
                                ' Unoccupied actual systems map to the unheated reference system
                                ' type, and every other type maps to a fancoil system.
                                If type = tpdxEnums.SystemType.Unoccupied Then
                                    refHVACSystem = New sysOccupiedUnheated(new_tpdx)
                                Else
                                    refHVACSystem = New sysFancoil(new_tpdx)
                                End If
                                refHVACSystem.ExcludeFromExport = actHVACSystem.ExcludeFromExport

                                new_tpdx.Systems.Add(refHVACSystem)
                                refHVACSystems.Add(key, refHVACSystem)
                                refHVACSystem.AddZone(refZone)
                                refHVACSystem.Name = "Reference"
                                refHVACSystem.Multiplicity = multi
                            End If

                            ' Members are only looked up for non-unoccupied systems, because the
                            ' unheated reference system has none.
                            If type <> tpdxEnums.SystemType.Unoccupied Then
                                ' Unoccupied systems have no members!

                                Dim srcM = actHVACSystem.FindMemberByGUID(actualZone.GUID)
                                ' The member exists because AddZone was called for refZone just
                                ' above.
                                Dim refM = refHVACSystem.FindMemberByGUID(refZone.GUID)

                                srcM.CopyAdditionalExtractOptionsToArgObject(refM, Nothing, Nothing)

                                ' Each component of the new member is rewired to the plant built
                                ' above, according to its type.
                                For Each comp In refM.Components
                                    Select Case comp.ComponentType
                                        Case tpdxEnums.ComponentType.Fan
                                            Dim ufFan = CType(comp, compFan)
                                            Dim uef As ElecGroup = Nothing
                                            For Each eg In new_tpdx.Plantroom.ElectricGroups
                                                ' The fans group is found by name, so one shared
                                                ' group is created on first use and reused by every
                                                ' later fan.
                                                If eg.Name = "Electrical Group - Fans" Then
                                                    uef = eg
                                                    Exit For
                                                End If
                                            Next
                                            If uef Is Nothing Then
                                                uef = New ElecGroup(new_tpdx.Plantroom)
                                                uef.Name = "Electrical Group - Fans"
                                                uef.FuelSource = fsElectricity
                                                new_tpdx.Plantroom.ElectricGroups.Add(uef)
                                            End If
                                            ufFan.ElecGroup = uef

                                        Case tpdxEnums.ComponentType.CoolCoil
                                            Dim ufCC = CType(comp, compCoolCoil)
                                            ufCC.CoolGroup = coolgrp
                                            ' The flag makes the chiller circuit get built after
                                            ' the loop.
                                            HasChiller = True

                                        Case tpdxEnums.ComponentType.HeatCoil
                                            Dim ufHC = CType(comp, compHeatCoil)
                                            ufHC.HeatingGroup = heatgrp
                                            ' This is an exact type test, so subclasses of
                                            ' compPreHeat are not enabled here.
                                            If ufHC.GetType Is GetType(compPreHeat) Then
                                                CType(ufHC, compPreHeat).Enabled = True
                                            End If

                                        Case tpdxEnums.ComponentType.Exchanger
                                            Dim ufHX = CType(comp, compExchanger)
                                            ' Both efficiencies are zeroed and the setpoint is set
                                            ' to -50.
                                            ufHX.LatentEfficiency = 0
                                            ufHX.SensibleEfficiency = 0
                                            ufHX.Setpoint = -50
                                    End Select

                                Next
                            End If
                        End If
                    End If
                End If
            Next
            ' Without any cooling coil, the cool group is left with no circuit.
            If HasChiller Then
                Dim chiller As New ccircOneChiller(new_tpdx.Plantroom)
                chiller.SetFlatEfficiencyProfile(100, 2.25)
                chiller.CoolGroup = coolgrp
                coolgrp.Circuit = chiller
                new_tpdx.Plantroom.Circuits.Add(chiller)

                ' Every chiller profile created by the flat profile is switched to electricity.
                For Each cp In chiller.Chiller.ChillerProfiles
                    cp.FuelSource = fsElectricity
                Next

                chiller.Pump.FuelSource = fsElectricity
            End If
            ' This also covers groups created before this loop, so every electrical group ends up
            ' on electricity.
            For Each eg In new_tpdx.Plantroom.ElectricGroups
                eg.FuelSource = fsElectricity
            Next

            [Step] = "Sizing flowrates"
            ' Sizing runs only once all systems and plant links exist, and it may itself observe
            ' cancellation through bgw.
            SizeFlowRatesReference(new_tpdx, bgw)

            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return Nothing

            [Step] = "Sizing coils"
            SetupActualCoilSizing(new_tpdx)

            ' This is reached only when no step threw.
            fs.TPDxTemplate = new_tpdx

        Catch ex As Exception
            ' Any exception shows the stage name and message, and the method returns Nothing
            ' without storing a model.
            MsgBox("Error at step: " & [Step] & vbNewLine & vbNewLine & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            Return Nothing
        End Try

        ' fs.TPDxTemplate is assigned only when every step finished without error.
        If bgw IsNot Nothing AndAlso bgw.CancellationPending AndAlso fs.TPDxTemplate IsNot new_tpdx Then
            Return Nothing
        Else
            Return new_tpdx
        End If
    End Function

    ''' <summary>
    ''' Source sets are searched in order and the first match wins. The result is Nothing if no set
    ''' knows the GUID.
    ''' </summary>
    Public Function GetZoneByGUID(ByVal guid As String) As Zone
        Dim ret As Zone = Nothing
        For Each ss In SourceSets
            ret = ss.ZoneByGUID(guid)
            If ret IsNot Nothing Then Exit For
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Works the same way as GetZoneByGUID but returns building elements.
    ''' </summary>
    Public Function GetBEByGUID(ByVal guid As String) As BuildingElement
        Dim ret As BuildingElement = Nothing
        For Each ss In SourceSets
            ret = ss.BEByGUID(guid)
            If ret IsNot Nothing Then Exit For
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Divides the larger of the two inputs by 1.2 × 1.018 × 8 = 9.7728. Example: PSH 5000 and PSC
    ''' 3000 give 5000 / 9.7728 ≈ 511.6.
    ''' </summary>
    Private Function NCMEquation12(ByVal PSH As Double, ByVal PSC As Double) As Double
        Dim c As Double = 1.2
        Dim p As Double = 1.018
        Dim dT As Double = 8

        Return System.Math.Max(PSH, PSC) / (c * p * dT)
    End Function

    ''' <summary>
    ''' Solves FPS1 = FARmax·SFPcentral + SCR·SFP for SFP. Example: FPS1 2.0, FARmax 1, SFPcentral
    ''' 1.6 and SCR 0.5 give (2.0 − 1.6) / 0.5 = 0.8. A zero SCR yields an infinite or NaN Double.
    ''' </summary>
    Private Function SFP_NCMEquation8(ByVal FARmax As Double, ByVal SCR As Double, ByVal SFPcentral As Double, ByVal FPS1 As Double) As Double
        Return (FPS1 - FARmax * SFPcentral) / SCR
    End Function
    ''' <summary>
    ''' Solves the same relation for the central value. With the numbers above and SFPterminal 0.8,
    ''' it returns (2.0 − 0.4) / 1 = 1.6.
    ''' </summary>
    Private Function SFPCentral_NCMEquation8(ByVal FARmax As Double, ByVal SCR As Double, ByVal SFPterminal As Double, ByVal FPS1 As Double) As Double
        Return (FPS1 - SCR * SFPterminal) / FARmax
    End Function
    ''' <summary>
    ''' Divides by whichever ratio is larger. Example: FPS2 3, FARmax 1.5 and SCR 1 give 3 / 1.5 =
    ''' 2.
    ''' </summary>
    Private Function SFP_NCMEquation9(ByVal FARmax As Double, ByVal SCR As Double, ByVal FPS2 As Double) As Double
        Return FPS2 / System.Math.Max(FARmax, SCR)
    End Function
    ''' <summary>
    ''' SCR counts at one fifth here. Example: SCR 10 and FARmax 1.5 give max(2, 1.5) = 2, so the
    ''' divisor is 2.
    ''' </summary>
    Private Function SFP_NCMEquation10(ByVal FARmax As Double, ByVal SCR As Double, ByVal FPS3 As Double) As Double
        Return FPS3 / System.Math.Max(SCR / 5, FARmax)
    End Function
    ''' <summary>
    ''' A zero FARmax gives an infinite or NaN Double rather than an exception.
    ''' </summary>
    Private Function SFP_NCMEquation11(ByVal FARmax As Double, ByVal FPS4 As Double) As Double
        Return FPS4 / FARmax
    End Function


End Class
