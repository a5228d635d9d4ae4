Imports System.ComponentModel
Imports TPDx

Partial Public Class Building
    Implements TPDx.IXmlSerialise

#Region "New FARs"

    ''' <summary>
    ''' Sizes flow rates for terminal and zone for worst case
    ''' </summary>
    ''' <param name="tpdxModel"></param>
    ''' <param name="bgw"></param>
    ''' <remarks></remarks>
    Private Sub SizeFlowRatesActual(ByVal tpdxModel As TPDx.Model, Optional ByVal bgw As BackgroundWorker = Nothing)
        'initialise dict gen object, generate dictionaries and extract dict
        Dim dGO As New DictionaryGenObj
        ' Must run before the Get*Dict calls below, which read its results. The worker is passed
        ' in too, and cancellation is checked as soon as it returns.
        dGO.GenerateDictionaries(tpdxModel, bgw)

        'cancellation point
        If bgw IsNot Nothing Then
            If bgw.CancellationPending Then
                ' Leaving here changes no zone, fan or circuit value in this method.
                Exit Sub
            End If
        End If

        ' PSH, PSC and MSC are read by zone GUID. PGH and PGC are read by the system's TPDxGUID.
        ' Indexing a Dictionary throws KeyNotFoundException on a missing key, so every zone or
        ' system looked up in a branch must have an entry.
        Dim dblPSHDict As Dictionary(Of String, Double) = dGO.GetPSHDict
        Dim dblPSCDict As Dictionary(Of String, Double) = dGO.GetPSCDict
        Dim dblMSCDict As Dictionary(Of String, Double) = dGO.GetMSCDict
        Dim dblPGHDict As Dictionary(Of String, Double) = dGO.GetPGHDict
        Dim dblPGCDict As Dictionary(Of String, Double) = dGO.GetPGCDict

        'cycle through systems
        For Each hvSys As TPDx.HVACSystem In tpdxModel.Systems


            'cancellation point
            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then
                    ' Cancelling here stops between systems, not between members. Systems earlier
                    ' in the list keep their new sizes and the rest keep their old ones.
                    Exit Sub
                End If
            End If


            ' Null entries are skipped without touching any zone.
            If hvSys Is Nothing Then Continue For

            ' Supplies the demand control coefficient, the demand control type and the air flow
            ' regulation type read by every branch below.
            Dim bUKSys As TPDx.BRUKL_System = hvSys.RegsObject

            Dim sysType As tpdxEnums.SystemType = hvSys.Type

            ' There is no Case Else. Zones served by a system type not listed here keep whatever
            ' ActualSCR, ActualGroupSCR, ActualFPS and cooling flag they already had.
            Select Case sysType

                Case tpdxEnums.SystemType.CAVrooftop
                    ' Per-zone sizing: each member is sized from its own zone's PSH and PSC. The
                    ' zone returned by GetZoneByGUID is used directly, so every member zone must
                    ' be found in this building.
                    For Each hvSysMem As TPDx.sysCAVRooftopMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            ' Cooling is flagged only when the MSC value is strictly above zero.
                            ' Zero or a negative value clears the flag.
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        ' Per-zone systems set ActualSCR and zero ActualGroupSCR. Group systems do
                        ' the reverse, so a zone carries only one of the two.
                        zoneThis.ActualGroupSCR = 0

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 9 - W = FARMax X SCRMax 1.2, the specific fan power of the smaller of the heating and cooling capacities
                        Dim dblWatts As Double = NCMEquation9(zoneThis.FARmax, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)

                        ' Fan power is taken at the demand flow instead of FARmax only when demand
                        ' control is present and air flow regulation is MeteredTermReheat. Either
                        ' condition alone keeps the FARmax figure. The same test recurs in every
                        ' branch that computes fan power.
                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation9(dblFARDemandActual, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = Math.Max(dblFARDemandActual, dblAirFlowSCR)
                        ' Fans and MaxFreshAir take the larger of the demand flow and SCR.
                        ' MinFreshAir below takes the demand flow alone, so it never exceeds
                        ' MaxFreshAir. For example, demand 0.3 and SCR 0.5 give 0.5 here and 0.3
                        ' for the minimum.
                        hvSysMem.Optimiser.MaxFreshAir = Math.Max(dblFARDemandActual, dblAirFlowSCR)
                        hvSysMem.ExtractFan.FlowRate = Math.Max(dblFARDemandActual, dblAirFlowSCR)
                        'now make it so when on then it is running at minimum speed
                        hvSysMem.Optimiser.MinFreshAir = dblFARDemandActual

                    Next

                ' Group sizing: SCR comes from the system-level PGH and PGC entries, not from zone
                ' values, and the members are walked twice. The conversion to sysCAVTerminal
                ' relies on a system of this Type being that class; any other class throws
                ' InvalidCastException.
                Case tpdxEnums.SystemType.CAVterminal

                    'get terminal
                    Dim hvSysTerm As TPDx.sysCAVTerminal = hvSys

                    'get PS dets
                    Dim dblGroupPSH As Double = dblPGHDict(hvSys.TPDxGUID)
                    Dim dblGroupPSC As Double = dblPGCDict(hvSys.TPDxGUID)

                    'size system
                    'equation 12
                    Dim dblGroupAirFlowSCR As Double = NCMEquation12(dblGroupPSH, dblGroupPSC) 'smaller of heating and cooling flow rates

                    ' Sums restart for each system. Two zones with demand 0.2 and 0.3 and FARmax
                    ' 0.4 and 0.6 give a group demand of 0.5 and a group FARmax of 1.0. With no
                    ' members both stay zero, and MaxFreshAir becomes the group SCR.
                    Dim dblGroupFARActual As Double = 0
                    Dim dblGroupFARMax As Double = 0

                    ' The first pass only flags cooling and accumulates. Fan power needs the
                    ' complete sums, so nothing is written to the zones until this loop ends.
                    For Each hvSysMem As TPDx.sysCAVTerminalMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False

                        End If

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)
                        dblGroupFARActual += dblFARDemandActual
                        dblGroupFARMax += zoneThis.FARmax

                    Next

                    'System should run on speed required to meet the worst case zone - however often using the fan sfp for Fanmax will be peak sfp across all zones
                    'Pick up the worst case fan power
                    Dim dblGroupWatts As Double = NCMEquation9(dblGroupFARMax, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)

                    'If there are both terminal and demand VAV then group fan power should take terminal fan power into account for total flow rate
                    If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                        ' For group systems the switch replaces the summed FARmax with the summed
                        ' demand flow.
                        dblGroupWatts = NCMEquation9(dblGroupFARActual, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)
                    End If

                    'enddo
                    For Each hvSysMem As TPDx.sysCAVTerminalMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblGroupWatts
                        ' Every member zone receives the whole group fan power and group SCR, not
                        ' a share of them.
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = dblGroupAirFlowSCR

                    Next

                    'Size central plant
                    'low fan speed



                    'store actual zone flow rate in TPDx model
                    'use max of SCR and FARdemand
                    hvSysTerm.Optimiser.MinFreshAir = dblGroupFARActual
                    ' MinFreshAir is the group demand, which this Max never falls below, so the
                    ' minimum never exceeds the maximum.
                    hvSysTerm.Optimiser.MaxFreshAir = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.FreshAirFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.ExtractFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)

                ' Same sequence as CAVterminal, using sysCAVReheat members and fans.
                Case tpdxEnums.SystemType.CAVreheat
                    'get terminal
                    Dim hvSysTerm As TPDx.sysCAVReheat = hvSys

                    'get PS dets
                    Dim dblGroupPSH As Double = dblPGHDict(hvSys.TPDxGUID)
                    Dim dblGroupPSC As Double = dblPGCDict(hvSys.TPDxGUID)

                    'size system
                    'equation 12
                    Dim dblGroupAirFlowSCR As Double = NCMEquation12(dblGroupPSH, dblGroupPSC) 'smaller of heating and cooling flow rates

                    Dim dblGroupFARActual As Double = 0
                    Dim dblGroupFARMax As Double = 0

                    For Each hvSysMem As TPDx.sysCAVReheatMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)
                        dblGroupFARActual += dblFARDemandActual
                        dblGroupFARMax += zoneThis.FARmax

                    Next

                    'System should run on speed required to meet the worst case zone - however often using the fan sfp for Fanmax will be peak sfp across all zones
                    'Pick up the worst case fan power
                    Dim dblGroupWatts As Double = NCMEquation9(dblGroupFARMax, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)

                    'If there are both terminal and demand VAV then group fan power should take terminal fan power into account for total flow rate
                    If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                        dblGroupWatts = NCMEquation9(dblGroupFARActual, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)
                    End If

                    'enddo
                    For Each hvSysMem As TPDx.sysCAVReheatMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'store actual FPS and SCR in zone
                        zoneThis.ActualFPS = dblGroupWatts
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = dblGroupAirFlowSCR

                    Next

                    'Size central plant
                    'low fan speed


                    'store actual zone flow rate in TPDx model
                    'use max of SCR and FARdemand
                    hvSysTerm.Optimiser.MinFreshAir = dblGroupFARActual
                    hvSysTerm.Optimiser.MaxFreshAir = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.FreshAirFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.ExtractFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)

                ' Unlike the rooftop branch, the fresh air and extract fans run at the demand flow
                ' only. The larger of demand and SCR goes to the terminal flow instead.
                Case tpdxEnums.SystemType.ChilledCeilingChilledBeam
                    For Each hvSysMem As TPDx.sysChilledCeilingChilledBeamMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 10
                        Dim dblWatts As Double = NCMEquation10(zoneThis.FARmax, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)

                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation10(dblFARDemandActual, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = dblFARDemandActual
                        hvSysMem.ExtractFan.FlowRate = dblFARDemandActual
                        ' The comparison is strict, so equal values take SCR, which is the same
                        ' number.
                        If dblFARDemandActual > dblAirFlowSCR Then
                            hvSysMem.TerminalFlowRate = dblFARDemandActual
                        Else
                            hvSysMem.TerminalFlowRate = dblAirFlowSCR
                        End If

                    Next

                ' Equation 11 takes no SCR, so fan power here depends only on the flow and the
                ' summed fresh air and extract SFP. SCR is still worked out and stored in the
                ' zone.
                Case tpdxEnums.SystemType.DisplacementVent
                    For Each hvSysMem As TPDx.sysDisplacementVentMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 11
                        Dim dblWatts As Double = NCMEquation11(zoneThis.FARmax, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)

                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation11(dblFARDemandActual, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = dblFARDemandActual
                        hvSysMem.ExtractFan.FlowRate = dblFARDemandActual

                    Next

                Case tpdxEnums.SystemType.ExtractOnly
                    ' No PS dictionary is read here, and cooling is always off.
                    For Each hvSysMem As TPDx.sysExtractOnlyMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        zoneThis.bCoolingRequired = False

                        'get ventilation flow rate
                        'lower of FAR min and node extract FAR
                        Dim dblFARMax As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'size system
                        'should never be less than extract fan flowrate
                        If dblFARMax > hvSysMem.ExtractFan.FlowRate Then
                            ' The extract flow is only ever raised. A model flow above the
                            ' equation 13 result held in dblFARMax is kept, so the existing value
                            ' acts as a floor. Fan power below is that flow times the extract SFP,
                            ' for example 0.4 × 1.5 = 0.6, with no demand-control switch.
                            hvSysMem.ExtractFan.FlowRate = dblFARMax

                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = hvSysMem.ExtractFan.FlowRate * hvSysMem.ExtractFan.SFP


                        'store actual SCR in zone
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = 0

                    Next

                ' Equation 8 takes the terminal fan SFP separately from the summed central fresh
                ' air and extract SFP.
                Case tpdxEnums.SystemType.FanCoil

                    For Each hvSysMem As TPDx.sysFancoilMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 8
                        Dim dblWatts As Double = NCMEquation8(zoneThis.FARmax, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP, hvSysMem.TerminalFan.SFP)

                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation8(dblFARDemandActual, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP, hvSysMem.TerminalFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = dblFARDemandActual
                        ' Central fans run at the demand flow. The terminal fan runs at the larger
                        ' of demand and SCR.
                        hvSysMem.ExtractFan.FlowRate = dblFARDemandActual
                        If dblFARDemandActual > dblAirFlowSCR Then
                            hvSysMem.TerminalFan.FlowRate = dblFARDemandActual
                        Else
                            hvSysMem.TerminalFan.FlowRate = dblAirFlowSCR
                        End If

                    Next

                Case tpdxEnums.SystemType.FancoilHeatingOnly

                    For Each hvSysMem As TPDx.sysFancoilHeatingOnlyMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        ' The cooling input is fixed at zero, so zones here need only a PSH entry.
                        ' Neither PSC nor MSC is looked up, and cooling is always off.
                        Dim dblPSC As Double = 0

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0
                        zoneThis.bCoolingRequired = False

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 8
                        Dim dblWatts As Double = NCMEquation8(zoneThis.FARmax, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP, hvSysMem.TerminalFan.SFP)

                        ' The SCR passed to equation 8 here comes from heating alone.
                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation8(dblFARDemandActual, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP, hvSysMem.TerminalFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = dblFARDemandActual
                        hvSysMem.ExtractFan.FlowRate = dblFARDemandActual
                        If dblFARDemandActual > dblAirFlowSCR Then
                            hvSysMem.TerminalFan.FlowRate = dblFARDemandActual
                        Else
                            hvSysMem.TerminalFan.FlowRate = dblAirFlowSCR
                        End If

                    Next

                ' Group SCR is built from zone values, not from PGH or PGC, so this system needs
                ' no group dictionary entry. Each member zone needs PSH, PSC and MSC entries.
                Case tpdxEnums.SystemType.FATVAV
                    'get terminal
                    Dim hvSysTerm As TPDx.sysFATVAV = hvSys

                    'set flags
                    Dim dblGroupAirFlowSCR As Double = 0
                    ' Accumulators start at zero for each system. An empty member list leaves the
                    ' optimiser and fan flows of this system at zero.
                    Dim dblGroupFARActual As Double = 0
                    Dim dblGroupFARMax As Double = 0

                    For Each hvSysMem As TPDx.sysFATVAVMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)
                        dblGroupFARActual += dblFARDemandActual
                        dblGroupFARMax += zoneThis.FARmax
                        'size system
                        'for the purpose of sizing fan power, no need to worry about FA for system nor central plant
                        'equation 12
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)
                        Dim dblZoneAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC)
                        ' Each zone adds the larger of its demand and its own SCR. Zone A with
                        ' demand 0.2 and SCR 0.5 adds 0.5, and zone B with demand 0.3 and SCR 0.1
                        ' adds 0.3. That gives a group SCR of 0.8 against a group demand of 0.5.
                        dblGroupAirFlowSCR += Math.Max(dblFARDemandActual, dblZoneAirFlowSCR)
                        ' The damper minimum is the demand flow and the maximum is the larger of
                        ' demand and SCR, so the minimum never exceeds the maximum.
                        hvSysMem.Damper.MinFlowRate = dblFARDemandActual
                        hvSysMem.Damper.MaxFlowRate = Math.Max(dblFARDemandActual, dblZoneAirFlowSCR)

                    Next


                    'System should run on speed required to meet the worst case zone - however often using the fan sfp for Fanmax will be peak sfp across all zones

                    'get dblwatts to pick up worse case - so use the largest of the constant flow system fan flow rate and the largest of the system VAV flowrate
                    'df fan speed at both - whichever is highest
                    'Pick up the worst case fan power
                    'for FATVAV there is also a minimum flow condition when only FA is required, so size wattage at both FARMax and FARDemand and take the worse case
                    Dim dblGroupWatts As Double = NCMEquation9(dblGroupFARMax, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)

                    If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                        dblGroupWatts = NCMEquation9(dblGroupFARActual, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)
                    End If

                    'enddo
                    For Each hvSysMem As TPDx.sysFATVAVMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'store actual FPS and SCR in zone
                        zoneThis.ActualFPS = dblGroupWatts
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = dblGroupAirFlowSCR

                    Next

                    'Size central plant
                    'low fan speed

                    'store actual zone flow rate in TPDx model
                    'use max of SCR and FARdemand
                    hvSysTerm.Optimiser.MinFreshAir = dblGroupFARActual
                    ' Group SCR is a sum of per-zone maxima, so it is always at least the group
                    ' demand, and each Max here returns the group SCR.
                    hvSysTerm.Optimiser.MaxFreshAir = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.FreshAirFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.ExtractFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)

                ' Fresh air and extract fans are set to the equation 13 result held in dblFARMax.
                ' Fan power still uses the zone's FARmax unless the demand-control switch applies.
                Case tpdxEnums.SystemType.MechanicalVentilation
                    For Each hvSysMem As TPDx.sysMechVentMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        zoneThis.bCoolingRequired = False

                        'get ventilation flow rate
                        'lower of FAR min and node extract FAR
                        Dim dblFARMax As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'size system
                        hvSysMem.FreshAirFan.FlowRate = dblFARMax
                        hvSysMem.ExtractFan.FlowRate = dblFARMax

                        'store actual FPS in zone
                        'equation 11
                        Dim dblWatts As Double = NCMEquation11(zoneThis.FARmax, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation11(dblFARMax, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        End If
                        zoneThis.ActualFPS = dblWatts

                        'store actual SCR in zone
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = 0

                    Next

                Case tpdxEnums.SystemType.MechanicalVentilationRecirc

                    'get terminal
                    Dim hvSysTerm As TPDx.sysMechVentRecirc = hvSys

                    'get PS dets
                    Dim dblGroupPSH As Double = dblPGHDict(hvSys.TPDxGUID)
                    ' Cooling is fixed at zero, so this system needs only a PGH entry, and its
                    ' zones read no PS dictionary.
                    Dim dblGroupPSC As Double = 0

                    'size system
                    'equation 12
                    Dim dblGroupAirFlowSCR As Double = NCMEquation12(dblGroupPSH, dblGroupPSC) 'smaller of heating and cooling flow rates

                    Dim dblGroupFARActual As Double = 0
                    Dim dblGroupFARMax As Double = 0

                    For Each hvSysMem As TPDx.sysMechVentRecircMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        zoneThis.bCoolingRequired = False

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)
                        dblGroupFARActual += dblFARDemandActual
                        dblGroupFARMax += zoneThis.FARmax

                    Next

                    'System should run on speed required to meet the worst case zone - however often using the fan sfp for Fanmax will be peak sfp across all zones
                    'Pick up the worst case fan power
                    Dim dblGroupWatts As Double = NCMEquation9(dblGroupFARMax, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)

                    'If there are both terminal and demand VAV then group fan power should take terminal fan power into account for total flow rate
                    If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                        dblGroupWatts = NCMEquation9(dblGroupFARActual, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)
                    End If

                    'enddo
                    For Each hvSysMem As TPDx.sysMechVentRecircMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblGroupWatts
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = dblGroupAirFlowSCR

                    Next

                    'Size central plant
                    'low fan speed

                    'store actual zone flow rate in TPDx model
                    'use max of SCR and FARdemand
                    hvSysTerm.Optimiser.MinFreshAir = dblGroupFARActual
                    hvSysTerm.Optimiser.MaxFreshAir = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.FreshAirFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.ExtractFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)

                ' Same steps as the fan coil branch: equation 8 with a separate terminal fan SFP.
                Case tpdxEnums.SystemType.MixedMode
                    For Each hvSysMem As TPDx.sysMixedModeMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 8
                        Dim dblWatts As Double = NCMEquation8(zoneThis.FARmax, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP, hvSysMem.TerminalFan.SFP)

                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation8(dblFARDemandActual, dblAirFlowSCR, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP, hvSysMem.TerminalFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = dblFARDemandActual
                        hvSysMem.ExtractFan.FlowRate = dblFARDemandActual
                        If dblFARDemandActual > dblAirFlowSCR Then
                            hvSysMem.TerminalFan.FlowRate = dblFARDemandActual
                        Else
                            hvSysMem.TerminalFan.FlowRate = dblAirFlowSCR
                        End If

                    Next

                ' No dictionary is read and no model value is changed. Zones get zero SCR, zero
                ' fan power and no cooling.
                Case tpdxEnums.SystemType.NaturalVentilation

                    'size system
                    For Each hvSysMem As TPDx.sysNatVentMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        zoneThis.bCoolingRequired = False

                        'store actual FPS in zone
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = 0
                        zoneThis.ActualFPS = 0

                    Next

                ' SCR and damper limits are summed per zone as in FATVAV. Fan power follows the
                ' group pattern: summed FARmax by default, summed demand under the switch.
                Case tpdxEnums.SystemType.VAV
                    'get terminal
                    Dim hvSysTerm As TPDx.sysVAV = hvSys
                    ' With no members all three sums stay zero, and so do the optimiser and fan
                    ' flows set below.
                    Dim dblGroupAirFlowSCR As Double = 0
                    Dim dblGroupFARActual As Double = 0
                    Dim dblGroupFARMax As Double = 0

                    'enddo
                    For Each hvSysMem As TPDx.sysVAVMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If


                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)
                        dblGroupFARActual += dblFARDemandActual
                        dblGroupFARMax += zoneThis.FARmax

                        'size sys
                        'equation 12
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'as of far actual should be zone SCR or demand SCR whichever is higher
                        dblGroupAirFlowSCR += Math.Max(dblFARDemandActual, dblAirFlowSCR)
                        hvSysMem.Damper.MinFlowRate = dblFARDemandActual
                        hvSysMem.Damper.MaxFlowRate = Math.Max(dblFARDemandActual, dblAirFlowSCR)

                    Next

                    'System should run on speed required to meet the worst case zone - however often using the fan sfp for Fanmax will be peak sfp across all zones
                    'Pick up the worst case fan power
                    Dim dblGroupWatts As Double = NCMEquation9(dblGroupFARMax, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)

                    'If there are both terminal and demand VAV then group fan power should take terminal fan power into account for total flow rate
                    If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                        dblGroupWatts = NCMEquation9(dblGroupFARActual, dblGroupAirFlowSCR, hvSysTerm.FreshAirFan.SFP + hvSysTerm.ExtractFan.SFP)
                    End If

                    'enddo
                    For Each hvSysMem As TPDx.sysVAVMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'store actual FPS and SCR in zone
                        zoneThis.ActualFPS = dblGroupWatts
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = dblGroupAirFlowSCR

                    Next

                    'store actual zone flow rate in TPDx model
                    'use max of SCR and FARdemand
                    hvSysTerm.Optimiser.MinFreshAir = dblGroupFARActual
                    hvSysTerm.Optimiser.MaxFreshAir = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.FreshAirFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)
                    hvSysTerm.ExtractFan.FlowRate = Math.Max(dblGroupAirFlowSCR, dblGroupFARActual)

                    'size central plant
                    'low fan speed

                Case tpdxEnums.SystemType.VRF
                    ' No fan power is computed, so ActualFPS is zero whatever the member's fans.
                    ' Only the fresh air flow and the terminal flow are written back.
                    For Each hvSysMem As TPDx.sysVRFMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0
                        Dim dblWatts As Double = 0
                        zoneThis.ActualFPS = dblWatts

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFlowRate = dblFARDemandActual
                        If dblFARDemandActual > dblAirFlowSCR Then
                            hvSysMem.TerminalFlowRate = dblFARDemandActual
                        Else
                            hvSysMem.TerminalFlowRate = dblAirFlowSCR
                        End If

                    Next

                ' Fan power uses equation 11 as in displacement ventilation. The terminal flow is
                ' sized as in VRF.
                Case tpdxEnums.SystemType.VRFMechVent
                    For Each hvSysMem As TPDx.sysVRFMechVentMember In hvSys.Members

                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'Get PS dets
                        Dim dblPSH As Double = dblPSHDict(hvSysMem.Zone.GUID)
                        Dim dblPSC As Double = dblPSCDict(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        If dblMSCDict(hvSysMem.Zone.GUID) > 0 Then
                            zoneThis.bCoolingRequired = True
                        Else
                            zoneThis.bCoolingRequired = False
                        End If

                        'size system
                        'equation 12
                        Dim dblAirFlowSCR As Double = NCMEquation12(dblPSH, dblPSC) 'smaller of heating and cooling flow rates

                        'store actual SCR in zone
                        zoneThis.ActualSCR = dblAirFlowSCR
                        zoneThis.ActualGroupSCR = 0

                        'from that zone's demand ventilation area flow and system demand control
                        'equation 13
                        Dim dblFARDemandActual As Double = NCMEquation13(bUKSys.DemandControlType.Coefficient, zoneThis.FARlower, zoneThis.FARmax)

                        'get fan power for FAR max
                        'equation 11
                        Dim dblWatts As Double = NCMEquation11(zoneThis.FARmax, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        If bUKSys.DemandControlType.Type <> TPDx.DemandControlType.None AndAlso bUKSys.AirFlowRegulationType.Type = TPDx.AirFlowRegulationType.MeteredTermReheat Then
                            dblWatts = NCMEquation11(dblFARDemandActual, hvSysMem.FreshAirFan.SFP + hvSysMem.ExtractFan.SFP)
                        End If

                        'store actual FPS in zone
                        zoneThis.ActualFPS = dblWatts

                        'store actual zone flow rate in TPDx model
                        'use max of SCR and FARdemand
                        hvSysMem.FreshAirFan.FlowRate = dblFARDemandActual
                        hvSysMem.ExtractFan.FlowRate = dblFARDemandActual
                        If dblFARDemandActual > dblAirFlowSCR Then
                            hvSysMem.TerminalFlowRate = dblFARDemandActual
                        Else
                            hvSysMem.TerminalFlowRate = dblAirFlowSCR
                        End If


                    Next

                ' Only the zone results are zeroed; no dictionary or model value is read or
                ' changed.
                Case tpdxEnums.SystemType.OccupiedUnheated
                    For Each hvSysMem As TPDx.sysOccupiedUnheatedMember In hvSys.Members
                        'Get zone
                        Dim zoneThis As Zone = GetZoneByGUID(hvSysMem.Zone.GUID)

                        'determine if cooling required
                        zoneThis.bCoolingRequired = False

                        'store actual FPS in zone
                        zoneThis.ActualFPS = 0
                        zoneThis.ActualSCR = 0
                        zoneThis.ActualGroupSCR = 0

                    Next

            End Select

        Next


        'cycle through circuits in tpdx model
        For Each circNode As TPDx.BaseCircuit In tpdxModel.Plantroom.Circuits

            'cancellation point
            If bgw IsNot Nothing Then
                If bgw.CancellationPending Then
                    ' Cancelling here leaves every zone sized but only some circuits with new
                    ' setpoints.
                    Exit Sub
                End If
            End If

            ' Null circuits are skipped. Circuit types with no case below keep their current
            ' setpoints.
            If circNode Is Nothing Then Continue For

            'heating plant
            Select Case circNode.Type

                ' Continue For moves straight to the next circuit, leaving this type unchanged.
                Case tpdxEnums.CircuitType.HPHP
                    Continue For

                Case tpdxEnums.CircuitType.CHCIRCI
                    Continue For

                Case tpdxEnums.CircuitType.PHCIRCI
                    Continue For

                ' Every boiler and heat exchanger handled below gets the same fixed setpoint of
                ' 71, so a change to one should be made to all.
                Case tpdxEnums.CircuitType.HCIRC1B


                    'get circuit
                    Dim circ1B As TPDx.hcircOneBoiler = circNode

                    'if not blowdown tks circuit set setpoint
                    circ1B.Boiler.Setpoint = 71


                ' The setpoint goes on the boiler of the inner heating circuit, not on the tank
                ' circuit itself. The two SHW tank cases below do the same.
                Case tpdxEnums.CircuitType.HDCIRCCWSTANK

                    'get circuit
                    Dim circWaterTank As TPDx.hdcircBoilerTank = circNode

                    'get bottom circuit
                    Dim BottomCirc As TPDx.hcircOneBoiler = circWaterTank.HeatingCircuit

                    'if not blowdown tks circuit set setpoint
                    BottomCirc.Boiler.Setpoint = 71

                Case tpdxEnums.CircuitType.HDCIRC1BSHWTANK

                    'get circuit
                    Dim circWaterTankSHW1B As TPDx.hdcircBoiler1TankSHW = circNode

                    'get bottom circuit
                    Dim BottomCirc As TPDx.hcircOneBoiler = circWaterTankSHW1B.HeatingCircuit

                    'if not blowdown tks circuit set setpoint
                    BottomCirc.Boiler.Setpoint = 71

                Case tpdxEnums.CircuitType.HDCIRC2BSHWTANK

                    'get circuit
                    Dim circWaterTankSHW2B As TPDx.hdcircBoiler2TankSHW = circNode

                    'get bottom circuit
                    Dim BottomCirc As TPDx.hcircOneBoiler = circWaterTankSHW2B.HeatingCircuit

                    'if not blowdown tks circuit set setpoint
                    BottomCirc.Boiler.Setpoint = 71

                ' Both the boiler and the heat exchanger of the inner circuit get the setpoint.
                ' BottomCirc takes its type from HeatingCircuit, which must expose both.
                Case tpdxEnums.CircuitType.HDCIRCCHP


                    'get circuit
                    Dim circWaterTankCHP As TPDx.hdcircBoilerCHP = circNode

                    'get bottom circuit
                    Dim BottomCirc = circWaterTankCHP.HeatingCircuit

                    'if not blowdown tks circuit set setpoint
                    BottomCirc.Boiler.Setpoint = 71
                    BottomCirc.HeatExchanger.Setpoint = 71

                ' This circuit is reached through its CHP port heating circuit, whose boiler and
                ' heat exchanger both get 71.
                Case tpdxEnums.CircuitType.HCIRCCHPAB
                    Dim circCHPAbs As TPDx.trigenCHPAbs = circNode

                    'CHP port heating circuit
                    Dim circCHPAbsPort As TPDx.hcircBoilerCHPPort = circCHPAbs.HeatingCircuit
                    circCHPAbsPort.Boiler.Setpoint = 71
                    circCHPAbsPort.HeatExchanger.Setpoint = 71

            End Select

        Next
    End Sub


#End Region

End Class
