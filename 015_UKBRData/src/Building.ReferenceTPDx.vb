' Builds a simplified reference HVAC model from the building's TPDx source model and stores it on
' a FileSet. Zones are cloned, and fixed plant is added: electricity and natural gas fuel sources,
' a one-boiler heating circuit, a tankless boiler hot water circuit, and a chiller circuit when
' any cooling coil is found. Zones are then grouped into shared reference systems, and their
' components are adjusted. Flow rates and coils are sized in that order. The GUID lookups search
' the building's source sets, and the NCM region holds fan power formulas with inverses that solve
' them for one term.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPDx.tpdxEnums

Partial Public Class Building
    Implements TPDx.IXmlSerialise

#Region "Reference Model"

    ''' <summary>
    ''' Returns the new model, or Nothing when bgw reports cancellation at one of its checkpoints or
    ''' when any step throws. The source model is read but not replaced; only fs.TPDxTemplate is
    ''' changed, and only after both sizing steps finish.
    ''' </summary>
    Public Function PrepareReferenceTPDx(fs As FileSet, Optional bgw As BackgroundWorker = Nothing) As TPDx.Model

        ' Holds the name of the current step so the error message can say where a failure
        ' happened.
        Dim sName As String = ""
        Dim NewTPD As TPDx.Model = Nothing
        Try
            'First need to clone the HVAC data from the TPDx source.

            sName = "Cloning source HVAC data"
            NewTPD = New TPDx.Model
            ' RegsCountry is set through the type name, so it is shared by every Model instance
            ' and not only by NewTPD.
            TPDx.Model.RegsCountry = Functions.GetTPDxRegsCountry(Country)

            NewTPD.TPDFilePath = fs.TPDFile.FilePath

            'Add the TSDs from the current Fileset in the IEMS source data
            NewTPD.TSDs.Clear()
            ' TSD paths are gathered from every building set in the FileSet, in order, after the
            ' list is cleared.
            For Each bs In fs.BuildingSet
                For Each fl In bs.TSDFiles
                    NewTPD.TSDs.Add(fl.FilePath)
                Next
            Next

            Dim dZoneMap As New Dictionary(Of TPDx.Zone, TPDx.Zone)
            For Each z0 In Me.TPDxSource.Zones
                ' Each source zone gets its own clone. The zone loop below finds each clone with
                ' NewTPD.ZoneByGUID using the source zone's GUID, so the clones must keep the
                ' source GUIDs.
                Dim z As TPDx.Zone = z0.Clone
                dZoneMap.Add(z0, z)
                NewTPD.Zones.Add(z)
            Next

            'Handling excluding non-as-built systems
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then : Return Nothing : End If
            ' Runs on the source model after cloning and before the zone loop, which reads
            ' hvz.ExcludeFromExport on the source systems.
            ExcludeNonShellAsBuiltSystems(Me.TPDxSource)

            'Add the fuel sources
            Dim fsElec As New TPDx.FuelSource(FuelType.GridSuppliedElectricity)
            ' Electricity supplies the pumps, fans and chiller, and natural gas supplies both
            ' boilers.
            NewTPD.Plantroom.FuelSources.Add(fsElec)
            Dim fsFOss As New TPDx.FuelSource(FuelType.NaturalGas)
            NewTPD.Plantroom.FuelSources.Add(fsFOss)

            'Add generic boiler, chiller, fans and ESPs. 1 of each circuit type (OAU not required)
            'Space cooling
            Dim cgn As New TPDx.CoolGroup
            NewTPD.Plantroom.CoolGroups.Add(cgn)
            ' Set only when a cooling coil is met in the zone loop; the chiller circuit is created
            ' after the loop only in that case.
            Dim bHasChiller As Boolean = False
            'Space heating
            Dim hgn As New TPDx.HeatGroup
            NewTPD.Plantroom.HeatGroups.Add(hgn)
            Dim ostn As New TPDx.hcircOneBoiler
            ostn.Pump.FuelSource = fsElec
            ostn.HeatGroup = hgn
            hgn.Circuit = ostn
            ' The default boiler profiles are cleared so the boiler has exactly one gas profile
            ' with capacity 100 and one efficiency point.
            ostn.Boiler.BoilerProfiles.Clear()
            Dim bop As New TPDx.compBoilerProfile
            bop.Parent = ostn.Boiler
            bop.FuelSource = fsFOss
            bop.Capacity = 100
            bop.EfficiencyProfile.Clear()
            bop.EfficiencyProfile.Add(New TPDx.EfficiencyPoint(100, 73))
            ostn.Boiler.BoilerProfiles.Add(bop)
            NewTPD.Plantroom.Circuits.Add(ostn)

            'DHW
            Dim hot As New TPDx.DHWGroup
            NewTPD.Plantroom.DHWGroups.Add(hot)

            Dim dstn As New TPDx.dcircBoilerNoTank
            dstn.Pump.FuelSource = fsElec
            dstn.DHWGroup = hot
            hot.Circuit = dstn
            ' Uses the same single-profile pattern as the heating boiler, with its own efficiency
            ' point.
            dstn.Boiler.BoilerProfiles.Clear()
            Dim dop As New TPDx.compBoilerProfile
            dop.Parent = dstn.Boiler
            dop.FuelSource = fsFOss
            dop.Capacity = 100
            dop.EfficiencyProfile.Clear()
            dop.EfficiencyProfile.Add(New TPDx.EfficiencyPoint(100, 45))
            dstn.Boiler.BoilerProfiles.Add(dop)
            NewTPD.Plantroom.Circuits.Add(dstn)

            ' Zones are grouped by the pair of activity ID, system type, multiplicity and export
            ' flag. Matching is done with Matches over the collection, and the first matching pair
            ' instance is reused as the dictionary key. For example, two zones with activity 5 and
            ' the same type share one system, while a zone with activity 7 gets another.
            Dim colSystemPairs As New Collection(Of ICHVACPair)
            Dim dSystemMapping As New Dictionary(Of ICHVACPair, TPDx.HVACSystem)
            'Add the rest of the HVAC data
            For Each z In Me.TPDxSource.Zones
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then : Return Nothing : End If
                Dim zn As TPDx.Zone = NewTPD.ZoneByGUID(z.GUID)
                Dim z_ibd As Zone = Me.GetZoneByGUID(z.GUID)

                'One system per ActivityID
                If z_ibd IsNot Nothing Then
                    Dim hvz As TPDx.HVACSystem = z.System
                    Dim hvn As TPDx.HVACSystem = Nothing
                    If hvz IsNot Nothing AndAlso hvz.ExcludeFromExport = False Then
                        'add dhw
                        zn.DHWGroup = hot

                        Dim zAID As Integer = z_ibd.ActivityID
                        Dim sysMUnqID As ICHVACPair = Nothing
                        For Each scur In colSystemPairs
                            If scur.Matches(zAID, hvz.Type, hvz.Multiplicity, hvz.ExcludeFromExport) Then
                                sysMUnqID = scur
                                Exit For
                            End If
                        Next

                        If sysMUnqID Is Nothing Then
                            sysMUnqID = New ICHVACPair(zAID, hvz.Type, hvz.Multiplicity, hvz.ExcludeFromExport)
                            colSystemPairs.Add(sysMUnqID)
                        End If

                        If dSystemMapping.ContainsKey(sysMUnqID) Then
                            hvn = dSystemMapping(sysMUnqID)
                            hvn.AddZone(zn)
                        Else
                            ' Only occupied-and-unheated systems keep their kind. Every other
                            ' source type becomes a fan coil system.
                            If hvz.Type = SystemType.sysOccupiedAndUnheated Then
                                hvn = New TPDx.sysOccupiedUnheated
                            Else
                                hvn = New TPDx.sysFancoil
                            End If
                            hvn.ExcludeFromExport = hvz.ExcludeFromExport
                            NewTPD.Systems.Add(hvn)
                            dSystemMapping.Add(sysMUnqID, hvn)
                            hvn.AddZone(zn)

                            ' Name and multiplicity are set only when a system is first created;
                            ' later zones in the group reuse them.
                            hvn.Name = "Reference"
                            hvn.Multiplicity = hvz.Multiplicity
                        End If

                        'Set aspects of the system that are the same for all
                        If hvz.Type <> SystemType.sysOccupiedAndUnheated Then

                            'Map source members and destination members via GUID
                            Dim hcmSource As TPDx.HVACSystemMember = hvz.FindMemberByGUID(z.GUID)
                            ' The destination member is found by the clone's GUID after AddZone,
                            ' so AddZone must come first.
                            Dim hcmDest As TPDx.HVACSystemMember = hvn.FindMemberByGUID(zn.GUID)

                            For Each comp In hcmDest.Components
                                Select Case comp.ComponentType
                                    Case TPDx.tpdxEnums.ComponentType.Fan
                                        Dim fancomp As TPDx.compFan = comp
                                        Dim elecgroup As TPDx.ElecGroup = Nothing
                                        ' All fans share a single electrical group found by name,
                                        ' which is created on the first fan encountered.
                                        For Each currelecgroup As TPDx.ElecGroup In NewTPD.Plantroom.ElectricGroups
                                            If currelecgroup.Name = "Electrical Group - Fans" Then
                                                elecgroup = currelecgroup
                                                Exit For
                                            End If
                                        Next

                                        If elecgroup Is Nothing Then
                                            elecgroup = New TPDx.ElecGroup
                                            elecgroup.Name = "Electrical Group - Fans"
                                            elecgroup.FuelSource = fsElec
                                            NewTPD.Plantroom.ElectricGroups.Add(elecgroup)
                                        End If

                                        fancomp.ElecGroup = elecgroup

                                    Case TPDx.tpdxEnums.ComponentType.CoolCoil
                                        Dim cc As TPDx.compCoolCoil = comp
                                        cc.CoolGroup = cgn
                                        bHasChiller = True

                                    Case TPDx.tpdxEnums.ComponentType.HeatCoil
                                        Dim hc As TPDx.compHeatCoil = comp
                                        hc.HeatingGroup = hgn
                                        ' The exact type test means subclasses of compPreHeat are
                                        ' not enabled here.
                                        If hc.GetType Is GetType(TPDx.compPreHeat) Then
                                            CType(hc, TPDx.compPreHeat).Enabled = True
                                        End If

                                    Case TPDx.tpdxEnums.ComponentType.Exchanger
                                        ' Both exchanger efficiencies are set to zero and the
                                        ' setpoint to -50.
                                        Dim he As TPDx.compExchanger = comp
                                        he.LatentEfficiency = 0
                                        he.SensibleEfficiency = 0
                                        he.Setpoint = -50
                                End Select

                            Next
                        End If
                    End If
                End If
            Next

            If bHasChiller Then
                Dim ccirn As New TPDx.ccircOneChiller
                ' The chiller gets a flat efficiency profile from 100 and 2.25. Its profiles and
                ' pump are then given the electricity source.
                ccirn.SetFlatEfficiencyProfile(100, 2.25)
                ccirn.CoolGroup = cgn
                cgn.Circuit = ccirn
                NewTPD.Plantroom.Circuits.Add(ccirn)
                For Each chillerProfile As TPDx.compChillerProfile In ccirn.Chiller.ChillerProfiles
                    chillerProfile.FuelSource = fsElec
                Next
                ccirn.Pump.FuelSource = fsElec
            End If

            'Now for the flowrates
            sName = "Sizing flowrates"
            ' Flow rates are sized before coils, and only the flow rate step receives bgw, so the
            ' cancel check follows it.
            SizeFlowRatesReference(NewTPD, bgw)
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then : Return Nothing : End If

            sName = "Sizing coils"
            SetupActualCoilSizing(NewTPD)

            'Capture to the FileSet
            fs.TPDxTemplate = NewTPD

        Catch ex As Exception
            ' After an error no model is returned.
            MsgBox("Error at step: " & sName & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            Return Nothing
        End Try

        ' A cancel seen here returns Nothing only when fs does not already hold the new model.
        If bgw IsNot Nothing AndAlso bgw.CancellationPending AndAlso fs.TPDxTemplate IsNot NewTPD Then
            Return Nothing
        End If
        Return NewTPD

    End Function

    ''' <summary>
    ''' Searches the source sets in order and returns the first match. It returns Nothing when no
    ''' set holds the GUID or there are no sets.
    ''' </summary>
    Public Function GetZoneByGUID(guid As String) As Zone
        Dim zn As Zone = Nothing
        For Each ss In Me.SourceSets
            zn = ss.ZoneByGUID(guid)
            If zn IsNot Nothing Then
                Exit For
            End If
        Next
        Return zn

    End Function

    ''' <summary>
    ''' Follows the same first-match search as GetZoneByGUID, but for building elements.
    ''' </summary>
    Public Function GetBEByGUID(guid As String) As BuildingElement
        Dim be As BuildingElement = Nothing
        For Each ss In Me.SourceSets
            be = ss.BEByGUID(guid)
            If be IsNot Nothing Then
                Exit For
            End If
        Next
        Return be

    End Function
#End Region


#Region "NCM Tables"

    ''' <summary>
    ''' Example: FARmax 1, SFPcentral 1.5, SCR 0.5 and SFPterminal 0.3 give 1.5 + 0.15 = 1.65.
    ''' </summary>
    Private Function NCMEquation8(FARmax As Double, SCR As Double, SFPcentral As Double, SFPterminal As Double) As Double
        'Eq8			numerator: FARmax	SFPcentral	              SCR	SFPterminal	SFP1 equation		SFP2 equation		SFP3 equation		SFP4
        ' 				denominator:	 	                            SCR				FARmax	   	SCR/5	   				
        Return (FARmax * SFPcentral) + (SCR * SFPterminal)
    End Function
    ''' <summary>
    ''' Example: FARmax 1.2, SCR 0.8 and SFPcentral 2 give 1.2 × 2 = 2.4.
    ''' </summary>
    Private Function NCMEquation9(FARmax As Double, SCR As Double, SFPcentral As Double) As Double
        'Eq9			numerator: FARmax	SFPcentral	              SCR	SFPterminal		
        'Eq9			denominator:          	                         	        	SFP1 equation		SFP2 equation		SFP3 equation		SFP4
        Return Math.Max(FARmax, SCR) * SFPcentral
    End Function
    ''' <summary>
    ''' SCR is divided by 5 before the comparison. For example, SCR 10 and FARmax 1.5 give max(2,
    ''' 1.5) = 2, which is then multiplied by SFPcentral.
    ''' </summary>
    Private Function NCMEquation10(FARmax As Double, SCR As Double, SFPcentral As Double) As Double
        'Eq10			numerator: FARmax	SFPcentral	              SCR	SFPterminal		
        'Eq10			denominator:           	                         	        	SFP1 equation							SFP3 equation		SFP4
        Return Math.Max(SCR / 5, FARmax) * SFPcentral
    End Function
    Private Function NCMEquation11(FARmax As Double, SFPcentral As Double) As Double
        'Eq11			numerator: FARmax	SFPcentral	              SCR	SFPterminal		
        'Eq11			denominator:          	                         	        	SFP1 equation							SFP3 equation		SFP4
        Return FARmax * SFPcentral
    End Function
    Private Function NCMEquation12(PSH As Double, PSC As Double) As Double
        Const rhoactual As Double = 1.2
        Const cp As Double = 1.018
        Const DTexchanger As Double = 8
        ' The divisor is 1.2 × 1.018 × 8 = 9.7728, so PSH 50 and PSC 30 give 50 / 9.7728 ≈ 5.116.
        Return Math.Max(PSH, PSC) / (rhoactual * cp * DTexchanger)

    End Function
    Private Function NCMEquation13(Cdc As Double, FARlower As Double, FARmax As Double) As Double
        ' Blends the two FAR values by Cdc: 0 returns FARmax, and 1 returns FARlower. For example,
        ' Cdc 0.25, FARlower 0.5 and FARmax 1 give 0.125 + 0.75 = 0.875.
        Return Cdc * FARlower + (1 - Cdc) * FARmax
    End Function
    Private Function NCMEquation3(FPS1 As Double, FPS2 As Double) As Double
        Return Math.Min(FPS1, FPS2)
    End Function

    ''' <summary>
    ''' Gives the same result as NCMEquation8, but its parameters come in a different order, so
    ''' arguments must follow this signature.
    ''' </summary>
    Private Function NCMEquation4(FARmax As Double, SFPcentral As Double, SCR As Double, SFPterminal As Double) As Double
        Return FARmax * SFPcentral + SCR * SFPterminal
    End Function
    ''' <summary>
    ''' Computes the same formula as NCMEquation9.
    ''' </summary>
    Private Function NCMEquation5(FARmax As Double, SCR As Double, SFPcentral As Double) As Double
        Return Math.Max(FARmax, SCR) * SFPcentral
    End Function

    Private Function SFP_NCMEquation8(FARmax As Double, SCR As Double,
        SFPcentral As Double,
        FPS1 As Double) As Double

        ' Solves Equation 8 for SFPterminal. With the worked numbers above, (1.65 − 1.5) / 0.5 =
        ' 0.3. When SCR is 0, Double division gives infinity or NaN instead of throwing.
        Return (FPS1 - (FARmax * SFPcentral)) / SCR
    End Function

    Private Function SFPCentral_NCMEquation8(FARmax As Double, SCR As Double,
        SFPterminal As Double,
        FPS1 As Double) As Double

        ' Solves Equation 8 for SFPcentral: (1.65 − 0.15) / 1 = 1.5.
        Return (FPS1 - (SCR * SFPterminal)) / FARmax
    End Function

    Private Function SFP_NCMEquation9(FARmax As Double, SCR As Double,
        FPS2 As Double) As Double

        ' Inverts Equation 9, so 2.4 / max(1.2, 0.8) = 2 recovers SFPcentral.
        Return FPS2 / Math.Max(FARmax, SCR)
    End Function

    Private Function SFP_NCMEquation10(FARmax As Double, SCR As Double,
        FPS3 As Double) As Double

        ' Inverts Equation 10 using the same max(SCR / 5, FARmax) divisor.
        Return FPS3 / Math.Max(SCR / 5, FARmax)
    End Function

    Private Function SFP_NCMEquation11(FARmax As Double,
        FPS4 As Double) As Double

        ' Inverts Equation 11. When FARmax is 0, Double division gives infinity or NaN.
        Return FPS4 / FARmax
    End Function
#End Region


End Class
