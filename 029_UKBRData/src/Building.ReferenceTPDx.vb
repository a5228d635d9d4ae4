' Builds a reference HVAC model from the building's source model. It clones the source zones into
' a new Model and adds a fixed plantroom: electricity and gas fuel sources, a gas boiler heating
' circuit, a gas boiler hot water circuit and, only when a cooling coil is met, a chiller circuit.
' Each zone served by a non-excluded source system is then put on a shared reference system keyed
' by activity, system type and multiplicity, and that system's components are rewired to the
' reference groups. Flows and coils are sized before the result is stored on the file set. The
' private functions evaluate fan power formulas and their rearrangements that solve for specific
' fan power.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports TPDx

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Returns Nothing if cancelled. On an exception the error is shown and Nothing is returned.
    ''' fs.TPDxTemplate is set only when every step completes.
    ''' </summary>
    Public Function PrepareReferenceTPDx(ByVal fs As FileSet, Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing) As Model
        ' Names the stage reported if an exception reaches the Catch. It changes only before
        ' sizing, so any failure while building the plant or walking the zones is reported as the
        ' cloning step.
        Dim stepDesc As String = ""
        Dim tpdxRef As Model = Nothing

        Try
            'Step 1 - clone source hvac data
            stepDesc = "Cloning source HVAC data"

            tpdxRef = New Model
            tpdxRef.TPDFilePath = fs.TPDFile.FilePath

            ' The TSD list is rebuilt from every TSD file of every building set, in set order.
            tpdxRef.TSDs.Clear()
            For Each bSet As BuildingSet In fs.BuildingSet
                For Each dfDef As FileDetails In bSet.TSDFiles
                    tpdxRef.TSDs.Add(dfDef.FilePath)
                Next
            Next

            'clone zones
            Dim zoneDict As New Dictionary(Of TPDx.Zone, TPDx.Zone)
            ' Each source zone is cloned against the new model. A source zone listed twice would
            ' make Dictionary.Add throw, which the Catch reports.
            For Each srcCloneZone As TPDx.Zone In TPDxSource.Zones
                Dim refCloneZone As TPDx.Zone = srcCloneZone.Clone(tpdxRef)
                zoneDict.Add(srcCloneZone, refCloneZone)
                tpdxRef.Zones.Add(refCloneZone)
            Next
            ' Returning here leaves fs.TPDxTemplate untouched and discards the partly built model.
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return Nothing

            'exclude non shell and as built systems
            Me.ExcludeNonShellAsBuiltSystems(Me.TPDxSource)

            'add necessary plantroom components
            'fuel sources
            Dim elecFS As New FuelSource(TPDx.tpdxEnums.FuelType.Electricity)
            ' These two fuel sources are shared throughout: elecFS feeds the pumps, the fan group
            ' and the chiller, and gasFS feeds both boiler profiles.
            tpdxRef.Plantroom.FuelSources.Add(elecFS)
            Dim gasFS As New TPDx.FuelSource(TPDx.tpdxEnums.FuelType.Gas)
            tpdxRef.Plantroom.FuelSources.Add(gasFS)

            'chiller circuit
            'cool group
            Dim refCoolGroup As New CoolGroup(tpdxRef.Plantroom)
            tpdxRef.Plantroom.CoolGroups.Add(refCoolGroup)
            ' Set only when a cooling coil is found in the zone loop, so the chiller circuit is
            ' added afterwards only if some system cools.
            Dim chillerRequired As Boolean = False

            'heating circuit
            'heat group
            Dim refHeatGroup As New HeatGroup(tpdxRef.Plantroom)
            tpdxRef.Plantroom.HeatGroups.Add(refHeatGroup)
            'hhcirc
            Dim hhcirc As New hcircOneBoiler(tpdxRef.Plantroom)
            ' The circuit and its group reference each other both ways. Both links are set before
            ' the circuit joins the plantroom.
            hhcirc.Pump.FuelSource = elecFS
            hhcirc.HeatGroup = refHeatGroup
            refHeatGroup.Circuit = hhcirc
            'hhcirc boiler - set to gas boiler
            hhcirc.Boiler.BoilerProfiles.Clear()
            ' The default profiles are cleared first, so the boiler ends with exactly one profile:
            ' capacity 100 with a single efficiency point (100, 73).
            Dim cbp As New compBoilerProfile(hhcirc.Boiler)
            cbp.Parent = hhcirc.Boiler
            cbp.FuelSource = gasFS
            cbp.Capacity = 100.0
            cbp.EfficiencyProfile.Clear()
            cbp.EfficiencyProfile.Add(New EfficiencyPoint(100.0, 73.0))
            hhcirc.Boiler.BoilerProfiles.Add(cbp)
            tpdxRef.Plantroom.Circuits.Add(hhcirc)

            'dhw circuit/group
            Dim refDhwGroup As New DHWGroup(tpdxRef.Plantroom)
            tpdxRef.Plantroom.DHWGroups.Add(refDhwGroup)
            Dim dhwDcirc As New dcircBoilerNoTank(tpdxRef.Plantroom)
            dhwDcirc.Pump.FuelSource = elecFS
            dhwDcirc.DHWGroup = refDhwGroup
            refDhwGroup.Circuit = dhwDcirc
            dhwDcirc.Boiler.BoilerProfiles.Clear()
            ' Same shape as the heating boiler, but with efficiency point (100, 45).
            Dim bp As New compBoilerProfile(dhwDcirc.Boiler)
            bp.Parent = dhwDcirc.Boiler
            bp.FuelSource = gasFS
            bp.Capacity = 100.0
            bp.EfficiencyProfile.Clear()
            bp.EfficiencyProfile.Add(New EfficiencyPoint(100.0, 45.0))
            dhwDcirc.Boiler.BoilerProfiles.Add(bp)
            tpdxRef.Plantroom.Circuits.Add(dhwDcirc)

            'iterate over each zone to create system types required
            Dim reqColl As New System.Collections.ObjectModel.Collection(Of ICHVACPair)
            ' reqColl holds each distinct requirement once, and typeDict maps it to its reference
            ' system. Reusing the matched instance means typeDict is always queried with the same
            ' key object.
            Dim typeDict As New Dictionary(Of ICHVACPair, TPDx.HVACSystem)
            Dim srcZone As TPDx.Zone, refZone As TPDx.Zone, tgtZone As Zone
            For Each srcZone In TPDxSource.Zones
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return Nothing

                ' refZone is the clone and tgtZone comes from the source sets, which supply the
                ' activity. A zone absent from every source set is skipped and its clone gets no
                ' system.
                refZone = tpdxRef.ZoneByGUID(srcZone.GUID)
                tgtZone = Me.GetZoneByGUID(srcZone.GUID)
                If tgtZone IsNot Nothing Then

                    'get details of source zone ventilation system to retrieve type and multiplicity for matching
                    Dim ssVent As TPDx.HVACSystem = srcZone.System

                    Dim refVent As TPDx.HVACSystem = Nothing
                    ' Zones with no source system, or with an excluded one, get neither the hot
                    ' water group nor a reference system.
                    If ssVent IsNot Nothing AndAlso Not ssVent.ExcludeFromExport Then

                        refZone.DHWGroup = refDhwGroup

                        Dim refACTID As Integer = tgtZone.ActivityID
                        Dim refType As TPDx.tpdxEnums.SystemType = ssVent.Type
                        Dim refMult As Integer = ssVent.Multiplicity
                        ' Always False at this point, because excluded systems were filtered out
                        ' above.
                        Dim refXT As Boolean = ssVent.ExcludeFromExport

                        'see if required pair is already registered
                        Dim req As ICHVACPair = Nothing
                        For Each rreq As ICHVACPair In reqColl
                            ' Example: two zones with activity 5, a fancoil type and multiplicity
                            ' 1 match one pair and share one reference system. A third zone with
                            ' multiplicity 2 creates a new pair and a second system.
                            If rreq.Matches(refACTID, refType, refMult, refXT) Then
                                req = rreq
                                Exit For
                            End If
                        Next
                        If req Is Nothing Then
                            req = New ICHVACPair(refACTID, refType, refMult, refXT)
                            reqColl.Add(req)
                        End If

                        If typeDict.ContainsKey(req) Then
                            refVent = typeDict(req)
                            refVent.AddZone(refZone)

                        Else

                            ' Only the Unheated type keeps its character. Every other source type
                            ' becomes a fancoil reference system.
                            If refType = TPDx.tpdxEnums.SystemType.Unheated Then
                                refVent = New TPDx.sysOccupiedUnheated(tpdxRef)
                            Else
                                refVent = New TPDx.sysFancoil(tpdxRef)
                            End If
                            refVent.ExcludeFromExport = ssVent.ExcludeFromExport
                            tpdxRef.Systems.Add(refVent)

                            typeDict.Add(req, refVent)
                            refVent.AddZone(refZone)
                            ' Every reference system gets the same name, so names do not tell them
                            ' apart.
                            refVent.Name = "Reference"
                            refVent.Multiplicity = refMult

                        End If

                        ' The loop walks the components of the reference member that AddZone
                        ' created for this zone. If no member is found, the access throws and the
                        ' Catch reports it.
                        If refType <> TPDx.tpdxEnums.SystemType.Unheated Then
                            'find source system member which needs modifying
                            Dim ssSM As TPDx.HVACSystemMember = ssVent.FindMemberByGUID(srcZone.GUID)
                            Dim refSM As TPDx.HVACSystemMember = refVent.FindMemberByGUID(refZone.GUID)
                            For Each srcComp As TPDx.compBase In refSM.Components
                                Select Case srcComp.ComponentType
                                    Case tpdxEnums.ComponentType.ctFan
                                        'existing fan - assign to or create generic reference electric group
                                        'look for existing fans group
                                        Dim eGrp As TPDx.ElecGroup = Nothing
                                        ' The fans group is looked up by name, so it is created
                                        ' once and every fan in the model is attached to that same
                                        ' group.
                                        For Each egA As TPDx.ElecGroup In tpdxRef.Plantroom.ElectricGroups
                                            If egA.Name = "Electrical Group - Fans" Then
                                                eGrp = egA
                                                Exit For
                                            End If
                                        Next
                                        If eGrp Is Nothing Then
                                            eGrp = New TPDx.ElecGroup(tpdxRef.Plantroom)
                                            eGrp.Name = "Electrical Group - Fans"
                                            eGrp.FuelSource = elecFS
                                            tpdxRef.Plantroom.ElectricGroups.Add(eGrp)
                                        End If
                                        CType(srcComp, TPDx.compFan).ElecGroup = eGrp

                                    Case tpdxEnums.ComponentType.ctCoolCoil
                                        ' A single cooling coil anywhere is enough to trigger the
                                        ' chiller circuit.
                                        CType(srcComp, TPDx.compCoolCoil).CoolGroup = refCoolGroup
                                        chillerRequired = True

                                    Case tpdxEnums.ComponentType.ctHeatCoil
                                        Dim heatCoil As TPDx.compHeatCoil = CType(srcComp, TPDx.compHeatCoil)
                                        heatCoil.HeatingGroup = refHeatGroup
                                        ' This is an exact type comparison, so classes derived
                                        ' from compPreHeat are not enabled here.
                                        If heatCoil.GetType Is GetType(TPDx.compPreHeat) Then
                                            CType(heatCoil, TPDx.compPreHeat).Enabled = True
                                        End If

                                    Case tpdxEnums.ComponentType.ctExchanger
                                        'update heat recovery wheel to have zero recovery
                                        With CType(srcComp, TPDx.compExchanger)
                                            ' Recovery is disabled by zeroing both efficiencies.
                                            ' The setpoint is set to the fixed value below.
                                            .LatentEfficiency = 0
                                            .SensibleEfficiency = 0
                                            .Setpoint = -50
                                        End With

                                End Select
                            Next

                        End If

                    End If

                End If

            Next

            'add chiller circuit to plantroom and assign to each cool group
            If chillerRequired Then
                ' Built only when needed, so without cooling coils refCoolGroup keeps no circuit.
                ' The chiller gets a flat efficiency profile of (100, 2.25), and its profiles and
                ' pump run on electricity.
                Dim chilCirc As New ccircOneChiller(tpdxRef.Plantroom)
                chilCirc.SetFlatEfficiencyProfile(100, 2.25)
                chilCirc.CoolGroup = refCoolGroup
                refCoolGroup.Circuit = chilCirc
                tpdxRef.Plantroom.Circuits.Add(chilCirc)
                For Each prof As TPDx.compChillerProfile In chilCirc.Chiller.ChillerProfiles
                    prof.FuelSource = elecFS
                Next
                chilCirc.Pump.FuelSource = elecFS
            End If

            'update elec groups with elec fuel source
            For Each eg As TPDx.ElecGroup In tpdxRef.Plantroom.ElectricGroups
                ' Forces every electrical group in the new plantroom onto the shared electricity
                ' source, including the fans group.
                eg.FuelSource = elecFS
            Next

            'size new model flows
            stepDesc = "Sizing flowrates"
            ' Sizing runs on the finished model. Cancellation is checked again before the coils
            ' are sized.
            SizeFlowRatesReference(tpdxRef, bgw)
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then Return Nothing

            'size coils
            stepDesc = "Sizing coils"
            SetupActualCoilSizing(tpdxRef)

            ' The only assignment, so the file set changes only when every step above completes.
            fs.TPDxTemplate = tpdxRef

        Catch ex As Exception
            ' The error is shown to the user and the model is cleared, so the caller receives
            ' Nothing.
            MsgBox("Error at step: " & stepDesc & NewLine & NewLine & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            tpdxRef = Nothing
        End Try

        ' A cancellation requested after the assignment above still returns Nothing, even though
        ' fs.TPDxTemplate has already been set.
        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
            Return Nothing
        Else
            Return tpdxRef
        End If

    End Function

    ''' <summary>
    ''' Searches the source sets in order and returns the first zone found. It returns Nothing when
    ''' no set has the GUID or there are no source sets.
    ''' </summary>
    Public Function GetZoneByGUID(ByVal guid As String) As Zone
        Dim retZone As Zone = Nothing

        For Each ss As SourceSet In Me.SourceSets
            retZone = ss.ZoneByGUID(guid)
            If retZone IsNot Nothing Then Exit For
        Next
        Return retZone

    End Function

    ''' <summary>
    ''' Same first-match search as GetZoneByGUID, but for building elements.
    ''' </summary>
    Public Function GetBEByGUID(ByVal guid As String) As BuildingElement
        Dim retBE As BuildingElement = Nothing

        For Each ss As SourceSet In Me.SourceSets
            retBE = ss.BEByGUID(guid)
            If retBE IsNot Nothing Then Exit For
        Next
        Return retBE

    End Function

    ''' <summary>
    ''' Same formula as NCMEquation4 with the parameters in a different order. Example: FARmax 2,
    ''' SFPcentral 1.5, SCR 0.5 and SFPterminal 0.8 give 3 + 0.4 = 3.4.
    ''' </summary>
    Private Function NCMEquation8(FARmax As Double, SCR As Double, SFPcentral As Double, SFPterminal As Double) As Double

        Dim elecVal As Double = FARmax * SFPcentral + SCR * SFPterminal
        Return elecVal

    End Function

    Private Function NCMEquation9(FARmax As Double, SCR As Double, SFPcentral As Double) As Double

        ' Identical to NCMEquation5. The larger of the two ratios scales the central specific fan
        ' power.
        Dim elecVal As Double = Math.Max(FARmax, SCR) * SFPcentral
        Return elecVal

    End Function

    Private Function NCMEquation10(FARmax As Double, SCR As Double, SFPcentral As Double) As Double

        ' SCR is divided by 5 before the comparison. Example: SCR 10 and FARmax 1.5 give max(2,
        ' 1.5) = 2, which is then multiplied by SFPcentral.
        Dim elecVal As Double = Math.Max(SCR / 5, FARmax) * SFPcentral
        Return elecVal

    End Function

    Private Function NCMEquation11(FARmax As Double, SFPcentral As Double) As Double

        Dim elecVal As Double = FARmax * SFPcentral
        Return elecVal

    End Function

    Private Function NCMEquation12(PSH As Double, PSC As Double) As Double

        ' The divisor is fixed at 1.2 × 1.018 × 8 = 9.7728. Example: PSH 96 and PSC 80 give 96 /
        ' 9.7728 ≈ 9.82.
        Dim Ra As Double = 1.2
        Dim OA As Double = 1.018
        Dim dT As Double = 8
        Dim elecVal As Double = Math.Max(PSH, PSC) / (Ra * OA * dT)
        Return elecVal

    End Function

    Private Function NCMEquation13(Cdc As Double, FARlower As Double, FARmax As Double) As Double

        ' A weighted blend: Cdc 0 gives FARmax and Cdc 1 gives FARlower. Example: Cdc 0.25,
        ' FARlower 1 and FARmax 2 give 0.25 + 1.5 = 1.75.
        Dim elecVal As Double = Cdc * FARlower + (1 - Cdc) * FARmax
        Return elecVal
    End Function

    Private Function NCMEquation3(FPS1 As Double, FPS2 As Double) As Double

        ' Returns the smaller of the two inputs.
        Dim elecVal As Double = Math.Min(FPS1, FPS2)
        Return elecVal

    End Function

    Private Function NCMEquation4(FARmax As Double, SFPcentral As Double, SCR As Double, SFPterminal As Double) As Double

        Dim elecVal As Double = FARmax * SFPcentral + SCR * SFPterminal
        Return elecVal

    End Function

    Private Function NCMEquation5(FARmax As Double, SCR As Double, SFPcentral As Double) As Double

        Dim elecVal As Double = Math.Max(FARmax, SCR) * SFPcentral
        Return elecVal

    End Function

    Private Function SFP_NCMEquation8(FARmax As Double, SCR As Double, SFPcentral As Double, FPS1 As Double) As Double

        ' Rearranges equation 8 to solve for the terminal value. Example: FPS1 3.4, FARmax 2,
        ' SFPcentral 1.5 and SCR 0.5 give (3.4 − 3) / 0.5 = 0.8, recovering the input above. With
        ' Double arithmetic, an SCR of zero yields Infinity or NaN instead of throwing.
        Dim sfpVal As Double = (FPS1 - FARmax * SFPcentral) / SCR
        Return sfpVal

    End Function

    Private Function SFPCentral_NCMEquation8(FARmax As Double, SCR As Double, SFPterminal As Double, FPS1 As Double) As Double

        ' Rearranges equation 8 to solve for the central value, dividing by FARmax instead of SCR.
        Dim sfpVal As Double = (FPS1 - SCR * SFPterminal) / FARmax
        Return sfpVal

    End Function

    Private Function SFP_NCMEquation9(FARmax As Double, SCR As Double, FPS2 As Double) As Double

        ' Inverse of NCMEquation9: divides by the larger of FARmax and SCR.
        Dim sfpVal As Double = FPS2 / Math.Max(FARmax, SCR)
        Return sfpVal

    End Function

    Private Function SFP_NCMEquation10(FARmax As Double, SCR As Double, FPS3 As Double) As Double

        ' Inverse of NCMEquation10, using the same scaling of SCR by 1/5.
        Dim sfpVal As Double = FPS3 / Math.Max(SCR / 5, FARmax)
        Return sfpVal

    End Function

    Private Function SFP_NCMEquation11(FARmax As Double, FPS4 As Double) As Double

        ' Inverse of NCMEquation11. A zero FARmax yields Infinity or NaN.
        Dim sfpVal As Double = FPS4 / FARmax
        Return sfpVal

    End Function

End Class
